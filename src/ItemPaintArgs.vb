Imports System.ComponentModel

''' <summary>
''' Holds one menu item's paint inputs. Nothing can change the values after construction.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class ItemPaintArgs
    Inherits EventArgs

#Region " Private vars "

    Private _graphics As Graphics
    Private _state As ItemState
    Private _item As ConfigurableItem
    Private _bounds As Rectangle
    Private _imageBounds As Rectangle
    Private _textBounds As Rectangle
    Private _arrowBounds As Rectangle
    Private _flags As TextFormatFlags

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The arrow bounds come before the text bounds, so positional callers pass the arrow sixth
    ''' and the text seventh.
    ''' </summary>
    Public Sub New(ByVal g As Graphics,
                   ByVal state As ItemState,
                   ByVal item As ConfigurableItem,
                   ByVal bounds As Rectangle,
                   ByVal imageBounds As Rectangle,
                   ByVal arrowBounds As Rectangle,
                   ByVal textBounds As Rectangle,
                   ByVal flags As TextFormatFlags)

        _graphics = g
        _state = state
        _item = item
        _bounds = bounds
        _imageBounds = imageBounds
        _arrowBounds = arrowBounds
        _textBounds = textBounds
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
    ''' Gets the state.
    ''' </summary>
    ''' <returns>The state.</returns>
    Public Function GetState() As ItemState
        Return _state
    End Function

    ''' <summary>
    ''' Gets the item.
    ''' </summary>
    ''' <returns>The item.</returns>
    Public Function GetItem() As ConfigurableItem
        Return _item
    End Function

    ''' <summary>
    ''' Gets the bounds.
    ''' </summary>
    ''' <returns>The bounds.</returns>
    Public Function GetBounds() As Rectangle
        Return _bounds
    End Function

    ''' <summary>
    ''' Gets the image bounds.
    ''' </summary>
    ''' <returns>The image bounds.</returns>
    Public Function GetImageBounds() As Rectangle
        Return _imageBounds
    End Function

    ''' <summary>
    ''' Gets the text bounds.
    ''' </summary>
    ''' <returns>The text bounds.</returns>
    Public Function GetTextBounds() As Rectangle
        Return _textBounds
    End Function

    ''' <summary>
    ''' Gets the arrow bounds.
    ''' </summary>
    ''' <returns>The arrow bounds.</returns>
    Public Function GetArrowBounds() As Rectangle
        Return _arrowBounds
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
