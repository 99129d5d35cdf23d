''' <summary>
''' Paints the whole slider on each pass in a fixed order: background, ticks, channel, then thumb.
''' Each later step draws over the earlier ones, so the thumb always ends up on top.
''' </summary>
Friend NotInheritable Class TrackBarPainter
    Inherits TickedTrackBar

#Region "Draw Methods"
    Public Overrides Sub PaintTicks(ByVal e As ButtonPaintEventArgs)
        ' The clear wipes the previous frame. Without it, old tick and thumb pixels would stay
        ' visible after the thumb moves.
        e.Graphics.Clear(BackColor)
        If TickStyle <> TickStyle.None Then
            DrawTicks(e)
        End If
        DrawChannel(e)
        DrawThumb(e)
    End Sub

    '''------------------------------------------------------------------------------
    ''' Handle ticks drawing
    '''
    '''-----------------------------------------------------------------------------
    Private Sub DrawTicks(ByVal e As ButtonPaintEventArgs)
        Dim tickX As Integer
        Dim tickY As Integer
        Dim i As Integer

        Dim tickBand As Rectangle
        ' These rectangles are the bands the tick lines span. For a horizontal TopLeft style with
        ' ThumbBounds.Y = 20, the band runs from y = 10 to y = 17, which ends 3 pixels above the
        ' thumb.
        Select Case TickStyle
            Case TickStyle.TopLeft
                ' Calculate tick lengths
                If (Orientation = Orientation.Horizontal) Then
                    tickBand = New Rectangle(0, e.ThumbBounds.Y - 10, Width, 7)
                Else
                    tickBand = New Rectangle(0, 0, 7, Height)
                End If

            Case TickStyle.BottomRight
                ' Calculate tick lengths
                If (Orientation = Orientation.Horizontal) Then
                    tickBand = New Rectangle(0, e.ThumbBounds.Bottom + 2, Width, 7)
                Else
                    tickBand = New Rectangle(e.ThumbBounds.Right + 2, 0, 7, Height)
                End If

            ' With ticks on both sides, one band covers both sides. For ThumbBounds.Y = 20 and
            ' Height = 10, it runs from y = 10 to y = 39, which is 9 pixels past the thumb bottom
            ' at 30.
            Case Else ' TickStyle.Both
                ' Calculate tick lengths
                If (Orientation = Orientation.Horizontal) Then
                    tickBand = New Rectangle(0, e.ThumbBounds.Y - 10, Width, e.ThumbBounds.Height + 19)
                Else
                    tickBand = New Rectangle(e.ThumbBounds.X - 10, 0, e.ThumbBounds.Width + 19, Height)
                End If
        End Select

        If (Orientation = Orientation.Horizontal) Then

            ' Tick lines are drawn across the whole band. This clip strip, 2 pixels wider than the
            ' thumb on each side, keeps them out of the channel and thumb area.
            e.Graphics.ExcludeClip(New Rectangle(0, e.ThumbBounds.Y - 2, Width, e.ThumbBounds.Height + 4))

            For i = 0 To e.TickPositions().Length - 1
                tickX = e.TickPositions()(i)
                e.Graphics.DrawLine(PenPalette.GetFocusPen(), tickX, tickBand.Y, tickX, tickBand.Bottom)
            Next

            ' These two lines mark the thumb centre at its first and last positions. For
            ' ChannelBounds.X = 5 and a thumb 11 pixels wide, the first line is at 5 + 11 \ 2 =
            ' 10.
            Dim center1 As Integer = e.ChannelBounds.X + e.ThumbBounds.Size.Width \ 2
            Dim center2 As Integer = e.ChannelBounds.Right - e.ThumbBounds.Size.Width \ 2

            e.Graphics.DrawLine(PenPalette.GetDividerPen(), center1, tickBand.Y, center1, tickBand.Bottom)
            e.Graphics.DrawLine(PenPalette.GetDividerPen(), center2, tickBand.Y, center2, tickBand.Bottom)
        Else
            e.Graphics.ExcludeClip(New Rectangle(e.ThumbBounds.X - 2, 0, e.ThumbBounds.Width + 4, Height))
            For i = 0 To e.TickPositions().Length - 1
                tickY = e.TickPositions()(i)
                e.Graphics.DrawLine(PenPalette.GetFocusPen(), tickBand.X, tickY, tickBand.Right, tickY)
            Next

            Dim topTickMiddle As Integer = e.ChannelBounds.Y + e.ThumbBounds.Size.Height \ 2
            Dim bottomTickMiddle As Integer = e.ChannelBounds.Bottom - e.ThumbBounds.Size.Height \ 2

            e.Graphics.DrawLine(PenPalette.GetFocusPen(), tickBand.X, topTickMiddle, tickBand.Right, topTickMiddle)
            e.Graphics.DrawLine(PenPalette.GetFocusPen(), tickBand.X, bottomTickMiddle, tickBand.Right, bottomTickMiddle)
        End If

        ' The clip is reset here, or the channel and thumb drawn next would be cut by the excluded
        ' strip.
        e.Graphics.ResetClip()
    End Sub

    Private Sub DrawChannel(ByVal e As ButtonPaintEventArgs)
        ' must paint the thumb-free space with non-transparent color,
        ' otherwise it would be not smooth when being moved
        e.Graphics.FillRectangle(BrushPalette.GetFieldBrush(), e.ChannelBounds)

        If Me.Enabled Then
            ' Paint channel using gradient
            GradientPainter.FillGradientRectangle(e.Graphics, e.SelectedBounds, ThemeColors.DeepBlue, ThemeColors.BrightBlue, 0.0F)
        Else
            e.Graphics.FillRectangle(BrushPalette.GetPressedBrush(), e.SelectedBounds)
        End If
    End Sub


    Private Sub DrawThumb(ByVal e As ButtonPaintEventArgs)
        ' The outline pen draws on the right and bottom edges, so the rectangle shrinks by 1 to
        ' keep it inside the bounds. An 11x21 thumb gives a 10x20 path.
        Dim thumbRectangle As Rectangle = e.ThumbBounds

        thumbRectangle.Width -= 1
        thumbRectangle.Height -= 1
        ' Calculate outline graphics path
        Dim thumbPath As Drawing2D.GraphicsPath = RoundedPathFactory.CreateRoundedPath(CType(thumbRectangle, RectangleF), 2.0F, CornerFlags.All)
        ' Paint thumb with gradient brush
        e.Graphics.SetClip(thumbPath)
        ' The gradient spans the whole client area, but the thumb-path clip limits painting to the
        ' thumb. The colour at any point depends on where the thumb sits.
        If Enabled Then
            Select Case e.State
                Case ItemState.Hover
                    GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.BrightBlue, ThemeColors.BlueAccent, 90.0F)

                Case ItemState.Pressed
                    GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.DeepBlue, ThemeColors.BlueAccent, 90.0F)
                Case Else
                    GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.BlueAccent, ThemeColors.DeepBlue, 90.0F)
            End Select
        Else
            ' Clear also respects the current clip, so only the thumb interior turns grey.
            e.Graphics.Clear(ThemeColors.IndigoMuted)
        End If
        ' The clip is reset before the outline is drawn, so the anti-aliased border is not
        ' trimmed.
        e.Graphics.ResetClip()
        ' Paint outline border
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.DrawPath(PenPalette.GetThumbPen(), thumbPath)
        thumbPath.Dispose()
    End Sub

#End Region


    Public Sub New()
        MyBase.New()
    End Sub
End Class
