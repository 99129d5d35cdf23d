''' <summary>
''' Rich text box subclass that takes its colours from ThemeColors and pads its content by 4 pixels.
''' PaintContent clears to BackColor and fills a rounded path sized Width-1 by Height-1, which keeps
''' the stroke inside the control. It turns antialiasing on only after the fill, so only the outline
''' is smoothed, and picks the focus or inactive pen from Focused.
''' </summary>
Friend NotInheritable Class RoundedPanel
    Inherits PaddedRichTextBox

    Public Sub New()
        ForeColor = ThemeColors.SnowWhite()
        BackColor = ThemeColors.DeepNight()
        InnerPadding = New System.Windows.Forms.Padding(4, 4, 4, 4)
    End Sub

    Public Overrides Sub PaintContent(ByVal e As GraphicsPaintArgs)
        e.GetGraphics().Clear(BackColor)
        Dim path As System.Drawing.Drawing2D.GraphicsPath = RoundedPathFactory.CreateRoundedPath(CType(New Rectangle(0, 0, Width - 1, Height - 1), RectangleF), 1.0F, CornerFlags.All)
        e.GetGraphics().FillPath(BrushPalette.GetFieldBrush(), path)
        e.GetGraphics().SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If Focused Then
            e.GetGraphics().DrawPath(PenPalette.GetFocusPen(), path)
        Else
            e.GetGraphics().DrawPath(PenPalette.GetInactivePen(), path)
        End If

        path.Dispose()
    End Sub
End Class
