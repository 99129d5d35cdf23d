''' <summary>
''' Paints dark menu items and sub items.
''' </summary>
Friend NotInheritable Class ComboBoxRenderer
    Inherits MenuPainter

    Public Overrides Sub PaintBackground(ByVal e As PaintEventArgs)
        ' Fills the whole client area from DeepNight to Ink, passing 90 as the gradient angle.
        GradientPainter.FillGradientRectangle(e.Graphics, Me.ClientRectangle, ThemeColors.DeepNight(), ThemeColors.Ink(), 90.0F)
    End Sub

    ''' <summary>
    ''' Draws nothing; everything is drawn by the background and per-item methods.
    ''' </summary>
    Public Overrides Sub PaintForeground(ByVal e As PaintEventArgs)
    End Sub

    Public Overrides Sub PaintItem(ByVal e As ItemPaintArgs)
        Dim highlighted As Boolean = e.GetItem().Selected
        ' The arrow needs both child items and ItemsEnabled; an item without children never gets
        ' one.
        Dim showArrow As Boolean = e.GetItem().HasChildren AndAlso Me.ItemsEnabled
        Dim itemBounds As Rectangle
        Dim arrowBounds As Rectangle
        Dim direction As ArrowDirection

        ' An open sub menu is not drawn as highlighted.
        If e.GetItem().HasChildren AndAlso e.GetItem().IsExpanded Then
            highlighted = False
        End If

        itemBounds = e.GetBounds()
        ' Shrinks the fill area by 3 px per side horizontally and 2 px vertically. Example: bounds
        ' (0, 0, 100, 24) become (3, 2, 94, 20).
        itemBounds.Inflate(-3, -2)

        ' Highlight wins over hover; an item with neither gets no fill, so the background gradient
        ' shows through.
        If highlighted Then
            e.GetGraphics().FillRectangle(BrushPalette.GetHighlightBrush(), itemBounds)
            ControlPaint.DrawBorder(e.GetGraphics(), itemBounds, ThemeColors.IndigoMuted(), ButtonBorderStyle.Solid)
        ElseIf e.GetState() = ItemState.Hover Then
            e.GetGraphics().FillRectangle(BrushPalette.GetMenuItemBrush(), itemBounds)
            ControlPaint.DrawBorder(e.GetGraphics(), itemBounds, ThemeColors.SlateGray(), ButtonBorderStyle.Solid)
        End If

        ' Image.
        If e.GetItem().Image IsNot Nothing Then
            ' When Visible is False the image goes through GradientPainter.DrawImage instead of
            ' being drawn directly.
            If e.GetItem().Visible Then
                e.GetGraphics().DrawImage(e.GetItem().Image, e.GetImageBounds())
            Else
                GradientPainter.DrawImage(e.GetGraphics(), e.GetItem().Image, e.GetImageBounds())
            End If
        End If

        arrowBounds = e.GetArrowBounds()
        ' Shrinks by 1 px per side, then moves the arrow to 5 px right of the text, whatever X
        ' GetArrowBounds gave.
        arrowBounds.Inflate(-1, -1)
        arrowBounds.X = e.GetTextBounds().Right + 5

        If e.GetItem().Visible Then
            If showArrow Then
                direction = ArrowDirection.Right
                ' Right for a closed sub menu, Down for an open one.
                If e.GetItem().IsExpanded Then
                    direction = ArrowDirection.Down
                End If

                If highlighted Then
                    IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, direction, ThemeColors.PaleGray())
                Else
                    IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, direction, ThemeColors.LightGray())
                End If
            End If

            If highlighted Then
                ' Highlighted items get the lighter PaleGray text, matching the arrow color chosen
                ' above.
                TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.PaleGray(), e.GetFormatFlags())
                Return
            End If

            TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.LightGray(), e.GetFormatFlags())
            Return
        End If

        ' Disabled item.
        If showArrow Then
            ' Arrow direction follows IsExpanded as above, but always in MediumGray.
            If e.GetItem().IsExpanded Then
                IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, ArrowDirection.Down, ThemeColors.MediumGray())
            Else
                IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, ArrowDirection.Right, ThemeColors.MediumGray())
            End If
        End If

        TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.MediumGray(), e.GetFormatFlags())
    End Sub

    ''' <summary>
    ''' Paints one sub item. Selected takes the role that highlighting has for top-level
    ''' items.
    ''' </summary>
    Public Overrides Sub PaintSubItem(ByVal e As SubItemPaintArgs)
        ' A selected sub item gets a full fill plus a 4 px marker strip at X 0 over the item's
        ' full height; hover only applies when not selected.
        If e.GetItem().Selected Then
            e.GetGraphics().FillRectangle(BrushPalette.GetSelectedSubItemBrush(), e.GetBounds())
            e.GetGraphics().FillRectangle(BrushPalette.GetMarkerBrush(), 0, e.GetBounds().Y, 4, e.GetBounds().Height)
        ElseIf e.GetState() = ItemState.Hover Then
            e.GetGraphics().FillRectangle(BrushPalette.GetHoveredSubItemBrush(), e.GetBounds())
        End If

        ' Image.
        If e.GetItem().Image IsNot Nothing Then
            ' Same image rule as PaintItem: Visible False routes the image through
            ' GradientPainter.DrawImage.
            If e.GetItem().Visible Then
                e.GetGraphics().DrawImage(e.GetItem().Image, e.GetImageBounds())
            Else
                GradientPainter.DrawImage(e.GetGraphics(), e.GetItem().Image, e.GetImageBounds())
            End If
        End If

        ' As in PaintItem, text is PaleGray for Selected, LightGray otherwise, and
        ' MediumGray when Visible is False.
        If e.GetItem().Visible Then
            If e.GetItem().Selected Then
                TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.PaleGray(), e.GetFormatFlags())
                Return
            End If

            TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.LightGray(), e.GetFormatFlags())
            Return
        End If

        TextRenderer.DrawText(e.GetGraphics(), e.GetItem().Text, e.GetItem().ResolveFont(), e.GetTextBounds(), ThemeColors.MediumGray(), e.GetFormatFlags())
    End Sub
End Class
