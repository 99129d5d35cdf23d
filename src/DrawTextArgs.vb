''' <summary>
''' Carries what a handler needs to draw one item's text: the Graphics surface, ItemState, button
''' and selection rectangles, the text and TextFormatFlags, all fixed in the constructor and read
''' only through Get methods.
''' </summary>
<ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
Friend NotInheritable Class DrawTextArgs
    Inherits EventArgs

    Private _graphics As Graphics
    Private _state As ItemState
    Private _buttonBounds As Rectangle
    Private _selectionBounds As Rectangle
    Private _text As String
    Private flags As TextFormatFlags

    Public Sub New(g As Graphics, state As ItemState, buttonBounds As Rectangle, selectionBounds As Rectangle, text As String, flags As TextFormatFlags)
        _graphics = g
        _state = state
        _buttonBounds = buttonBounds
        _selectionBounds = selectionBounds
        _text = text
        ' Me. is required because the parameter shadows the field; without it the field would keep
        ' its default flags.
        Me.flags = flags
    End Sub

    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    Public Function GetState() As ItemState
        Return _state
    End Function

    ''' <summary>
    ''' Rectangle is a structure, so callers receive a copy and changing it leaves the stored bounds
    ''' untouched.
    ''' </summary>
    Public Function GetButtonBounds() As Rectangle
        Return _buttonBounds
    End Function

    Public Function GetSelectionBounds() As Rectangle
        Return _selectionBounds
    End Function

    Public Function GetText() As String
        Return _text
    End Function

    Public Function GetFormatFlags() As TextFormatFlags
        Return flags
    End Function
End Class
