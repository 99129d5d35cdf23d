''' <summary>
''' Vertical menu whose items are painted by subclasses. Each item is a row; an expanded item with sub
''' items shows them as rows below it. A click on such an item opens or closes it, and a click on
''' any other row selects that row.
''' </summary>
Friend MustInherit Class MenuPainter
    Inherits TabSelectorControl

    Private Const Flags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis

    Public MustOverride Sub PaintBackground(ByVal e As PaintEventArgs)
    Public MustOverride Sub PaintForeground(ByVal e As PaintEventArgs)
    Public MustOverride Sub PaintItem(ByVal e As ItemPaintArgs)
    Public MustOverride Sub PaintSubItem(ByVal e As SubItemPaintArgs)

    ''' <summary>
    ''' When False, items with sub items show no arrow and cannot be opened, and attached items
    ''' show no hover.
    ''' </summary>
    Public Property ItemsEnabled As Boolean = True

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim y As Integer = 0
        For Each box As ConfigurableItem In MyBase.Items
            y = LayoutRow(box, y, 8)
            ' The arrow box is a square at the right end of the row.
            Dim row As Rectangle = box.GetContentBounds()
            box.SetArrowBounds(New Rectangle(row.Right - row.Height, row.Y, row.Height, row.Height))
            If box.IsExpanded Then
                For Each child As SurfaceBinder In box.SubItems
                    y = LayoutRow(child, y, 24)
                Next
            End If
        Next
        Invalidate()
    End Sub

    ''' <summary>
    ''' A row is one text line plus 12 pixels high and spans the width. A 16x16 image sits at the
    ''' indent, and the text follows 6 pixels after it. Returns the Y of the next row.
    ''' </summary>
    Private Function LayoutRow(ByVal item As TabItemBase, ByVal y As Integer, ByVal indent As Integer) As Integer
        Dim height As Integer = item.ResolveFont().Height + 12
        Dim textX As Integer = indent
        item.SetImageBounds(Rectangle.Empty)
        If item.Image IsNot Nothing Then
            item.SetImageBounds(New Rectangle(indent, y + (height - 16) \ 2, 16, 16))
            textX += 16 + 6
        End If
        item.SetContentBounds(New Rectangle(0, y, Width, height))
        ' The text ends 5 pixels before the arrow box less 1 pixel a side, where the arrow is drawn.
        item.SetTextBounds(New Rectangle(textX, y, Math.Max(0, Width - textX - height - 4), height))
        Return y + height
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        PaintBackground(e)
        For Each box As ConfigurableItem In MyBase.Items
            PaintItem(New ItemPaintArgs(e.Graphics, box.GetItemState(), box, box.GetContentBounds(), box.GetImageBounds(), box.GetArrowBounds(), box.GetTextBounds(), Flags))
            If box.IsExpanded Then
                For Each child As SurfaceBinder In box.SubItems
                    PaintSubItem(New SubItemPaintArgs(e.Graphics, child.GetItemState(), child, child.GetContentBounds(), child.GetImageBounds(), child.GetTextBounds(), Flags))
                Next
            End If
        Next
        PaintForeground(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim item As TabItemBase = ItemAt(e.Location)
        ' Hidden items act like empty space and never show hover.
        SetHoveredItem(If(item IsNot Nothing AndAlso item.Visible, item, Nothing))
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        SetHoveredItem(Nothing)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Dim item As TabItemBase = ItemAt(e.Location)
        If item Is Nothing OrElse Not item.Visible Then
            Return
        End If
        Dim box As ConfigurableItem = TryCast(item, ConfigurableItem)
        If box IsNot Nothing AndAlso box.HasChildren AndAlso ItemsEnabled Then
            box.SetExpanded(Not box.IsExpanded)
            PerformLayout()
        Else
            item.Select()
        End If
    End Sub

    ''' <summary>
    ''' The row under the point: a top-level item, or a sub item of an open item. Nothing below the
    ''' last row.
    ''' </summary>
    Private Function ItemAt(ByVal location As Point) As TabItemBase
        For Each box As ConfigurableItem In MyBase.Items
            If box.GetContentBounds().Contains(location) Then
                Return box
            End If
            If box.IsExpanded Then
                For Each child As SurfaceBinder In box.SubItems
                    If child.GetContentBounds().Contains(location) Then
                        Return child
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
End Class
