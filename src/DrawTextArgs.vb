''' <summary>
''' Holds one entry's drawing inputs, fixed at construction and only read afterwards; never disposes
''' the Graphics it holds.
''' </summary>
<ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
Friend NotInheritable Class DrawTextArgs
    Inherits EventArgs

    Private _graphics As Graphics
    Private _state As ItemState
    Private r As Rectangle
    Private clipRect As Rectangle
    Private _text As String
    Private flags As TextFormatFlags

    ''' <summary>
    ''' Arguments are stored without checks, so a null graphics or text reaches painting code
    ''' unchanged.
    ''' </summary>
    Public Sub New(g As Graphics, state As ItemState, r As Rectangle, clipRect As Rectangle, text As String, flags As TextFormatFlags)
        _graphics = g
        _state = state
        Me.r = r
        Me.clipRect = clipRect
        _text = text
        Me.flags = flags
    End Sub

    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    Public Function GetStyle() As ItemState
        Return _state
    End Function

    ''' <summary>
    ''' Rectangle is a structure, so callers get a copy.
    ''' </summary>
    Public Function GetBounds() As Rectangle
        Return r
    End Function

    Public Function GetClipBounds() As Rectangle
        Return clipRect
    End Function

    Public Function GetText() As String
        Return _text
    End Function

    Public Function GetFormatFlags() As TextFormatFlags
        Return flags
    End Function
End Class
