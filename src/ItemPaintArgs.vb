Imports System.ComponentModel

''' <summary>
''' Field names and getter names differ, so each getter below states which constructor argument it
''' returns. Nothing can change the values after construction.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class ItemPaintArgs
    Inherits EventArgs

#Region " Private vars "

    Private _graphics As Graphics
    Private _style As ItemState
    Private _element As ConfigurableItem
    Private _bounds As Rectangle
    Private _clipping As Rectangle
    Private _content As Rectangle
    Private _control As Rectangle
    Private _flags As TextFormatFlags

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The control parameter comes before content, so positional callers pass the outer rectangle
    ''' sixth and the inner one seventh.
    ''' </summary>
    Public Sub New(ByVal g As Graphics,
                   ByVal style As ItemState,
                   ByVal element As ConfigurableItem,
                   ByVal bounds As Rectangle,
                   ByVal clipping As Rectangle,
                   ByVal control As Rectangle,
                   ByVal content As Rectangle,
                   ByVal flags As TextFormatFlags)

        _graphics = g
        _style = style
        _element = element
        _bounds = bounds
        _clipping = clipping
        _control = control
        _content = content
        _flags = flags

    End Sub

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Gets the graphics.
    ''' </summary>
    ''' <returns>The graphics.</returns>
    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    ''' <summary>
    ''' Gets the style.
    ''' </summary>
    ''' <returns>The style.</returns>
    Public Function GetOwner() As ItemState
        ' Returns the ItemState passed as style.
        Return _style
    End Function

    ''' <summary>
    ''' Gets the element.
    ''' </summary>
    ''' <returns>The element.</returns>
    Public Function GetStyle() As ConfigurableItem
        ' Returns the ConfigurableItem passed as element, not an ItemState.
        Return _element
    End Function

    ''' <summary>
    ''' Gets the bounds.
    ''' </summary>
    ''' <returns>The bounds.</returns>
    Public Function GetBounds() As Rectangle
        Return _bounds
    End Function

    ''' <summary>
    ''' Gets the clipping.
    ''' </summary>
    ''' <returns>The clipping.</returns>
    Public Function GetContentBounds() As Rectangle
        ' Returns the clipping argument.
        Return _clipping
    End Function

    ''' <summary>
    ''' Gets the content.
    ''' </summary>
    ''' <returns>The content.</returns>
    Public Function GetInnerBounds() As Rectangle
        ' Returns the content argument, which is the seventh parameter.
        Return _content
    End Function

    ''' <summary>
    ''' Gets the control.
    ''' </summary>
    ''' <returns>The control.</returns>
    Public Function GetOuterBounds() As Rectangle
        ' Returns the control argument, which is the sixth parameter.
        Return _control
    End Function

    ''' <summary>
    ''' Gets the text flags.
    ''' </summary>
    ''' <returns>The text flags.</returns>
    Public Function GetFormatFlags() As TextFormatFlags
        Return _flags
    End Function

#End Region

End Class
