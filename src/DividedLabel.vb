''' <summary>
''' Paints the label as a divider: it clears the background, draws a line across the vertical
''' middle, and draws the text over the line with BackColor behind it, in one color when enabled and
''' another when disabled.
''' </summary>
Friend NotInheritable Class DividedLabel
    Inherits TextLabelControl

#Region " Material Skin "

    Public Overrides Sub PaintText(ByVal e As TextPaintEventArgs)
        e.GetGraphics().Clear(BackColor)
        Dim halfHeight As Integer = Height \ 2
        e.GetGraphics().DrawLine(PenPalette.GetDividerPen(), 0, halfHeight, Width, halfHeight)

        If Enabled Then
            TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetBounds(), ThemeColors.IndigoMuted(), BackColor, e.GetTextFlags())
        Else
            TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetBounds(), ThemeColors.NeutralGray(), BackColor, e.GetTextFlags())
        End If

    End Sub

#End Region

End Class
