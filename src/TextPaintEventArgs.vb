Imports System.ComponentModel

''' <summary>
''' Holds one label paint pass: the surface, the text flags and the bounds of the measured text.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class TextPaintEventArgs
    Inherits EventArgs

    Private _graphics As Graphics
    Private _flags As TextFormatFlags
    Private _bounds As Rectangle

    Public Sub New(ByVal g As Graphics, ByVal flags As TextFormatFlags, ByVal bounds As Rectangle)
        _graphics = g
        _flags = flags
        _bounds = bounds
    End Sub

    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    Public Function GetBounds() As Rectangle
        Return _bounds
    End Function

    Public Function GetTextFlags() As TextFormatFlags
        Return _flags
    End Function
End Class
