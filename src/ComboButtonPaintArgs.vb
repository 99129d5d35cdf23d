Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' These are the event args that are passed when a combo button is being painted.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)> _
Friend NotInheritable Class ComboButtonPaintArgs
    Inherits EventArgs

    ''' <summary>
    ''' Gets the <see cref="Graphics"/> surface to draw on.
    ''' </summary>
    Private _graphics As Graphics
    Public Function Graphics() As Graphics
        Return Me._graphics
    End Function

    ''' <summary>
    ''' Gets the current state of the button.
    ''' </summary>
    Private _state As ItemState
    Public Function State() As ItemState
        Return Me._state
    End Function

    ''' <summary>
    ''' Gets the bounding rectangle.
    ''' </summary>
    Private _bounds As Rectangle
    ''' <summary>
    ''' The whole control area passed in by the painter, used for the button's background and
    ''' border.
    ''' </summary>
    Public Function Bounds() As Rectangle
        Return Me._bounds
    End Function

    ''' <summary>
    ''' Gets the clip rectangle.
    ''' </summary>
    Private _clipBounds As Rectangle
    ''' <summary>
    ''' The area for the selected text, next to the button.
    ''' </summary>
    Public Function ClipBounds() As Rectangle
        Return Me._clipBounds
    End Function

    ''' <summary>
    ''' Gets the flags used for text formatting.
    ''' </summary>
    Private _textFlags As TextFormatFlags
    ''' <summary>
    ''' Passed through unchanged. The shown combo box adds RightToLeft and Right when it is right to
    ''' left.
    ''' </summary>
    Public Function TextFlags() As TextFormatFlags
        Return Me._textFlags
    End Function

    Public Sub New(ByVal graphics As Graphics, ByVal state As ItemState, ByVal bounds As Rectangle, ByVal clipBounds As Rectangle, ByVal textFlags As TextFormatFlags)
        Me._graphics = graphics
        Me._state = state
        Me._bounds = bounds
        Me._clipBounds = clipBounds
        Me._textFlags = textFlags
    End Sub
End Class
