' Paints a check box as a rounded box. DrawContent clears the background, fills the rounded path,
' lets the enabled or disabled helper draw the image, glyph and text, and then strokes the outline
' on top. Fill, glyph and text colors follow Enabled. The outline pen also follows the item state.
Imports System.Drawing.Drawing2D

Friend NotInheritable Class RoundCheckBox
    Inherits FlatCheckBoxBase

#Region " Material Skin "

    Public Overrides Sub DrawContent(ByVal e As TextRenderArgs)
        e.GetGraphics().Clear(BackColor)
        Dim borderRect As Rectangle = e.GetBounds()
        ' Shrinking by one keeps the stroked right and bottom edges inside the bounds: 20×20
        ' bounds give a 19×19 path.
        borderRect.Width -= 1
        borderRect.Height -= 1
        Dim borderPath As GraphicsPath = RoundedPathFactory.CreateRoundedPath(borderRect, 1.0F, CornerFlags.All)

        If Enabled Then
            e.GetGraphics().FillPath(BrushPalette.GetHighlightBrush(), borderPath)
        Else
            e.GetGraphics().FillPath(BrushPalette.GetDisabledBoxBrush(), borderPath)
        End If

        If Enabled Then
            DrawEnabledState(e)
        Else
            DrawDisabledState(e)
        End If

        ' Antialiasing is turned on only after the fill and content are drawn, so only the outline
        ' is smoothed.
        e.GetGraphics().SmoothingMode = SmoothingMode.AntiAlias

        If Enabled Then

            ' The outline pen is used only in Normal. Any other state gets the highlight pen.
            If e.GetState() = ItemState.Normal Then
                e.GetGraphics().DrawPath(PenPalette.GetOutlinePen(), borderPath)
            Else
                e.GetGraphics().DrawPath(PenPalette.GetHighlightPen(), borderPath)
            End If

        Else
            e.GetGraphics().DrawPath(PenPalette.GetInactivePen(), borderPath)
        End If

        ' The path is created in this method and disposed once both the fill and the outline have
        ' used it.
        borderPath.Dispose()
    End Sub

    Private Sub DrawEnabledState(ByVal e As TextRenderArgs)
        If Image IsNot Nothing Then
            e.GetGraphics().DrawImage(Image, e.GetImageBounds())
        End If

        If CheckState = CheckState.Checked Then
            IconPainter.DrawDefaultGlyph(e.GetGraphics(), e.GetBounds(), ThemeColors.BlueAccent())
        ElseIf CheckState = CheckState.Indeterminate Then
            Dim fillBoxRect As Rectangle = e.GetBounds()
            ' The indeterminate mark is the box inset by 3 on every side: 16×16 bounds at (0,0)
            ' give a 10×10 fill at (3,3).
            fillBoxRect.Inflate(-3, -3)
            e.GetGraphics().FillRectangle(BrushPalette.GetCheckMarkBrush(), fillBoxRect)
        End If

        ' Draw the text
        TextRenderer.DrawText(e.GetGraphics(), Me.Text, Font, e.GetTextBounds(), ForeColor, e.GetFormatFlags())
    End Sub

    Private Sub DrawDisabledState(ByVal e As TextRenderArgs)
        If Image IsNot Nothing Then
            ' A disabled image is drawn through GradientPainter instead of directly.
            GradientPainter.DrawImage(e.GetGraphics(), Image, e.GetImageBounds())
        End If

        If CheckState = CheckState.Checked Then
            IconPainter.DrawDefaultGlyph(e.GetGraphics(), e.GetBounds(), ThemeColors.NeutralGray())
        ElseIf CheckState = CheckState.Indeterminate Then
            Dim fillBoxRect As Rectangle = e.GetBounds()
            fillBoxRect.Inflate(-3, -3)
            e.GetGraphics().FillRectangle(BrushPalette.GetDisabledCheckMarkBrush(), fillBoxRect)
        End If

        ' Draw the text
        TextRenderer.DrawText(e.GetGraphics(), Me.Text, Font, e.GetTextBounds(), ThemeColors.NeutralGray(), e.GetFormatFlags())
    End Sub

#End Region

End Class
