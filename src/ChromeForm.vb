' Draws the form's own caption bar and border at run time, in place of the standard window frame,
' through the two abstract hooks PaintFrame and PaintArea. WndProc intercepts the non-client
' paint, activation, mouse and hit-test messages. It records which caption button the mouse is
' over and whether a press began on one, and it turns button releases into Close or WindowState
' changes. Every change in that state goes through RedrawFrame. RedrawFrame recomputes
' _captionLayout, then paints the border strips and then the caption onto the window DC. The size,
' resize and move overrides keep the frame and MaximizedBounds current.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public MustInherit Class ChromeForm
    Inherits Form

    ''' <summary>
    ''' Built once in the constructor, with LayoutCaption handed in as its callback. Every hit test
    ''' and every paint reads its rectangles from it, so RedrawFrame calls ComputeLayout before it
    ''' draws anything.
    ''' </summary>
    Private _captionLayout As CaptionLayout
    ''' <summary>
    ''' Set by a non-client press that lands on a caption button and cleared on release or on a
    ''' leave message. Together with _hoverState it decides whether a button shows as Pressed.
    ''' </summary>
    Private _pressedOnControlBox As Boolean
    Private _mouseLeaveTracked As Boolean
    ''' <summary>
    ''' Holds the caption button that the last hit test found under the mouse, or None when the
    ''' mouse is over none of them.
    ''' </summary>
    Private _hoverState As CaptionButton
    ''' <summary>
    ''' When set, the caption is drawn widened into the border, and the border's top strip is left
    ''' to DrawCaption.
    ''' </summary>
    Private _frameEnabled As Boolean
    ''' <summary>
    ''' Set only in OnHandleCreated at run time. While it is False, WndProc passes every message
    ''' straight to the base and RedrawFrame draws nothing, so the designer shows the standard
    ''' frame.
    ''' </summary>
    Private _customFrameActive As Boolean
    Private _smallIcon As Icon
    ''' <summary>
    ''' True between OnResizeBegin and OnResizeEnd. During that time DrawBorder paints the whole
    ''' border ring in one unbuffered pass instead of strip by strip.
    ''' </summary>
    Private _inResize As Boolean

    ''' <summary>
    ''' Called by DrawCaption with buffered graphics clipped to the caption rectangle, the three
    ''' button states and every layout rectangle.
    ''' </summary>
    Public MustOverride Sub PaintFrame(ByVal e As FlatPaintEventArgs)

    ''' <summary>
    ''' Called once per border strip, or once for the whole ring while a resize is in progress,
    ''' together with the inner client edge and the border width.
    ''' </summary>
    Public MustOverride Sub PaintArea(ByVal e As GroupPaintEventArgs)

    Public Sub New()
        ' The frame is repainted explicitly through RedrawFrame, so automatic full redraw on
        ' resize is turned off.
        ResizeRedraw = False
        _captionLayout = New CaptionLayout(Me, New ActionHandler(AddressOf LayoutCaption))
        ' Built from the current Icon at the system small-icon size. SetIcon rebuilds it whenever
        ' the icon changes.
        _smallIcon = New Icon(Icon, SystemInformation.SmallIconSize)
    End Sub

    Protected Function IsFrameEnabled() As Boolean
        Return _frameEnabled
    End Function

    Protected Sub SetFrameEnabled(ByVal value As Boolean)
        _frameEnabled = value

        RedrawFrame()
    End Sub

    Protected Function GetSmallIcon() As Icon
        Return _smallIcon
    End Function

    Public Function GetIcon() As Icon
        Return Icon
    End Function

    Public Sub SetIcon(ByVal value As Icon)
        Icon = value
        ' Icon is assigned first, so the replacement small icon is taken from the new value. The
        ' previous small icon was created by this class, so it is disposed here.
        _smallIcon?.Dispose()
        _smallIcon = New Icon(Icon, SystemInformation.SmallIconSize)
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)

        ' In the designer UsageMode is not Runtime, so the custom frame stays off there.
        If LicenseManager.UsageMode = LicenseUsageMode.Runtime Then
            _customFrameActive = True

            NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Empty by default. The constructor hands it to the layout object as its callback.
    ''' </summary>
    Public Overridable Sub LayoutCaption(ByVal e As ItemLayoutEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' MyBase.OnPaint is not called, so handlers attached to the Paint event are not raised;
        ' the client area is only cleared to BackColor.
        e.Graphics.Clear(BackColor)
    End Sub

    ''' <summary>
    ''' _mouseLeaveTracked records that mouse tracking was already requested. It is cleared by
    ''' messages 674 and 675, so tracking is asked for again only after that.
    ''' </summary>
    Private Sub TrackMouseLeave()
        If Not _mouseLeaveTracked Then
            Dim trackInfo As New NativeMethods.MouseTrackInfo()
            trackInfo.cbSize = Marshal.SizeOf(GetType(NativeMethods.MouseTrackInfo))
            trackInfo.hwndTrack = Handle
            trackInfo.dwFlags = 18
            ' The flag keeps the result of TrackMouseEvent, so if the call fails the next message
            ' 160 asks for tracking again.
            _mouseLeaveTracked = NativeMethods.TrackMouseEvent(trackInfo)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If Not _customFrameActive Then
            MyBase.WndProc(m)
            Return
        End If

        Select Case m.Msg
            ' These messages are answered only by RedrawFrame and never reach the base, so the
            ' default frame drawing for them does not run.
            Case 133, 174, 175

                RedrawFrame()

                Return

            ' The base handles the message first, and the frame is redrawn afterwards so that the
            ' custom drawing lies on top of what the base painted.
            Case 6

                MyBase.WndProc(m)
                RedrawFrame()

                Return

            ' Cases that neither Return nor Exit Sub leave the Select and reach MyBase.WndProc at
            ' the end, so these messages still get default handling after the custom steps.
            Case 674, 675

                ' ResetControlBoxButtonState does not repaint, so the redraw is requested here to
                ' remove any leftover hover or pressed look.
                _mouseLeaveTracked = False
                ResetControlBoxButtonState()
                RedrawFrame()

            Case 160

                ' Sent on every move over the frame; TrackMouseLeave itself skips the call while
                ' tracking is already active.
                TrackMouseLeave()

            Case 161

                If ControlBox Then
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)
                    ' A press that lands outside the three button rectangles sets the press state
                    ' to False instead of leaving it unchanged.
                    UpdateControlBoxPressState(IsMouseOnControlBox(mouseLocation))
                End If

            Case 162

                If ControlBox Then
                    ' The action is chosen only by where the button is released. Hover and press
                    ' are cleared before the action runs.
                    ResetControlBoxButtonState()
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)

                    If _captionLayout.CloseBounds().Contains(mouseLocation) Then
                        Close()
                    ElseIf _captionLayout.MaximizeBounds().Contains(mouseLocation) Then
                        ' From Normal the form maximizes. From Maximized or Minimized it goes back
                        ' to Normal.
                        If MaximizeBox Then
                            If WindowState = FormWindowState.Normal Then
                                WindowState = FormWindowState.Maximized
                            Else
                                WindowState = FormWindowState.Normal
                            End If
                        End If
                    ElseIf _captionLayout.MinimizeBounds().Contains(mouseLocation) AndAlso MinimizeBox Then
                        ' Minimize requires MinimizeBox, just as maximize requires MaximizeBox.
                        ' Close needs only ControlBox.
                        WindowState = FormWindowState.Minimized
                    End If
                End If

            Case 163

                ' A double click on the icon rectangle closes the form, but only while both
                ' ControlBox and ShowIcon are set.
                If ControlBox AndAlso ShowIcon Then
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)

                    If _captionLayout.IconBounds().Contains(mouseLocation) Then
                        Close()
                    End If
                End If

            ' Over a caption button, the hover state is updated and 5 is returned without calling
            ' the base. Anywhere else, the base computes the result, and the results 3, 8, 9 and
            ' 20 are all reported as 2.
            Case 132

                If ControlBox Then
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)
                    ' Assumed to be True and cleared only in the branch where none of the button
                    ' rectangles holds the point.
                    Dim mouseIsInControlBox As Boolean = True

                    If _captionLayout.CloseBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Close)
                    ElseIf _captionLayout.MaximizeBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Maximize)
                    ElseIf _captionLayout.MinimizeBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Minimize)
                    Else
                        UpdateHoverState(CaptionButton.None)
                        mouseIsInControlBox = False
                    End If

                    If mouseIsInControlBox Then
                        m.Result = New IntPtr(5)

                        Exit Sub
                    End If
                End If

                ' Reached when ControlBox is off or the point lies outside every caption button.
                MyBase.WndProc(m)

                Select Case m.Result.ToInt32()
                    Case 3, 8, 9, 20
                        m.Result = New IntPtr(2)
                End Select

                Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Repaints only on an actual change, so repeated hit tests over the same button do not redraw
    ''' the frame.
    ''' </summary>
    Private Sub UpdateHoverState(ByVal state As CaptionButton)
        If _hoverState <> state Then
            _hoverState = state

            RedrawFrame()
        End If
    End Sub

    Private Sub UpdateControlBoxPressState(ByVal state As Boolean)
        If _pressedOnControlBox <> state Then
            _pressedOnControlBox = state

            RedrawFrame()
        End If
    End Sub

    ''' <summary>
    ''' Does not repaint; each caller follows it with RedrawFrame or with an action that changes the
    ''' window.
    ''' </summary>
    Private Sub ResetControlBoxButtonState()
        _pressedOnControlBox = False
        _hoverState = CaptionButton.None
    End Sub

    ''' <summary>
    ''' Turns a packed screen point into window-relative coordinates; caption hit tests depend on
    ''' this.
    ''' </summary>
    Private Function GetMouseCoords(ByVal lParam As IntPtr) As Point
        ' Only the low 32 bits count; a 64-bit process may hand them zero-extended.
        Dim convertedValue As Integer = CInt(lParam.ToInt64() << 32 >> 32)

        ' The shifts sign-extend each 16-bit half. A low word of &HFFF6 gives x = -10, which lets
        ' points on a monitor left of the primary one come out negative.
        Dim location As Point = New Point(convertedValue << 16 >> 16, convertedValue >> 16)

        ' The point is now measured from the window's top-left corner, the same origin as the
        ' window DC the frame is drawn on. A screen point (150,70) on a form at (100,50) gives
        ' (50,20).
        location.Offset(-Left, -Top)

        Return location
    End Function

    ''' <summary>
    ''' All three rectangles are tested even when MaximizeBox or MinimizeBox is off, so a press
    ''' there still counts as a press on the control box.
    ''' </summary>
    Private Function IsMouseOnControlBox(ByVal mouseLocation As Point) As Boolean
        Return _captionLayout.CloseBounds().Contains(mouseLocation) OrElse _captionLayout.MaximizeBounds().Contains(mouseLocation) OrElse _captionLayout.MinimizeBounds().Contains(mouseLocation)
    End Function

    ''' <summary>
    ''' Pressed needs both hover on this button and a press that began on a caption button. Hover
    ''' alone gives Hover.
    ''' </summary>
    Private Function CloseBoxState() As ItemState
        If _hoverState = CaptionButton.Close Then
            If _pressedOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hover
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    ''' <summary>
    ''' Follows the same rule as CloseBoxState, applied to the maximize button.
    ''' </summary>
    Private Function MaximizeBoxState() As ItemState
        If _hoverState = CaptionButton.Maximize Then
            If _pressedOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hover
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    ''' <summary>
    ''' Follows the same rule as CloseBoxState, applied to the minimize button.
    ''' </summary>
    Private Function MinimizeBoxState() As ItemState
        If _hoverState = CaptionButton.Minimize Then
            If _pressedOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hover
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    Private Sub DrawCaption()
        Dim captionRect As Rectangle = _captionLayout.CaptionBounds()

        ' With the border enabled, the caption area is widened by BorderWidth on the left, right
        ' and top, but not the bottom. BorderWidth 4 and caption (4,4,200,30) give (0,0,208,34).
        If _frameEnabled Then
            captionRect.Y -= _captionLayout.BorderWidth()
            captionRect.X -= _captionLayout.BorderWidth()
            captionRect.Width += _captionLayout.BorderWidth() * 2
            captionRect.Height += _captionLayout.BorderWidth()
        End If

        Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
        ' Drawing into a buffer the size of the caption rectangle means PaintFrame's output
        ' reaches the window in a single Render.
        Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(hdc, captionRect)
        Dim g As Graphics = buffer.Graphics
        Dim closeState As ItemState = CloseBoxState()
        Dim maximizeState As ItemState = MaximizeBoxState()
        Dim minimizeState As ItemState = MinimizeBoxState()

        ' Clipping keeps whatever PaintFrame draws inside the caption rectangle.
        g.SetClip(captionRect)

        PaintFrame(New FlatPaintEventArgs(g, closeState, maximizeState, minimizeState, _captionLayout.ShowsIcon(), _captionLayout.ShowsControlBox(), _captionLayout.ShowsMinMaxButtons(), _captionLayout.BorderWidth(), captionRect, _captionLayout.CloseBounds(), _captionLayout.MaximizeBounds(), _captionLayout.MinimizeBounds(), _captionLayout.IconBounds(), _captionLayout.TitleBounds()))

        ' Render copies the buffer to the window DC. The buffer is then disposed and the DC is
        ' released with the same window handle it was taken from.
        buffer.Render()
        buffer.Dispose()
        NativeMethods.ReleaseDC(Handle, hdc)
    End Sub

    ''' <summary>
    ''' Paints the border in two ways: one unbuffered pass over the whole ring during a resize, or
    ''' four separately buffered strips otherwise.
    ''' </summary>
    Private Sub DrawBorder()
        If _inResize Then
            Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
            Dim g As Graphics = Graphics.FromHdc(hdc)
            Dim bounds As Rectangle = New Rectangle(0, 0, Width, Height)
            Dim innerBounds As Rectangle = bounds
            ' Shrinking the window rectangle by BorderWidth and excluding it from the clip leaves
            ' only the border ring paintable.
            innerBounds.Inflate(-_captionLayout.BorderWidth(), -_captionLayout.BorderWidth())
            g.ExcludeClip(innerBounds)

            If _frameEnabled Then
                Dim captionBounds As Rectangle = _captionLayout.CaptionBounds()
                ' With the frame enabled, everything from the top down to the caption's bottom is
                ' excluded as well, because DrawCaption paints that part.
                g.ExcludeClip(New Rectangle(0, 0, Width, captionBounds.Bottom))
            End If

            PaintArea(New GroupPaintEventArgs(g, bounds, innerBounds, _captionLayout.BorderWidth()))
            g.Dispose()
            NativeMethods.ReleaseDC(Handle, hdc)
            Return
        End If

        ' The same inner rectangle is passed to each strip so that the painter knows where the
        ' client edge lies.
        Dim inner As Rectangle = New Rectangle(0, 0, Width, Height)
        inner.Inflate(-_captionLayout.BorderWidth(), -_captionLayout.BorderWidth())

        ' Four edge strips, each BorderWidth thick. Example: Height 300 and BorderWidth 4 put the
        ' bottom strip at y 296 and give the side strips y 4 and height 292.
        Dim topEdge As New Rectangle(0, 0, Width, _captionLayout.BorderWidth())
        Dim bottomEdge As New Rectangle(0, Height - _captionLayout.BorderWidth(), Width, _captionLayout.BorderWidth())
        Dim leftEdge As New Rectangle(0, topEdge.Bottom, _captionLayout.BorderWidth(), Height - _captionLayout.BorderWidth() - _captionLayout.BorderWidth())
        Dim rightEdge As New Rectangle(Width - _captionLayout.BorderWidth(), topEdge.Bottom, _captionLayout.BorderWidth(), Height - _captionLayout.BorderWidth() - _captionLayout.BorderWidth())

        ' With the border on, the top strip is left to DrawCaption and the side strips start at
        ' the caption's bottom.
        If _frameEnabled Then
            ' Height 300, BorderWidth 4 and a caption bottom of 34 give side strips at y 34 with
            ' height 262, ending where the bottom strip starts at 296.
            leftEdge.Height = bottomEdge.Y - _captionLayout.CaptionBounds().Bottom
            leftEdge.Y = _captionLayout.CaptionBounds().Bottom
            rightEdge.Height = leftEdge.Height
            rightEdge.Y = leftEdge.Y
        Else
            DrawBorderPart(topEdge, inner)
        End If

        DrawBorderPart(bottomEdge, inner)
        DrawBorderPart(leftEdge, inner)
        DrawBorderPart(rightEdge, inner)
    End Sub

    ''' <summary>
    ''' Does nothing unless the custom frame is active and the form has a border. The caption is
    ''' drawn after the border, so it covers any overlap between them.
    ''' </summary>
    Private Sub RedrawFrame()
        If _customFrameActive AndAlso FormBorderStyle <> FormBorderStyle.None Then
            _captionLayout.ComputeLayout()
            DrawBorder()
            DrawCaption()
        End If
    End Sub

    ''' <summary>
    ''' Each strip gets its own DC and buffer, clipped to that strip, and the whole strip is copied
    ''' to the window in a single Render.
    ''' </summary>
    Private Sub DrawBorderPart(ByVal bounds As Rectangle, ByVal innerBounds As Rectangle)
        Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
        Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(hdc, bounds)
        Dim g As Graphics = buffer.Graphics
        g.SetClip(bounds)

        PaintArea(New GroupPaintEventArgs(g, bounds, innerBounds, _captionLayout.BorderWidth()))

        buffer.Render()
        buffer.Dispose()
        NativeMethods.ReleaseDC(Handle, hdc)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        RedrawFrame()
    End Sub

    Protected Overrides Sub OnResizeEnd(e As EventArgs)
        MyBase.OnResizeEnd(e)
        ' The flag is cleared before the redraw, so the frame at the end of a resize is painted
        ' through the buffered per-strip path.
        _inResize = False
        RedrawFrame()
    End Sub

    Protected Overrides Sub OnResizeBegin(e As EventArgs)
        MyBase.OnResizeBegin(e)
        ' The flag is set before the redraw, so painting during the drag uses the single
        ' unbuffered pass.
        _inResize = True
        RedrawFrame()
    End Sub

    Protected Overrides Sub OnMove(e As EventArgs)
        MyBase.OnMove(e)
        ' Moving the form can change which screen it is on, so the maximize bounds are recomputed
        ' on every move.
        UpdateMaximizedBounds()
    End Sub

    ''' <summary>
    ''' Recomputed on every move so maximizing uses the working area of the screen the form is on. A
    ''' 1920×1040 area at the screen's top-left gives bounds (1,1,1919,1039); an area that starts
    ''' lower or further right, past a taskbar, moves the bounds with it.
    ''' </summary>
    Private Sub UpdateMaximizedBounds()
        Dim bounds As Rectangle = New Rectangle(1, 1, 0, 0)
        Dim current As Screen = Screen.FromControl(Me)
        Dim workingArea As Rectangle = current.WorkingArea
        bounds.Offset(workingArea.X - current.Bounds.X, workingArea.Y - current.Bounds.Y)
        bounds.Size = workingArea.Size
        bounds.Width -= 1
        bounds.Height -= 1
        MaximizedBounds = bounds
    End Sub
End Class
