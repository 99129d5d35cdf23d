' Fills rectangles, ellipses and paths with a two-color linear gradient, and draws images through
' a color matrix. The fill overloads without isAngleScaleable pass False. Each fill sizes its
' brush to the shape's bounds, so the gradient runs from edge to edge, and disposes the brush
' after one fill. DrawImage reuses shared ImageAttributes, built once in the shared constructor by
' CreateColorMatrixAttributes.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Friend NotInheritable Class GradientPainter

	Private Shared defaultAttributes As ImageAttributes

	Shared Sub New()
		defaultAttributes = CreateColorMatrixAttributes(LumaWeights.Rec2020(), 1.0F, 1.0F, Color.Empty)
	End Sub

	Public Shared Sub FillGradientRectangle(g As Graphics, rect As Rectangle, color1 As Color, color2 As Color, angle As Single)
		GradientPainter.FillGradientRectangle(g, rect, color1, color2, angle, False)
	End Sub

	Public Shared Sub FillGradientRectangle(g As Graphics, rect As Rectangle, color1 As Color, color2 As Color, angle As Single, isAngleScaleable As Boolean)
		' Rectangles with no width or height are skipped, because a gradient has no extent to span
		' across them.
		If rect.Width > 0 AndAlso rect.Height > 0 Then
			Dim brush As New LinearGradientBrush(rect, color1, color2, angle, isAngleScaleable)
			g.FillRectangle(brush, rect)
			brush.Dispose()
		End If
	End Sub

	Public Shared Sub FillGradientEllipse(g As Graphics, rect As Rectangle, color1 As Color, color2 As Color, angle As Single)
		GradientPainter.FillGradientEllipse(g, rect, color1, color2, angle, False)
	End Sub

	Public Shared Sub FillGradientEllipse(g As Graphics, rect As Rectangle, color1 As Color, color2 As Color, angle As Single, isAngleScaleable As Boolean)
		If rect.Width > 0 AndAlso rect.Height > 0 Then
			Dim brush As New LinearGradientBrush(rect, color1, color2, angle, isAngleScaleable)
			g.FillEllipse(brush, rect)
			brush.Dispose()
		End If
	End Sub

	Public Shared Sub FillGradientPath(g As Graphics, path As GraphicsPath, color1 As Color, color2 As Color, angle As Single)
		GradientPainter.FillGradientPath(g, path, color1, color2, angle, False)
	End Sub

	Public Shared Sub FillGradientPath(g As Graphics, path As GraphicsPath, color1 As Color, color2 As Color, angle As Single, isAngleScaleable As Boolean)
		' The brush spans the path's bounding box, not the path itself, so the gradient's ends sit
		' on the box edges.
		Dim bounds As RectangleF = path.GetBounds()
		If Not (bounds.Width <= 0.0F) Then
			If Not (bounds.Height <= 0.0F) Then
				Dim brush As New LinearGradientBrush(bounds, color1, color2, angle, isAngleScaleable)
				g.FillPath(brush, path)
				brush.Dispose()
			End If
		End If
	End Sub

	Public Shared Sub DrawImage(g As Graphics, image As Image, rect As Rectangle)
		GradientPainter.DrawImageWithAttributes(g, image, rect, defaultAttributes)
	End Sub

	Public Shared Sub DrawImageWithAttributes(g As Graphics, image As Image, rect As Rectangle, attributes As ImageAttributes)
		' The whole source image, measured in pixels, is scaled into rect.
		g.DrawImage(image, rect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes)
	End Sub

	Public Shared Function CreateColorMatrixAttributes(weights As LumaWeights, alpha As Single, intensity As Single, tint As Color) As ImageAttributes
		' Tint channels are scaled to the 0 to 1 range in which ColorMatrix works.
		Dim red As Single = CSng(tint.R / 255.0)
		Dim green As Single = CSng(tint.G / 255.0)
		Dim blue As Single = CSng(tint.B / 255.0)
		Dim offset As Single = 1.0F - intensity
		' Each output color channel gets the same weighted sum of the input channels, which gives
		' a gray, plus that channel's tint minus offset. Alpha is multiplied by alpha. For
		' example, with intensity 0.5 and a white tint, offset is 0.5 and each channel gains 1 -
		' 0.5 = 0.5. With intensity 1 and Color.Empty, the added term is 0, so the result is a
		' plain weighted gray.
		Dim matrix As Single()() = New Single()() {
			New Single() {weights.RedWeight, weights.RedWeight, weights.RedWeight, 0.0F, 0.0F},
			New Single() {weights.GreenWeight, weights.GreenWeight, weights.GreenWeight, 0.0F, 0.0F},
			New Single() {weights.BlueWeight, weights.BlueWeight, weights.BlueWeight, 0.0F, 0.0F},
			New Single() {0.0F, 0.0F, 0.0F, alpha, 0.0F},
			New Single() {red - offset, green - offset, blue - offset, 0.0F, 1.0F}
		}
		Dim attributes As New ImageAttributes()
		' Ensures that no color key makes any pixels transparent.
		attributes.ClearColorKey()
		attributes.SetColorMatrix(New ColorMatrix(matrix))
		Return attributes
	End Function
End Class
