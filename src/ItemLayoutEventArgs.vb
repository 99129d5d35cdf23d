Imports System.ComponentModel

''' <summary>
'''  Provides the layout areas of a form's caption.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Public NotInheritable Class ItemLayoutEventArgs
    Inherits EventArgs

#Region "Instance Fields"
    ''' <summary>
    ''' Border width and caption bounds are set only in the constructor. The other five rectangles
    ''' have setters, so a layout step can adjust them afterwards.
    ''' </summary>
    Private _borderWidth As Integer
    Private _captionBounds As Rectangle
    Private _closeBounds As Rectangle
    Private _maximizeBounds As Rectangle
    Private _minimizeBounds As Rectangle
    Private _iconBounds As Rectangle
    Private _textBounds As Rectangle
#End Region

#Region "Public"
    ''' <summary>
    ''' Initializes a new instance of the ItemLayoutEventArgs class.
    ''' </summary>
    Public Sub New(ByVal borderWidth As Integer,
                   ByVal captionBounds As Rectangle,
                   ByVal closeBounds As Rectangle,
                   ByVal maximizeBounds As Rectangle,
                   ByVal minimizeBounds As Rectangle,
                   ByVal iconBounds As Rectangle,
                   ByVal textBounds As Rectangle)
        ' Rectangle is a structure, so every value is copied here. Later changes to the caller's
        ' rectangles do not affect this instance.
        _borderWidth = borderWidth
        _captionBounds = captionBounds
        _closeBounds = closeBounds
        _maximizeBounds = maximizeBounds
        _minimizeBounds = minimizeBounds
        _iconBounds = iconBounds
        _textBounds = textBounds
    End Sub

    ''' <summary>
    ''' Gets the width of the window frame.
    ''' </summary>
    Public Function BorderWidth() As Integer
        ' Getters are methods, and setters are Sub overloads of the same name. CloseBounds() reads
        ' a value, and CloseBounds(value) writes one.
        Return _borderWidth
    End Function

    ''' <summary>
    ''' Gets the rectangle representing the space covered by the caption.
    ''' </summary>
    Public Function CaptionBounds() As Rectangle
        ' The returned Rectangle is a copy, so changing its fields does not change the stored
        ' bounds. A setter call is needed for that, and caption bounds have no setter.
        Return _captionBounds
    End Function

    ''' <summary>
    ''' Gets the close button rectangle.
    ''' </summary>
    Public Function CloseBounds() As Rectangle
        Return _closeBounds
    End Function

    ''' <summary>
    ''' Sets the close button rectangle.
    ''' </summary>
    Public Sub CloseBounds(ByVal value As Rectangle)
        _closeBounds = value
    End Sub

    ''' <summary>
    ''' Gets the maximize button rectangle.
    ''' </summary>
    Public Function MaximizeBounds() As Rectangle
        Return _maximizeBounds
    End Function

    ''' <summary>
    ''' Sets the maximize button rectangle.
    ''' </summary>
    Public Sub MaximizeBounds(ByVal value As Rectangle)
        _maximizeBounds = value
    End Sub

    ''' <summary>
    ''' Gets the minimize button rectangle.
    ''' </summary>
    Public Function MinimizeBounds() As Rectangle
        Return _minimizeBounds
    End Function

    ''' <summary>
    ''' Sets the minimize button rectangle.
    ''' </summary>
    Public Sub MinimizeBounds(ByVal value As Rectangle)
        _minimizeBounds = value
    End Sub

    ''' <summary>
    ''' Gets the icon rectangle.
    ''' </summary>
    Public Function IconBounds() As Rectangle
        Return _iconBounds
    End Function

    ''' <summary>
    ''' Sets the icon rectangle.
    ''' </summary>
    Public Sub IconBounds(ByVal value As Rectangle)
        _iconBounds = value
    End Sub

    ''' <summary>
    ''' Gets the title text rectangle.
    ''' </summary>
    Public Function TextBounds() As Rectangle
        Return _textBounds
    End Function

    ''' <summary>
    ''' Sets the title text rectangle.
    ''' </summary>
    Public Sub TextBounds(ByVal value As Rectangle)
        _textBounds = value
    End Sub
#End Region
End Class
