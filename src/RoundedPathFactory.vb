''' <summary>
''' Builds closed outlines. The RectangleF overload rounds corners with arcs. The Rectangle overload
''' cuts corners with straight diagonal lines.
''' </summary>
Friend NotInheritable Class RoundedPathFactory
#Region "CreateRoundedPath"
	''' <summary>
	''' Create a new GraphicsPath instance with rounded corners.
	''' </summary>
	''' <param name="rect">Size and position of the rectangle.</param>
	''' <param name="cornerRadius">Radius used to create rounded corners.</param>
	''' <param name="rCorners">Determines which corners should be rounded.</param>
	''' <returns>New populated GraphicsPath instance.</returns>
	Public Shared Function CreateRoundedPath(ByVal rect As RectangleF,
	                                         ByVal cornerRadius As Single,
	                                         ByVal rCorners As CornerFlags) As Drawing2D.GraphicsPath

		' Return an empty path if width or height are 0
		Dim path As New Drawing2D.GraphicsPath

		' A zero or negative width or height returns an empty path with no figure, never Nothing.
		If rect.Width <= 0F OrElse rect.Height <= 0F Then Return path

		' Just create a regular rectangle if no corners are rounded
		If cornerRadius <= 0F OrElse rCorners = 0 Then
			' A radius of zero or less, or no corner flags, gives a plain rectangle.
			path.AddRectangle(rect)
		Else
			' Make sure the radius isn't larger than the width or height of the rectangle
			Dim cornerDiameter As Single = Math.Min(Math.Min(rect.Width, rect.Height) / 2.0F, cornerRadius * 2)

			' Define start point of the corner
			Dim arc As New RectangleF(rect.Location, New SizeF(cornerDiameter, cornerDiameter))

			' Top left corner is rounded
			If (CornerFlags.TopLeft And rCorners) = CornerFlags.TopLeft Then
				' The arc box is cornerDiameter square, limited to half the shorter side. For a
				' 10x20 rectangle, radius 2 gives min(5, 4) = 4, and radius 10 gives 5. Arcs run
				' clockwise from 180, 270, 0 and 90 degrees, and GraphicsPath joins each one to
				' the previous end.
				path.AddArc(arc, 180.0F, 90.0F)
			Else
				' Top left corner is not rounded
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X, arc.Y)
				path.AddLine(arc.X, arc.Y, arc.X + arc.Width, arc.Y)
			End If

			' Top right corner is rounded
			arc.X = rect.Right - cornerDiameter
			' The box moves to the right edge by changing X only; the line before the bottom-right
			' block changes only Y. The four corner blocks must keep this clockwise order, or the
			' outline crosses itself.
			If (CornerFlags.TopRight And rCorners) = CornerFlags.TopRight Then
				path.AddArc(arc, 270F, 90F)
			Else
				' Top right corner is not rounded
				path.AddLine(arc.X, arc.Y, arc.X + arc.Width, arc.Y)
				path.AddLine(arc.X + arc.Width, arc.Y + arc.Height, arc.X + arc.Width, arc.Y)
			End If

			' Bottom right corner is rounded
			arc.Y = rect.Bottom - cornerDiameter
			If (CornerFlags.BottomRight And rCorners) = CornerFlags.BottomRight Then
				path.AddArc(arc, 0F, 90F)
			Else
				' Bottom right corner is not rounded
				path.AddLine(arc.X + arc.Width, arc.Y, arc.X + arc.Width, arc.Y + arc.Height)
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X + arc.Width, arc.Y + arc.Height)
			End If

			' Bottom left corner is rounded
			arc.X = rect.X
			If (CornerFlags.BottomLeft And rCorners) = CornerFlags.BottomLeft Then
				path.AddArc(arc, 90F, 90F)
			Else
				' Bottom left corner is not rounded
				path.AddLine(arc.X + arc.Width, arc.Y + arc.Height, arc.X, arc.Y + arc.Height)
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X, arc.Y)
			End If
		End If

		' Closing the figure joins the bottom-left corner back to the start point.
		path.CloseFigure()
		Return path
	End Function

	''' <summary>
	''' Create a new GraphicsPath instance with cut-off corners.
	''' </summary>
	''' <param name="rect">Size and position of the rectangle.</param>
	''' <param name="cornerRadius">Size of the cut-off corners.</param>
	''' <param name="rCorners">Determines which corners should be cut off.</param>
	''' <returns>New populated GraphicsPath instance.</returns>
	Public Shared Function CreateRoundedPath(ByVal rect As Rectangle,
	                                         ByVal cornerRadius As Integer,
	                                         ByVal rCorners As CornerFlags) As Drawing2D.GraphicsPath

		' Return an empty path if width or height are 0
		Dim path As New Drawing2D.GraphicsPath

		' This overload follows the same empty-path rule as the RectangleF overload.
		If rect.Width <= 0 OrElse rect.Height <= 0 Then Return path

		' Just create a regular rectangle if no corners are rounded
		If cornerRadius <= 0 OrElse rCorners = 0 Then
			path.AddRectangle(rect)
		Else
			' Make sure the radius isn't larger than the width or height of the rectangle
			cornerRadius = Math.Min(Math.Min(rect.Width, rect.Height) \ 2, cornerRadius)

			' Define start point of the corner
			Dim arc As New Rectangle(rect.Location, New Size(cornerRadius, cornerRadius))

			' Top left corner is rounded
			If (CornerFlags.TopLeft And rCorners) = CornerFlags.TopLeft Then
				' The corner is cut by one diagonal of cornerRadius, using integer halving. For a
				' 7x20 rectangle with radius 5, the cut is min(3, 5) = 3 pixels.
				path.AddLine(arc.X, arc.Bottom, arc.Right, arc.Y)
			Else

				' Top left corner is not rounded
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X, arc.Y)
				path.AddLine(arc.X, arc.Y, arc.X + arc.Width, arc.Y)
			End If

			' Top right corner is rounded
			arc.X = rect.Right - cornerRadius
			If (CornerFlags.TopRight And rCorners) = CornerFlags.TopRight Then
				path.AddLine(arc.X, arc.Y, arc.Right, arc.Bottom)
			Else

				' Top right corner is not rounded
				path.AddLine(arc.X, arc.Y, arc.X + arc.Width, arc.Y)
				path.AddLine(arc.X + arc.Width, arc.Y + arc.Height, arc.X + arc.Width, arc.Y)
			End If

			' Bottom right corner is rounded
			arc.Y = rect.Bottom - cornerRadius
			If (CornerFlags.BottomRight And rCorners) = CornerFlags.BottomRight Then
				path.AddLine(arc.Right, arc.Y, arc.X, arc.Bottom)
			Else

				' Bottom right corner is not rounded
				path.AddLine(arc.X + arc.Width, arc.Y, arc.X + arc.Width, arc.Y + arc.Height)
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X + arc.Width, arc.Y + arc.Height)
			End If

			' Bottom left corner is rounded
			arc.X = rect.X
			If (CornerFlags.BottomLeft And rCorners) = CornerFlags.BottomLeft Then
				path.AddLine(arc.Right, arc.Bottom, arc.X, arc.Y)
			Else

				' Bottom left corner is not rounded
				path.AddLine(arc.X + arc.Width, arc.Y + arc.Height, arc.X, arc.Y + arc.Height)
				path.AddLine(arc.X, arc.Y + arc.Height, arc.X, arc.Y)
			End If
		End If

		' Closing the figure joins the last corner back to the start point.
		path.CloseFigure()
		Return path
	End Function
#End Region
End Class
