Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' Base for controls that show ConfigurableItem items. Adding an item attaches it to this control.
''' The hovered item is marked pressed, and selecting an item clears the selection of its siblings.
''' </summary>
Friend MustInherit Class TabSelectorControl
    Inherits Control

    Private _hovered As TabItemBase

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        Items = New ItemCollection(Me)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Items As ItemCollection

    ''' <summary>
    ''' Images of the attached items.
    ''' </summary>
    Public Property Images As ImageList

    ''' <summary>
    ''' Images of the sub items.
    ''' </summary>
    Public Property StateImages As ImageList

    ''' <summary>
    ''' Nothing clears the hover. Only a change repaints.
    ''' </summary>
    Friend Sub SetHoveredItem(ByVal item As TabItemBase)
        If item Is _hovered Then
            Return
        End If
        _hovered?.SetPressed(False)
        _hovered = item
        item?.SetPressed(True)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The siblings of a top-level item are the other items; those of a sub item are the other sub
    ''' items of its parent.
    ''' </summary>
    Friend Sub SetSelectedItem(ByVal item As TabItemBase, ByVal value As Boolean)
        If value Then
            Dim binder As SurfaceBinder = TryCast(item, SurfaceBinder)
            Dim siblings As IEnumerable = If(binder Is Nothing, DirectCast(Items, IEnumerable), binder.GetHost2().Visible)
            For Each other As TabItemBase In siblings
                If other IsNot item Then
                    other.LayoutSuspended = False
                End If
            Next
        End If
        Invalidate()
    End Sub

    Friend NotInheritable Class ItemCollection
        Inherits Collection(Of ConfigurableItem)

        Private ReadOnly _owner As TabSelectorControl

        Public Sub New(ByVal owner As TabSelectorControl)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ConfigurableItem)
            MyBase.InsertItem(index, item)
            item.Attach(_owner)
        End Sub
    End Class
End Class
