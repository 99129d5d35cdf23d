Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' Base for controls that show ConfigurableItem items. Adding an item attaches it to this control.
''' The hovered item is marked pressed, and selecting a row clears the selection of every other row.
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
    ''' One row per control is selected: the top-level items and the sub items of every item.
    ''' </summary>
    Friend Sub SetSelectedItem(ByVal item As TabItemBase, ByVal value As Boolean)
        If value Then
            For Each box As ConfigurableItem In Items
                Dim rows As New List(Of TabItemBase) From {box}
                rows.AddRange(box.SubItems.Cast(Of TabItemBase)())
                For Each other As TabItemBase In rows
                    If other IsNot item Then
                        other.Selected = False
                    End If
                Next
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
