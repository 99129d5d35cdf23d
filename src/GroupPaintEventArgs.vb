Imports System.ComponentModel

''' <summary>
''' Carries one frame strip's paint inputs: the surface, the window bounds, the interior left
''' unpainted and the frame width.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Public NotInheritable Class GroupPaintEventArgs
    Inherits EventArgs

    Private _graphics As Graphics
    Private _bounds As Rectangle
    Private _innerBounds As Rectangle
    Private _borderWidth As Integer

    Public Sub New(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal innerBounds As Rectangle, ByVal borderWidth As Integer)
        _graphics = g
        _bounds = bounds
        _innerBounds = innerBounds
        _borderWidth = borderWidth
    End Sub

    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function
End Class
