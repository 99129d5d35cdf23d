''' <summary>
''' Brushes in the theme colours. Each is created once and shared, so callers must not dispose it.
''' </summary>
Friend NotInheritable Class BrushPalette
    Private Shared ReadOnly markerBrush As Brush = New SolidBrush(ThemeColors.BlueAccent())
    Private Shared ReadOnly selectedSubItemBrush As Brush = New SolidBrush(ThemeColors.NavyDark())
    Private Shared ReadOnly hoveredSubItemBrush As Brush = New SolidBrush(ThemeColors.DarkSlate())
    Private Shared ReadOnly checkMarkBrush As Brush = New SolidBrush(ThemeColors.BlueAccent())
    Private Shared ReadOnly highlightBrush As Brush = New SolidBrush(ThemeColors.NavyDark())
    Private Shared ReadOnly pressedBrush As Brush = New SolidBrush(ThemeColors.IndigoMuted())
    Private Shared ReadOnly menuItemBrush As Brush = New SolidBrush(ThemeColors.CharcoalDark())
    Private Shared ReadOnly disabledCheckMarkBrush As Brush = New SolidBrush(ThemeColors.NeutralGray())
    Private Shared ReadOnly fieldBrush As Brush = New SolidBrush(ThemeColors.DeepNight())
    Private Shared ReadOnly closePressedBrush As Brush = New SolidBrush(ThemeColors.DarkRed())
    Private Shared ReadOnly closeHoverBrush As Brush = New SolidBrush(ThemeColors.ErrorRed())
    Private Shared ReadOnly disabledBoxBrush As Brush = New SolidBrush(ThemeColors.Midnight())

    ''' <summary>
    ''' The marker strip of the selected sub item.
    ''' </summary>
    Public Shared Function GetMarkerBrush() As Brush
        Return markerBrush
    End Function

    ''' <summary>
    ''' The selected sub item.
    ''' </summary>
    Public Shared Function GetSelectedSubItemBrush() As Brush
        Return selectedSubItemBrush
    End Function

    ''' <summary>
    ''' The hovered sub item.
    ''' </summary>
    Public Shared Function GetHoveredSubItemBrush() As Brush
        Return hoveredSubItemBrush
    End Function

    ''' <summary>
    ''' The check dot and the indeterminate box.
    ''' </summary>
    Public Shared Function GetCheckMarkBrush() As Brush
        Return checkMarkBrush
    End Function

    ''' <summary>
    ''' Hovered caption and arrow buttons, highlighted menu items and the face of check and radio boxes.
    ''' </summary>
    Public Shared Function GetHighlightBrush() As Brush
        Return highlightBrush
    End Function

    ''' <summary>
    ''' Pressed buttons, selected list and menu items, and disabled progress and channel fills.
    ''' </summary>
    Public Shared Function GetPressedBrush() As Brush
        Return pressedBrush
    End Function

    ''' <summary>
    ''' Menu item backgrounds and the hovered top-level item.
    ''' </summary>
    Public Shared Function GetMenuItemBrush() As Brush
        Return menuItemBrush
    End Function

    ''' <summary>
    ''' The check dot and indeterminate box when disabled.
    ''' </summary>
    Public Shared Function GetDisabledCheckMarkBrush() As Brush
        Return disabledCheckMarkBrush
    End Function

    ''' <summary>
    ''' The fill of text fields, list items and the track channel.
    ''' </summary>
    Public Shared Function GetFieldBrush() As Brush
        Return fieldBrush
    End Function

    ''' <summary>
    ''' The pressed close button.
    ''' </summary>
    Public Shared Function GetClosePressedBrush() As Brush
        Return closePressedBrush
    End Function

    ''' <summary>
    ''' The hovered close button.
    ''' </summary>
    Public Shared Function GetCloseHoverBrush() As Brush
        Return closeHoverBrush
    End Function

    ''' <summary>
    ''' The face of disabled check and radio boxes.
    ''' </summary>
    Public Shared Function GetDisabledBoxBrush() As Brush
        Return disabledBoxBrush
    End Function
End Class

''' <summary>
''' One-pixel pens in the theme colours. Each is created once and shared, so callers must not dispose it.
''' </summary>
Friend NotInheritable Class PenPalette
    Private Shared ReadOnly highlightPen As Pen = New Pen(ThemeColors.BlueAccent())
    Private Shared ReadOnly outlinePen As Pen = New Pen(ThemeColors.IndigoMuted())
    Private Shared ReadOnly dividerPen As Pen = New Pen(ThemeColors.NavyDark())
    Private Shared ReadOnly focusPen As Pen = New Pen(ThemeColors.MidSlate())
    Private Shared ReadOnly thumbPen As Pen = New Pen(ThemeColors.DeepBlue())
    Private Shared ReadOnly inactivePen As Pen = New Pen(ThemeColors.DarkSlate())
    Private Shared ReadOnly separatorPen As Pen = New Pen(ThemeColors.SlateGray())

    ''' <summary>
    ''' Outlines of hovered or pressed boxes and of enabled buttons.
    ''' </summary>
    Public Shared Function GetHighlightPen() As Pen
        Return highlightPen
    End Function

    ''' <summary>
    ''' Outlines of boxes in the normal state.
    ''' </summary>
    Public Shared Function GetOutlinePen() As Pen
        Return outlinePen
    End Function

    ''' <summary>
    ''' Divider lines and the end ticks of a track bar.
    ''' </summary>
    Public Shared Function GetDividerPen() As Pen
        Return dividerPen
    End Function

    ''' <summary>
    ''' Focused field outlines, ticks and outlines of disabled radio boxes and toggles.
    ''' </summary>
    Public Shared Function GetFocusPen() As Pen
        Return focusPen
    End Function

    ''' <summary>
    ''' The outline of the track bar thumb.
    ''' </summary>
    Public Shared Function GetThumbPen() As Pen
        Return thumbPen
    End Function

    ''' <summary>
    ''' Unfocused field outlines and outlines of disabled buttons and boxes.
    ''' </summary>
    Public Shared Function GetInactivePen() As Pen
        Return inactivePen
    End Function

    ''' <summary>
    ''' Menu separators.
    ''' </summary>
    Public Shared Function GetSeparatorPen() As Pen
        Return separatorPen
    End Function
End Class
