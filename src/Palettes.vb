''' <summary>
''' Brushes in the theme colours. Each is created once and shared, so callers must not dispose it.
''' </summary>
Friend NotInheritable Class BrushPalette
    Private Shared ReadOnly brush01 As Brush = New SolidBrush(ThemeColors.BlueAccent())
    Private Shared ReadOnly brush02 As Brush = New SolidBrush(ThemeColors.NavyDark())
    Private Shared ReadOnly brush04 As Brush = New SolidBrush(ThemeColors.DarkSlate())
    Private Shared ReadOnly brush05 As Brush = New SolidBrush(ThemeColors.BlueAccent())
    Private Shared ReadOnly brush08 As Brush = New SolidBrush(ThemeColors.NavyDark())
    Private Shared ReadOnly brush09 As Brush = New SolidBrush(ThemeColors.IndigoMuted())
    Private Shared ReadOnly brush11 As Brush = New SolidBrush(ThemeColors.CharcoalDark())
    Private Shared ReadOnly brush14 As Brush = New SolidBrush(ThemeColors.NeutralGray())
    Private Shared ReadOnly brush15 As Brush = New SolidBrush(ThemeColors.DeepNight())
    Private Shared ReadOnly brush20 As Brush = New SolidBrush(ThemeColors.DarkRed())
    Private Shared ReadOnly brush21 As Brush = New SolidBrush(ThemeColors.ErrorRed())
    Private Shared ReadOnly brush22 As Brush = New SolidBrush(ThemeColors.Midnight())

    ''' <summary>
    ''' The marker strip of the selected sub item.
    ''' </summary>
    Public Shared Function GetBrush01() As Brush
        Return brush01
    End Function

    ''' <summary>
    ''' The selected sub item.
    ''' </summary>
    Public Shared Function GetBrush02() As Brush
        Return brush02
    End Function

    ''' <summary>
    ''' The hovered sub item.
    ''' </summary>
    Public Shared Function GetBrush04() As Brush
        Return brush04
    End Function

    ''' <summary>
    ''' The check dot and the indeterminate box.
    ''' </summary>
    Public Shared Function GetBrush05() As Brush
        Return brush05
    End Function

    ''' <summary>
    ''' Hovered caption and arrow buttons, highlighted menu items and the face of check and radio boxes.
    ''' </summary>
    Public Shared Function GetBrush08() As Brush
        Return brush08
    End Function

    ''' <summary>
    ''' Pressed buttons, selected list and menu items, and disabled progress and channel fills.
    ''' </summary>
    Public Shared Function GetBrush09() As Brush
        Return brush09
    End Function

    ''' <summary>
    ''' Menu item backgrounds and the hovered top-level item.
    ''' </summary>
    Public Shared Function GetBrush11() As Brush
        Return brush11
    End Function

    ''' <summary>
    ''' The check dot and indeterminate box when disabled.
    ''' </summary>
    Public Shared Function GetBrush14() As Brush
        Return brush14
    End Function

    ''' <summary>
    ''' The fill of text fields, list items and the track channel.
    ''' </summary>
    Public Shared Function GetBrush15() As Brush
        Return brush15
    End Function

    ''' <summary>
    ''' The pressed close button.
    ''' </summary>
    Public Shared Function GetBrush20() As Brush
        Return brush20
    End Function

    ''' <summary>
    ''' The hovered close button.
    ''' </summary>
    Public Shared Function GetBrush21() As Brush
        Return brush21
    End Function

    ''' <summary>
    ''' The face of disabled check and radio boxes.
    ''' </summary>
    Public Shared Function GetBrush22() As Brush
        Return brush22
    End Function
End Class

''' <summary>
''' One-pixel pens in the theme colours. Each is created once and shared, so callers must not dispose it.
''' </summary>
Friend NotInheritable Class PenPalette
    Private Shared ReadOnly pen05 As Pen = New Pen(ThemeColors.BlueAccent())
    Private Shared ReadOnly pen06 As Pen = New Pen(ThemeColors.IndigoMuted())
    Private Shared ReadOnly pen08 As Pen = New Pen(ThemeColors.NavyDark())
    Private Shared ReadOnly pen09 As Pen = New Pen(ThemeColors.MidSlate())
    Private Shared ReadOnly pen10 As Pen = New Pen(ThemeColors.DeepBlue())
    Private Shared ReadOnly pen11 As Pen = New Pen(ThemeColors.DarkSlate())
    Private Shared ReadOnly pen17 As Pen = New Pen(ThemeColors.SlateGray())

    ''' <summary>
    ''' Outlines of hovered or pressed boxes and of enabled buttons.
    ''' </summary>
    Public Shared Function GetPen05() As Pen
        Return pen05
    End Function

    ''' <summary>
    ''' Outlines of boxes in the normal state.
    ''' </summary>
    Public Shared Function GetPen06() As Pen
        Return pen06
    End Function

    ''' <summary>
    ''' Divider lines and the end ticks of a track bar.
    ''' </summary>
    Public Shared Function GetPen08() As Pen
        Return pen08
    End Function

    ''' <summary>
    ''' Focused field outlines, ticks and outlines of disabled radio boxes and toggles.
    ''' </summary>
    Public Shared Function GetPen09() As Pen
        Return pen09
    End Function

    ''' <summary>
    ''' The outline of the track bar thumb.
    ''' </summary>
    Public Shared Function GetPen10() As Pen
        Return pen10
    End Function

    ''' <summary>
    ''' Unfocused field outlines and outlines of disabled buttons and boxes.
    ''' </summary>
    Public Shared Function GetPen11() As Pen
        Return pen11
    End Function

    ''' <summary>
    ''' Menu separators.
    ''' </summary>
    Public Shared Function GetPen17() As Pen
        Return pen17
    End Function
End Class
