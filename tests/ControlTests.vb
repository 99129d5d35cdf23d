Imports System.Reflection

''' <summary>
''' Each test drives a control directly and without a window: it sets properties, calls
''' PerformLayout, and sends mouse input through Send instead of real input.
''' </summary>
Public Class ControlTests

    <Fact>
    Public Sub ScrollBarKeepsValueInRangeAndScrollsOnlyOnChange()
        Dim bar As New ScrollBarControl() With {.RangeMaximum = 10}
        Dim scrolls As Integer = 0
        AddHandler bar.Scroll, Sub() scrolls += 1

        ' 25 is clamped to the maximum 10, a change from 0, so Scroll fires once; 30 also clamps
        ' to 10, the value does not change, and the count stays at 1.
        bar.Value = 25
        Assert.Equal(10, bar.Value)
        bar.Value = 30
        Assert.Equal(1, scrolls)
        ' A negative value is clamped up to 0, which is a change, so the count goes to 2.
        bar.Value = -5
        Assert.Equal(0, bar.Value)
        Assert.Equal(2, scrolls)

        ' Setting 8 makes the third Scroll; lowering the maximum to 5 then pulls the value down to
        ' 5 and raises a fourth Scroll.
        bar.Value = 8
        bar.RangeMaximum = 5
        Assert.Equal(5, bar.Value)
        Assert.Equal(4, scrolls)
        ' A minimum above the current maximum of 5 lifts the maximum to 7 as well, and the value
        ' follows to 7.
        bar.Minimum = 7
        Assert.Equal(7, bar.RangeMaximum)
        Assert.Equal(7, bar.Value)

        ' Shorter than the 28-pixel thumb: the thumb fills the track.
        bar.RangeMaximum = 20
        bar.Size = New Size(12, 20)
        Using bitmap As New Bitmap(12, 20)
            ' The test only requires that drawing a track shorter than the thumb does not throw.
            bar.DrawToBitmap(bitmap, New Rectangle(0, 0, 12, 20))
        End Using
    End Sub

    ''' <summary>
    ''' The painter clears the bar to DeepNight and fills what PaintFill is handed with blue, so the
    ''' blue width on a 100-pixel bar is the width handed over.
    ''' </summary>
    <Fact>
    Public Sub ProgressFillGrowsWithValue()
        Using bar As New ColoredBackgroundPainter() With {.Size = New Size(100, 10)}
            For Each value As Integer In {0, 50, 100}
                bar.Value = value
                Using bitmap As New Bitmap(100, 10)
                    bar.DrawToBitmap(bitmap, New Rectangle(0, 0, 100, 10))
                    ' Counts the pixels in the middle row whose blue channel is above 100, so a
                    ' value of 50 must give exactly 50 blue pixels and 0 must give none.
                    Dim filled As Integer = Enumerable.Range(0, 100).Count(Function(x) bitmap.GetPixel(x, 5).B > 100)
                    Assert.Equal(value, filled)
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Close, maximize and minimize are 35 wide and step left from the caption's right edge; the
    ''' icon moves to (BorderWidth, BorderWidth).
    ''' </summary>
    <Fact>
    Public Sub ThemedFormLaysCaptionButtonsOutFromTheRight()
        Using form As New ThemedForm()
            ' The last two rectangles are the icon and text bounds as they come in; the three
            ' empty ones are the button slots that LayoutCaption fills.
            Dim layout As New ItemLayoutEventArgs(1, New Rectangle(0, 0, 800, 30), Rectangle.Empty, Rectangle.Empty, Rectangle.Empty, New Rectangle(5, 8, 16, 16), New Rectangle(30, 9, 60, 14))
            form.LayoutCaption(layout)

            ' Close ends at 801, one pixel past the 800-wide caption, and is 31 tall against its
            ' 30; each button after it sits 35 further left: 766, 731, 696.
            Assert.Equal(New Rectangle(766, 0, 35, 31), layout.CloseBounds())
            Assert.Equal(New Rectangle(731, 0, 35, 31), layout.MaximizeBounds())
            Assert.Equal(New Rectangle(696, 0, 35, 31), layout.MinimizeBounds())
            Assert.Equal(New Rectangle(1, 1, 16, 16), layout.IconBounds())
            ' The text keeps its X and size, but its Y moves from 9 to 2.
            Assert.Equal(New Rectangle(30, 2, 60, 14), layout.TextBounds())
        End Using
    End Sub

    <Fact>
    Public Sub MenuHoversSelectsAndOpensItems()
        Using menu As New Updater.Properties.ComboBoxRenderer() With {.Size = New Size(200, 300)}
            Dim first As New ConfigurableItem()
            Dim second As New ConfigurableItem()
            Dim child As New SurfaceBinder()
            first.SubItems.AddItem(child)
            menu.Items.Add(first)
            menu.Items.Add(second)
            ' The row bounds read next exist only after layout; the two rows touch, with the
            ' second starting at the first's bottom.
            menu.PerformLayout()
            Dim firstRow As Rectangle = first.GetContentBounds()
            Dim secondRow As Rectangle = second.GetContentBounds()
            Assert.Equal(firstRow.Bottom, secondRow.Y)

            ' Hover follows the pointer: moving to the first row returns the second to Normal, and
            ' a hidden item is not hovered even with the pointer over it.
            Send(menu, "OnMouseMove", secondRow.Location)
            Assert.Equal(ItemState.Hover, second.GetItemState())
            Send(menu, "OnMouseMove", firstRow.Location)
            Assert.Equal(ItemState.Normal, second.GetItemState())
            second.Visible = False
            Send(menu, "OnMouseMove", secondRow.Location)
            Assert.Equal(ItemState.Normal, second.GetItemState())
            second.Visible = True
            ' The arrow starts 4 pixels right of the text's right edge, so arrow X + 1 equals text
            ' right + 5.
            Assert.Equal(second.GetArrowBounds().X + 1, second.GetTextBounds().Right + 5)

            ' A click on a plain item selects it, while a click on an item with sub-items expands
            ' it without selecting it and lays its child out between it and the next row.
            Send(menu, "OnMouseDown", secondRow.Location)
            Assert.True(second.Selected)
            Send(menu, "OnMouseDown", firstRow.Location)
            Assert.True(first.IsExpanded)
            Assert.False(first.Selected)
            Assert.Equal(firstRow.Bottom, child.GetContentBounds().Y)
            Assert.Equal(child.GetContentBounds().Bottom, second.GetContentBounds().Y)

            ' Selecting the child clears the second item's selection, and calling Select on the
            ' first item clears the child's, so in these steps selection moves instead of adding
            ' up.
            Send(menu, "OnMouseDown", child.GetContentBounds().Location)
            Assert.True(child.Selected)
            Assert.False(second.Selected)
            first.Select()
            Assert.False(child.Selected)
        End Using
    End Sub

    <Fact>
    Public Sub SubItemListInsertsUpToItsEnd()
        Dim owner As New ConfigurableItem()
        Dim last As New SurfaceBinder()
        ' InsertItem accepts an index up to the current count, so index 1 appends after the one
        ' item; index 3 is past the count of 2 and throws.
        owner.SubItems.InsertItem(0, New SurfaceBinder())
        owner.SubItems.InsertItem(1, last)
        Assert.Equal(1, owner.SubItems.IndexOfItem(last))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() owner.SubItems.InsertItem(3, New SurfaceBinder()))
    End Sub

    ''' <summary>
    ''' An item without an image starts its text at the left padding, even when the strip has an
    ''' image list.
    ''' </summary>
    <Fact>
    Public Sub MenuStripGivesTheIconAreaOnlyToItemsWithAnImage()
        Using strip As New PlainMenuStrip() With {.Size = New Size(300, 30)}
            Dim plain As New ConfigurableItem()
            strip.Images = New ImageList()
            strip.Items.Add(plain)
            strip.PerformLayout()
            ' 7 is the left padding, so the strip's image list alone does not push the text right
            ' for an item without an image.
            Assert.Equal(plain.GetContentBounds().X + 7, plain.GetTextBounds().X)
        End Using
    End Sub

    Private Shared Sub Send(target As Control, handler As String, location As Point)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, location.X, location.Y, 0)
        ' GetMethod searches the control's runtime type, where inherited non-public handlers are
        ' found too; if no method has that name it returns Nothing and Invoke throws
        ' NullReferenceException.
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub
End Class

''' <summary>
''' Paints nothing, so only the base's layout and mouse handling run.
''' </summary>
Friend NotInheritable Class PlainMenuStrip
    Inherits CustomMenuStripBase

    Public Overrides Sub PaintBackground(e As ToolStripRenderEventArgs)
    End Sub
    Public Overrides Sub PaintBorder(e As ToolStripRenderEventArgs)
    End Sub
    Public Overrides Sub PaintGrip(e As ToolStripRenderEventArgs)
    End Sub
    Public Overrides Sub PaintItemImage(e As ToolStripItemImageRenderEventArgs)
    End Sub
    Public Overrides Sub PaintItemText(e As ToolStripItemTextRenderEventArgs)
    End Sub
    Public Overrides Sub PaintItem(e As ToolStripItemRenderEventArgs)
    End Sub
    Public Overrides Sub PaintContent(e As PaintEventArgs)
    End Sub
    Public Overrides Sub PaintOverlay(e As PaintEventArgs)
    End Sub
    Public Overrides Sub PaintMenuItem(e As ItemPaintArgs)
    End Sub
End Class
