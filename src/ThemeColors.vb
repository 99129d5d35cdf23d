''' <summary>
''' Supplies the control palette as shared functions, each returning a fixed opaque color built by
''' Color.FromArgb from red, green and blue channels in the range 0 to 255, so alpha is always 255.
''' The class holds no state. Callers such as the disabled drawing path of CircleRadioButton, which
''' takes NeutralGray for its text, call the function they need on every paint.
''' </summary>
Friend NotInheritable Class ThemeColors

#Region " Colors "

    Public Shared Function GreenAccent() As Color
        Return Color.FromArgb(99, 191, 105)
    End Function

    Public Shared Function DarkSlate() As Color
        Return Color.FromArgb(52, 63, 72)
    End Function

    Public Shared Function SlateGray() As Color
        Return Color.FromArgb(66, 79, 90)
    End Function

    Public Shared Function MidSlate() As Color
        Return Color.FromArgb(94, 105, 114)
    End Function

    ''' <summary>
    ''' MediumGray returns the same channels as NeutralGray, 130 on each, so moving a caller from
    ''' one to the other changes no pixel.
    ''' </summary>
    Public Shared Function MediumGray() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function

    Public Shared Function LightGray() As Color
        Return Color.FromArgb(193, 193, 193)
    End Function

    Public Shared Function PaleGray() As Color
        Return Color.FromArgb(242, 242, 242)
    End Function

    Public Shared Function BlueAccent() As Color
        Return Color.FromArgb(15, 153, 217)
    End Function

    Public Shared Function DeepBlue() As Color
        Return Color.FromArgb(1, 119, 175)
    End Function

    Public Shared Function BrightBlue() As Color
        Return Color.FromArgb(17, 179, 255)
    End Function

    Public Shared Function NavyDark() As Color
        Return Color.FromArgb(40, 45, 73)
    End Function

    Public Shared Function IndigoMuted() As Color
        Return Color.FromArgb(61, 68, 112)
    End Function

    Public Shared Function NightBlack() As Color
        Return Color.FromArgb(23, 27, 35)
    End Function

    Public Shared Function CharcoalDark() As Color
        Return Color.FromArgb(37, 40, 48)
    End Function

    Public Shared Function White() As Color
        Return Color.FromArgb(255, 255, 255)
    End Function

    ''' <summary>
    ''' OffWhite is one step below White on every channel, 254 against 255. The two look nearly the
    ''' same but compare unequal as Color values.
    ''' </summary>
    Public Shared Function OffWhite() As Color
        Return Color.FromArgb(254, 254, 254)
    End Function

    ''' <summary>
    ''' CircleRadioButton draws its disabled text in this color, so changing it changes how every
    ''' disabled radio button label looks.
    ''' </summary>
    Public Shared Function NeutralGray() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function

    Public Shared Function DeepNight() As Color
        Return Color.FromArgb(17, 21, 27)
    End Function

    Public Shared Function SnowWhite() As Color
        Return Color.FromArgb(250, 250, 250)
    End Function

    Public Shared Function SkyBlue() As Color
        Return Color.FromArgb(130, 230, 255)
    End Function

    Public Shared Function DarkGray() As Color
        Return Color.FromArgb(51, 51, 51)
    End Function

    Public Shared Function Ink() As Color
        Return Color.FromArgb(20, 20, 20)
    End Function

    Public Shared Function ErrorRed() As Color
        Return Color.FromArgb(232, 17, 35)
    End Function

    Public Shared Function DarkRed() As Color
        Return Color.FromArgb(165, 13, 28)
    End Function

    Public Shared Function Midnight() As Color
        Return Color.FromArgb(29, 34, 44)
    End Function

#End Region

End Class
