''' <summary>
''' Paints dark menu items and sub items.
''' </summary>
Friend NotInheritable Class ComboBoxRenderer
    Inherits MenuPainter

    ''' <summary>
    ''' Angle 90 runs the gradient top to bottom, from DeepNight to Ink across the whole client
    ''' area.
    ''' </summary>
    Public Overrides Sub PaintBackground(ByVal e As PaintEventArgs)
        GradientPainter.FillGradientRectangle(e.Graphics, Me.ClientRectangle, ThemeColors.DeepNight(), ThemeColors.Ink(), 90.0F)
    End Sub

    ''' <summary>
    ''' Left empty so nothing is painted over the items.
    ''' </summary>
    Public Overrides Sub PaintForeground(ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Paints one top-level item in three colour sets: highlighted, normal when Visible, and grey
    ''' when Visible is False.
    ''' </summary>
    Public Overrides Sub PaintItem(ByVal e As ItemPaintArgs)
        Dim highlighted As Boolean = e.GetStyle().IsHighlighted
        Dim showArrow As Boolean = e.GetStyle().HasChildren AndAlso Me.Items
        Dim itemBounds As Rectangle
        Dim arrowBounds As Rectangle
        Dim direction As ArrowDirection

        ' An open sub menu is not drawn as highlighted.
        If e.GetStyle().HasChildren AndAlso e.GetStyle().IsExpanded Then
            highlighted = False
        End If

        itemBounds = e.GetBounds()
        ' Shrinks the box by 3 px on the left and right and 2 px on the top and bottom, so a
        ' 100x24 item is filled as 94x20.
        itemBounds.Inflate(-3, -2)

        ' Highlight is tested first, so a highlighted item never gets the hover fill or border.
        If highlighted Then
            e.GetGraphics().FillRectangle(BrushPalette.GetBrush08(), itemBounds)
            ControlPaint.DrawBorder(e.GetGraphics(), itemBounds, ThemeColors.IndigoMuted(), ButtonBorderStyle.Solid)
        ElseIf e.GetOwner() = ItemState.Hover Then
            e.GetGraphics().FillRectangle(BrushPalette.GetBrush11(), itemBounds)
            ControlPaint.DrawBorder(e.GetGraphics(), itemBounds, ThemeColors.SlateGray(), ButtonBorderStyle.Solid)
        End If

        ' Image.
        If DirectCast(e.GetStyle(), TabItemBase).Image IsNot Nothing Then
            If DirectCast(e.GetStyle(), TabItemBase).Visible Then
                e.GetGraphics().DrawImage(DirectCast(e.GetStyle(), TabItemBase).Image, e.GetContentBounds())
            Else
                GradientPainter.DrawImage(e.GetGraphics(), DirectCast(e.GetStyle(), TabItemBase).Image, e.GetContentBounds())
            End If
        End If

        arrowBounds = e.GetOuterBounds()
        arrowBounds.Inflate(-1, -1)
        ' Only X moves, to 5 px past the text area. The width and height from the outer bounds,
        ' less 1 px per side, stay as they are.
        arrowBounds.X = e.GetInnerBounds().Right + 5

        If DirectCast(e.GetStyle(), TabItemBase).Visible Then
            If showArrow Then
                direction = ArrowDirection.Right
                ' The arrow points down while the sub menu is open and right otherwise.
                If e.GetStyle().IsExpanded Then
                    direction = ArrowDirection.Down
                End If

                If highlighted Then
                    IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, direction, ThemeColors.PaleGray())
                Else
                    IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, direction, ThemeColors.LightGray())
                End If
            End If

            ' Each branch returns after its text, so the grey drawing below runs only when Visible
            ' is False.
            If highlighted Then
                TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetStyle(), TabItemBase).Text, e.GetStyle().ResolveFont(), e.GetInnerBounds(), ThemeColors.PaleGray(), e.GetFormatFlags())
                Return
            End If

            TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetStyle(), TabItemBase).Text, e.GetStyle().ResolveFont(), e.GetInnerBounds(), ThemeColors.LightGray(), e.GetFormatFlags())
            Return
        End If

        ' Disabled item.
        If showArrow Then
            If e.GetStyle().IsExpanded Then
                IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, ArrowDirection.Down, ThemeColors.MediumGray())
            Else
                IconPainter.DrawArrow(e.GetGraphics(), arrowBounds, ArrowDirection.Right, ThemeColors.MediumGray())
            End If
        End If

        TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetStyle(), TabItemBase).Text, e.GetStyle().ResolveFont(), e.GetInnerBounds(), ThemeColors.MediumGray(), e.GetFormatFlags())
    End Sub

    ''' <summary>
    ''' Paints one sub item. LayoutSuspended takes the role that highlighting has for top-level
    ''' items.
    ''' </summary>
    Public Overrides Sub PaintSubItem(ByVal e As TextPaintEventArgs2)
        If DirectCast(e.GetPalette(), TabItemBase).LayoutSuspended Then
            e.GetGraphics().FillRectangle(BrushPalette.GetBrush02(), e.GetBounds())
            ' The 4 px strip at X = 0 is filled after the full background so it stays on top. The
            ' order of the two fills matters.
            e.GetGraphics().FillRectangle(BrushPalette.GetBrush01(), 0, e.GetBounds().Y, 4, e.GetBounds().Height)
        ElseIf e.GetTheme() = ItemState.Hover Then
            e.GetGraphics().FillRectangle(BrushPalette.GetBrush04(), e.GetBounds())
        End If

        ' Image.
        If DirectCast(e.GetPalette(), TabItemBase).Image IsNot Nothing Then
            If DirectCast(e.GetPalette(), TabItemBase).Visible Then
                e.GetGraphics().DrawImage(DirectCast(e.GetPalette(), TabItemBase).Image, e.GetInnerBounds())
            Else
                GradientPainter.DrawImage(e.GetGraphics(), DirectCast(e.GetPalette(), TabItemBase).Image, e.GetInnerBounds())
            End If
        End If

        ' As in PaintItem, text is PaleGray for LayoutSuspended, LightGray otherwise, and
        ' MediumGray when Visible is False.
        If DirectCast(e.GetPalette(), TabItemBase).Visible Then
            If DirectCast(e.GetPalette(), TabItemBase).LayoutSuspended Then
                TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetPalette(), TabItemBase).Text, e.GetPalette().ResolveFont(), e.GetTextBounds(), ThemeColors.PaleGray(), e.GetFormatFlags())
                Return
            End If

            TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetPalette(), TabItemBase).Text, e.GetPalette().ResolveFont(), e.GetTextBounds(), ThemeColors.LightGray(), e.GetFormatFlags())
            Return
        End If

        TextRenderer.DrawText(e.GetGraphics(), DirectCast(e.GetPalette(), TabItemBase).Text, e.GetPalette().ResolveFont(), e.GetTextBounds(), ThemeColors.MediumGray(), e.GetFormatFlags())
    End Sub
End Class
