Imports System.ComponentModel

''' <summary>
''' Read-only holder for text painting inputs. Every value is fixed in the constructor and exposed
''' only through the getters.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class TextPaintEventArgs2
    Inherits EventArgs

    Public Sub New(g As Graphics, state As ItemState, binder As SurfaceBinder, bounds As Rectangle, innerBounds As Rectangle, textBounds As Rectangle, textFormat As TextFormatFlags)
        Me.g = g
        Me.state = state
        Me.binder = binder
        Me.bounds = bounds
        Me.innerBounds = innerBounds
        Me.textBounds = textBounds
        Me.textFormat = textFormat
    End Sub


    Public Function GetGraphics() As Graphics
        Return g
    End Function


    ''' <summary>
    ''' Returns the state passed as state.
    ''' </summary>
    Public Function GetTheme() As ItemState
        Return state
    End Function


    ''' <summary>
    ''' Returns the binder passed as binder.
    ''' </summary>
    Public Function GetPalette() As SurfaceBinder
        Return binder
    End Function


    Public Function GetBounds() As Rectangle
        Return bounds
    End Function


    Public Function GetInnerBounds() As Rectangle
        Return innerBounds
    End Function


    Public Function GetTextBounds() As Rectangle
        Return textBounds
    End Function


    Public Function GetFormatFlags() As TextFormatFlags
        Return textFormat
    End Function


    Private g As Graphics
    Private state As ItemState
    Private bounds As Rectangle
    Private innerBounds As Rectangle
    Private textBounds As Rectangle
    Private textFormat As TextFormatFlags
    Private binder As SurfaceBinder
End Class
