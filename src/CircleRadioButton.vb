Imports System.Drawing.Drawing2D

Friend NotInheritable Class CircleRadioButton
    Inherits FlatRadioButtonBase

#Region " Paint "

    ''' <summary>
    ''' Draws the content.
    ''' </summary>
    ''' <param name="e">The graphics event arguments.</param>
    Public Overrides Sub PaintCore(ByVal e As TextRenderArgs)
        ' The order matters: background, fill, image, dot and text, then the border last so it is
        ' drawn over the edges of what lies inside.
        e.GetGraphics().Clear(Me.BackColor)
        e.GetGraphics().SmoothingMode = SmoothingMode.AntiAlias
        If Enabled Then
            e.GetGraphics().FillEllipse(BrushPalette.GetHighlightBrush(), e.GetBounds())
        Else
            e.GetGraphics().FillEllipse(BrushPalette.GetDisabledBoxBrush(), e.GetBounds())
        End If
        If Enabled Then
            DrawEnabledContent(e)
        Else
            DrawDisabledContent(e)
        End If
        If Enabled Then
            ' Only the Normal state gets Pen06. Every other state takes Pen05.
            If e.GetState() = ItemState.Normal Then
                e.GetGraphics().DrawEllipse(PenPalette.GetOutlinePen(), e.GetBounds())
            Else
                e.GetGraphics().DrawEllipse(PenPalette.GetHighlightPen(), e.GetBounds())
            End If
        Else
            e.GetGraphics().DrawEllipse(PenPalette.GetFocusPen(), e.GetBounds())
        End If
    End Sub

#End Region

#Region " The Drawing "

#Region " Enabled "

    ''' <summary>
    ''' Draws the content of the enabled control.
    ''' </summary>
    ''' <param name="e">The graphics event arguments.</param>
    Private Sub DrawEnabledContent(e As TextRenderArgs)
        If Image IsNot Nothing Then
            e.GetGraphics().DrawImage(Image, e.GetImageBounds())
        End If
        If Checked Then
            Dim rectangle As Rectangle = e.GetBounds()
            ' Shrinks by 3 pixels on every side, so 20x20 bounds give a 14x14 dot set 3 pixels in
            ' from each edge.
            rectangle.Inflate(-3, -3)
            e.GetGraphics().FillEllipse(BrushPalette.GetCheckMarkBrush(), rectangle)
        End If
        ' The text is laid out in the text bounds, while the image uses the image bounds.
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetTextBounds(), ForeColor, e.GetFormatFlags())
    End Sub

#End Region

#Region " Disabled "

    ''' <summary>
    ''' Draws the content of the disabled control.
    ''' </summary>
    ''' <param name="e">The graphics event arguments.</param>
    Private Sub DrawDisabledContent(e As TextRenderArgs)
        If Image IsNot Nothing Then
            GradientPainter.DrawImage(e.GetGraphics(), Image, e.GetImageBounds())
        End If
        If Checked Then
            Dim rectangle As Rectangle = e.GetBounds()
            rectangle.Inflate(-3, -3)
            e.GetGraphics().FillEllipse(BrushPalette.GetDisabledCheckMarkBrush(), rectangle)
        End If
        ' Disabled text is always NeutralGray, ignoring ForeColor.
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetTextBounds(), ThemeColors.NeutralGray(), e.GetFormatFlags())
    End Sub

#End Region

#End Region

End Class
