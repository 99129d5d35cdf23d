Imports System.ComponentModel

''' <summary>
''' Read-only holder for text painting inputs. Every value is fixed in the constructor and exposed
''' only through the getters.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class SubItemPaintArgs
    Inherits EventArgs

    ''' <summary>
    ''' MenuPainter.OnPaint makes one for each sub item of an expanded item, after PaintItem has run
    ''' for its parent row.
    ''' </summary>
    Public Sub New(g As Graphics, state As ItemState, item As SurfaceBinder, bounds As Rectangle, imageBounds As Rectangle, textBounds As Rectangle, textFormat As TextFormatFlags)
        Me.g = g
        Me.state = state
        Me.item = item
        Me.bounds = bounds
        Me.imageBounds = imageBounds
        Me.textBounds = textBounds
        Me.textFormat = textFormat
    End Sub


    Public Function GetGraphics() As Graphics
        Return g
    End Function


    Public Function GetState() As ItemState
        Return state
    End Function


    Public Function GetItem() As SurfaceBinder
        Return item
    End Function


    Public Function GetBounds() As Rectangle
        Return bounds
    End Function


    ''' <summary>
    ''' Empty when the sub item has no image; otherwise 16x16 at X 24, centred in the row, so a
    ''' 27-pixel row at Y 54 puts it at Y 59.
    ''' </summary>
    Public Function GetImageBounds() As Rectangle
        Return imageBounds
    End Function


    ''' <summary>
    ''' With an image the text starts at X 46, which is 24 plus 16 plus 6, and its width never drops
    ''' below 0.
    ''' </summary>
    Public Function GetTextBounds() As Rectangle
        Return textBounds
    End Function


    Public Function GetFormatFlags() As TextFormatFlags
        Return textFormat
    End Function


    Private g As Graphics
    Private state As ItemState
    Private bounds As Rectangle
    Private imageBounds As Rectangle
    Private textBounds As Rectangle
    Private textFormat As TextFormatFlags
    Private item As SurfaceBinder
End Class
