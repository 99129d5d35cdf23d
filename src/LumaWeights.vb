''' <summary>
''' Weights of the red, green and blue channels for grayscale conversion.
''' </summary>
Friend Structure LumaWeights
    ''' <summary>
    ''' Each weight multiplies one channel. Factories keep the given values unscaled, and Create
    ''' accepts any values without checking their sum.
    ''' </summary>
    Public ReadOnly RedWeight As Single
    Public ReadOnly GreenWeight As Single
    Public ReadOnly BlueWeight As Single

    ''' <summary>
    ''' Private, so instances come from the shared factory functions or the default structure value,
    ''' whose weights are all zero.
    ''' </summary>
    Private Sub New(ByVal red As Single, ByVal green As Single, ByVal blue As Single)
        Me.RedWeight = red
        Me.GreenWeight = green
        Me.BlueWeight = blue
    End Sub

    Public Shared Function Rec2020() As LumaWeights
        Return New LumaWeights(0.2627F, 0.678F, 0.0593F)
    End Function

    Public Shared Function Rec709() As LumaWeights
        Return New LumaWeights(0.2126F, 0.7152F, 0.0722F)
    End Function

    Public Shared Function Rec601() As LumaWeights
        Return New LumaWeights(0.299F, 0.587F, 0.114F)
    End Function

    Public Shared Function Equal() As LumaWeights
        ' The three weights sum to 0.999, so pure white (255, 255, 255) maps to 254.745 rather
        ' than 255.
        Return New LumaWeights(0.333F, 0.333F, 0.333F)
    End Function

    Public Shared Function Create(ByVal red As Single, ByVal green As Single, ByVal blue As Single) As LumaWeights
        Return New LumaWeights(red, green, blue)
    End Function
End Structure
