Imports System.ComponentModel

''' <summary>
'''  Provides the layout areas of a menu item.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Public NotInheritable Class ItemLayoutEventArgs
    Inherits EventArgs

#Region "Instance Fields"
    ''' <summary>
    ''' Item index and content bounds are set only in the constructor. The other five rectangles
    ''' have setters, so a layout step can adjust them afterwards.
    ''' </summary>
    Private _itemIndex As Integer
    Private _contentBounds As Rectangle
    Private _gripBounds As Rectangle
    Private _overflowBounds As Rectangle
    Private _arrowBounds As Rectangle
    Private _separatorBounds As Rectangle
    Private _textBounds As Rectangle
#End Region

#Region "Public"
    ''' <summary>
    ''' Initializes a new instance of the ItemLayoutEventArgs class.
    ''' </summary>
    Public Sub New(ByVal itemIndex As Integer,
                   ByVal contentBounds As Rectangle,
                   ByVal gripBounds As Rectangle,
                   ByVal overflowBounds As Rectangle,
                   ByVal arrowBounds As Rectangle,
                   ByVal separatorBounds As Rectangle,
                   ByVal textBounds As Rectangle)
        ' Rectangle is a structure, so every value is copied here. Later changes to the caller's
        ' rectangles do not affect this instance.
        _itemIndex = itemIndex
        _contentBounds = contentBounds
        _gripBounds = gripBounds
        _overflowBounds = overflowBounds
        _arrowBounds = arrowBounds
        _separatorBounds = separatorBounds
        _textBounds = textBounds
    End Sub

    ''' <summary>
    ''' Gets the index of the item.
    ''' </summary>
    Public Function ItemIndex() As Integer
        ' Getters are methods, and setters are Sub overloads of the same name. GripBounds() reads
        ' a value, and GripBounds(value) writes one.
        Return _itemIndex
    End Function

    ''' <summary>
    ''' Gets the rectangle representing the space covered by the item.
    ''' </summary>
    Public Function ContentBounds() As Rectangle
        ' The returned Rectangle is a copy, so changing its fields does not change the stored
        ' bounds. A setter call is needed for that, and content bounds have no setter.
        Return _contentBounds
    End Function

    ''' <summary>
    ''' Gets the grip rectangle.
    ''' </summary>
    Public Function GripBounds() As Rectangle
        Return _gripBounds
    End Function

    ''' <summary>
    ''' Sets the grip rectangle.
    ''' </summary>
    Public Sub GripBounds(ByVal value As Rectangle)
        _gripBounds = value
    End Sub

    ''' <summary>
    ''' Gets the overflow rectangle.
    ''' </summary>
    Public Function OverflowBounds() As Rectangle
        Return _overflowBounds
    End Function

    ''' <summary>
    ''' Sets the overflow rectangle.
    ''' </summary>
    Public Sub OverflowBounds(ByVal value As Rectangle)
        _overflowBounds = value
    End Sub

    ''' <summary>
    ''' Gets the arrow rectangle.
    ''' </summary>
    Public Function ArrowBounds() As Rectangle
        Return _arrowBounds
    End Function

    ''' <summary>
    ''' Sets the arrow rectangle.
    ''' </summary>
    Public Sub ArrowBounds(ByVal value As Rectangle)
        _arrowBounds = value
    End Sub

    ''' <summary>
    ''' Gets the separator rectangle.
    ''' </summary>
    Public Function SeparatorBounds() As Rectangle
        Return _separatorBounds
    End Function

    ''' <summary>
    ''' Sets the separator rectangle.
    ''' </summary>
    Public Sub SeparatorBounds(ByVal value As Rectangle)
        _separatorBounds = value
    End Sub

    ''' <summary>
    ''' Gets the text rectangle.
    ''' </summary>
    Public Function TextBounds() As Rectangle
        Return _textBounds
    End Function

    ''' <summary>
    ''' Sets the text rectangle.
    ''' </summary>
    Public Sub TextBounds(ByVal value As Rectangle)
        _textBounds = value
    End Sub
#End Region
End Class
