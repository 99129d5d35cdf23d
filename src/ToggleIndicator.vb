' Paints a check box as a two-state indicator inside a shape whose only rounded corner is the
' bottom-left one. PaintContent clips to that shape, lets DrawEnabled or DrawDisabled fill it with
' a color and a centered resource string chosen by Checked, and then resets the clip and strokes
' the outline.
Imports System.Drawing.Drawing2D

Friend NotInheritable Class ToggleIndicator
    Inherits CustomCheckBox

    Public Overrides Sub PaintContent(ByVal e As HeaderPaintArgs)
        e.GetGraphics().Clear(BackColor)
        Dim borderRect As Rectangle = ClientRectangle
        borderRect.Width -= 1
        borderRect.Height -= 1
        ' Width and height are cut by one so the stroke stays inside the client area. The radius
        ' of 3 applies only to the bottom-left corner.
        Dim borderPath As GraphicsPath = RoundedPathFactory.CreateRoundedPath(borderRect, 3, CornerFlags.BottomLeft)

        ' The clip confines the Clear calls in the helpers to the rounded shape.
        e.GetGraphics().SetClip(borderPath)

        If Enabled Then
            DrawEnabled(e)
        Else
            DrawDisabled(e)
        End If

        ' The clip is reset before the outline is drawn so the stroke is not cut down to its inner
        ' half.
        e.GetGraphics().ResetClip()

        If Enabled Then
            If e.GetState() = ItemState.Normal Then
                e.GetGraphics().DrawPath(PenPalette.GetOutlinePen(), borderPath)
            Else
                e.GetGraphics().DrawPath(PenPalette.GetHighlightPen(), borderPath)
            End If
        Else
            ' A disabled indicator always uses this pen, whatever its state.
            e.GetGraphics().DrawPath(PenPalette.GetFocusPen(), borderPath)
        End If

        borderPath.Dispose()
    End Sub

    Private Sub DrawEnabled(ByVal e As HeaderPaintArgs)
        If Checked Then
            e.GetGraphics().Clear(ThemeColors.NavyDark())
            ' Checked and unchecked each draw their own resource string, centered in the client
            ' area.
            TextRenderer.DrawText(e.GetGraphics(), ResourceStrings.GetString(1790375364), Font, ClientRectangle, ThemeColors.BlueAccent(), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Return
        End If

        e.GetGraphics().Clear(ThemeColors.NightBlack())
        TextRenderer.DrawText(e.GetGraphics(), ResourceStrings.GetString(1790375373), Font, ClientRectangle, ThemeColors.IndigoMuted(), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' Matches DrawEnabled except for the text color of the checked state; the unchecked drawing is
    ''' identical.
    ''' </summary>
    Private Sub DrawDisabled(ByVal e As HeaderPaintArgs)
        If Checked Then
            e.GetGraphics().Clear(ThemeColors.NavyDark())
            TextRenderer.DrawText(e.GetGraphics(), ResourceStrings.GetString(1790375364), Font, ClientRectangle, ThemeColors.DeepBlue(), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Return
        End If

        e.GetGraphics().Clear(ThemeColors.NightBlack())
        TextRenderer.DrawText(e.GetGraphics(), ResourceStrings.GetString(1790375373), Font, ClientRectangle, ThemeColors.IndigoMuted(), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

End Class
