Imports System.ComponentModel

''' <summary>
''' Holds the inputs for painting the two arrow buttons of a numeric up-down, in window
''' coordinates.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class ArrowPaintArgs
    Inherits EventArgs

    Private _graphics As Graphics
    Private _upState As ItemState
    Private _downState As ItemState
    Private _bounds As Rectangle
    Private _upBounds As Rectangle
    Private _downBounds As Rectangle
    Private _clip As Rectangle

    ''' <summary>
    ''' Stores each argument as given; no check ties the up and down rectangles to the whole bounds
    ''' or to the clip.
    ''' </summary>
    Public Sub New(ByVal g As Graphics, ByVal upState As ItemState, ByVal downState As ItemState, ByVal bounds As Rectangle, ByVal upBounds As Rectangle, ByVal downBounds As Rectangle, ByVal clip As Rectangle)
        _graphics = g
        _upState = upState
        _downState = downState
        _bounds = bounds
        _upBounds = upBounds
        _downBounds = downBounds
        _clip = clip
    End Sub

    ''' <summary>
    ''' Nothing here disposes the surface, so it stays owned by whoever is painting.
    ''' </summary>
    Public Function GetGraphics() As Graphics
        Return _graphics
    End Function

    ''' <summary>
    ''' The two states are held apart, so each arrow can show hover or press on its own.
    ''' </summary>
    Public Function GetUpState() As ItemState
        Return _upState
    End Function

    Public Function GetDownState() As ItemState
        Return _downState
    End Function

    ''' <summary>
    ''' Rectangle is a value type, so callers get a copy and cannot move the stored arrow bounds.
    ''' </summary>
    Public Function GetUpBounds() As Rectangle
        Return _upBounds
    End Function

    Public Function GetDownBounds() As Rectangle
        Return _downBounds
    End Function
End Class
