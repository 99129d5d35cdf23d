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
    ''' Gets the image rectangle.
    ''' </summary>
    Private _imageBounds As Rectangle
    ''' <summary>
    ''' Where the painter placed the button's image; empty when there is no image.
    ''' </summary>
    Public Function ImageBounds() As Rectangle
        Return Me._imageBounds
    End Function

    ''' <summary>
    ''' Gets the text rectangle.
    ''' </summary>
    Private _textBounds As Rectangle
    ''' <summary>
    ''' The area the painter laid out for the button's text.
    ''' </summary>
    Public Function TextBounds() As Rectangle
        Return Me._textBounds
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

    Public Sub New(ByVal graphics As Graphics, ByVal state As ItemState, ByVal imageBounds As Rectangle, ByVal textBounds As Rectangle, ByVal textFlags As TextFormatFlags)
        Me._graphics = graphics
        Me._state = state
        Me._imageBounds = imageBounds
        Me._textBounds = textBounds
        Me._textFlags = textFlags
    End Sub
End Class
