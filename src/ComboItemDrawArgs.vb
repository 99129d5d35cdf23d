Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' These are the event args that are passed when items are being painted.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)> _
Friend NotInheritable Class ComboItemDrawArgs
    Inherits EventArgs

    ''' <summary>
    ''' Gets the <see cref="Graphics"/> surface to draw on.
    ''' </summary>
    Private _graphics As Graphics
    Public Function Graphics() As Graphics
        Return Me._graphics
    End Function

    ''' <summary>
    ''' Gets the items bounding rectangle.
    ''' </summary>
    Private _bounds As Rectangle
    Public Function Bounds() As Rectangle
        Return Me._bounds
    End Function

    ''' <summary>
    ''' Is the item selected.
    ''' </summary>
    Private _selected As Boolean
    Public Function IsSelected() As Boolean
        Return Me._selected
    End Function

    ''' <summary>
    ''' Gets the items index.
    ''' </summary>
    Private _itemIndex As Integer
    ''' <summary>
    ''' -1 when there is no item to draw; then Text is an empty string, not Nothing.
    ''' </summary>
    Public Function Index() As Integer
        Return Me._itemIndex
    End Function

    ''' <summary>
    ''' Gets the items text.
    ''' </summary>
    Private _text As String
    Public Function Text() As String
        Return Me._text
    End Function

    ''' <summary>
    ''' Gets the formatting flags that should be used when painting text.
    ''' </summary>
    Private _textFormatFlags As TextFormatFlags
    ''' <summary>
    ''' Same flags as the closed combo: NoPrefix and VerticalCenter, plus the right-to-left flags
    ''' when needed.
    ''' </summary>
    Public Function TextFlags() As TextFormatFlags
        Return Me._textFormatFlags
    End Function

    Public Sub New(ByVal graphics As Graphics, ByVal bounds As Rectangle, ByVal selected As Boolean, ByVal itemIndex As Integer, ByVal text As String, ByVal textFormatFlags As TextFormatFlags)
        Me._graphics = graphics
        Me._bounds = bounds
        Me._selected = selected
        Me._itemIndex = itemIndex
        Me._text = text
        Me._textFormatFlags = textFormatFlags
    End Sub
End Class
