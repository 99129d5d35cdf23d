''' <summary>
''' Paints tool strips and menus in a flat dark theme by overriding the drawing hooks of
''' CustomRenderMenuStrip with fixed theme colors, brushes and pens. Each item hook branches on
''' Enabled, so disabled items get a gray or separately processed variant. The item background also
''' depends on Selected. The grip hook is empty, so no grip is drawn.
''' </summary>
Friend NotInheritable Class FlatToolStripRenderer
    Inherits CustomRenderMenuStrip

    Public Overrides Sub PaintToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        ' Clear fills the entire drawing surface and ignores item bounds, so anything already
        ' drawn on that surface is erased.
        e.Graphics.Clear(ThemeColors.CharcoalDark())
    End Sub

    Public Overrides Sub PaintToolStripBorder(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        ' The border follows the renderer's own ClientRectangle from its base, not a rectangle
        ' taken from the event args.
        ControlPaint.DrawBorder(e.Graphics, MyBase.ClientRectangle, ThemeColors.Ink(), ButtonBorderStyle.Solid)
    End Sub

    Public Overrides Sub PaintToolStripGrip(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
    End Sub

    Public Overrides Sub PaintSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)
        Dim contentRect = e.Item.ContentRectangle
        ' Draws a single horizontal line along the top edge of the item's content area. The rest
        ' of the separator's height is left unpainted by this method.
        e.Graphics.DrawLine(PenPalette.GetSeparatorPen(), contentRect.X, contentRect.Y, contentRect.Right, contentRect.Y)
    End Sub

    Public Overrides Sub PaintArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
        If e.Item.Enabled Then
            IconPainter.DrawArrow(e.Graphics, e.ArrowRectangle, e.Direction, ThemeColors.OffWhite())
        Else
            IconPainter.DrawArrow(e.Graphics, e.ArrowRectangle, e.Direction, ThemeColors.NeutralGray())
        End If
    End Sub

    Public Overrides Sub PaintItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' An enabled item that is selected by hover or keyboard uses the pressed brush. A selected
        ' but disabled item keeps the normal menu brush, so it never looks highlighted.
        If e.Item.Enabled AndAlso e.Item.Selected Then
            e.Graphics.FillRectangle(BrushPalette.GetPressedBrush(), e.Item.ContentRectangle)
        Else
            e.Graphics.FillRectangle(BrushPalette.GetMenuItemBrush(), e.Item.ContentRectangle)
        End If
    End Sub

    Public Overrides Sub PaintItemCheck(ByVal e As System.Windows.Forms.ToolStripItemImageRenderEventArgs)
        If e.Item.Enabled Then
            ' A glyph is drawn into the image rectangle whatever e.Image holds.
            IconPainter.DrawDefaultGlyph(e.Graphics, e.ImageRectangle, ThemeColors.BlueAccent())
        Else
            IconPainter.DrawDefaultGlyph(e.Graphics, e.ImageRectangle, ThemeColors.NeutralGray())
        End If
    End Sub

    Public Overrides Sub PaintItemImage(ByVal e As System.Windows.Forms.ToolStripItemImageRenderEventArgs)
        If e.Item.Enabled Then
            e.Graphics.DrawImage(e.Image, e.ImageRectangle)
        Else
            ' Disabled images go through GradientPainter instead of being drawn as they are.
            GradientPainter.DrawImage(e.Graphics, e.Image, e.ImageRectangle)
        End If
    End Sub

    Public Overrides Sub PaintItemText(ByVal e As System.Windows.Forms.ToolStripItemTextRenderEventArgs)
        If e.Item.Enabled Then
            TextRenderer.DrawText(e.Graphics, e.Text, e.TextFont, e.TextRectangle, ThemeColors.OffWhite(), e.TextFormat)
        Else
            TextRenderer.DrawText(e.Graphics, e.Text, e.TextFont, e.TextRectangle, ThemeColors.NeutralGray(), e.TextFormat)
        End If

    End Sub
End Class
