Imports System.ComponentModel

''' <summary>
''' Holds one paint call's surface and rectangles. Fields are set only in the constructor, and
''' nothing here disposes the Graphics.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class ProgressPaintEventArgs
    Inherits EventArgs

#Region " Private vars "

    Private _graphics As Graphics
    Private _bounds As Rectangle
    Private _clipRect As Rectangle

#End Region

#Region " Constructors "

    Public Sub New(ByVal g As Graphics,
                   ByVal rect As Rectangle,
                   ByVal clipRect As Rectangle)
        _graphics = g
        _bounds = rect
        _clipRect = clipRect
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
    ''' Gets the rectangle.
    ''' </summary>
    ''' <returns>The rectangle.</returns>
    Public Function GetBounds() As Rectangle
        ' Rectangle is a structure, so the caller gets a copy. Changing it leaves the stored
        ' bounds unchanged.
        Return _bounds
    End Function

    ''' <summary>
    ''' Gets the clip rectangle.
    ''' </summary>
    ''' <returns>The clip rectangle.</returns>
    Public Function GetClipRect() As Rectangle
        Return _clipRect
    End Function

#End Region

End Class
