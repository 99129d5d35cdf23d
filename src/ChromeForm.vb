Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Form that paints its own border, caption and caption buttons into the window DC and handles
''' non-client mouse messages itself.
''' </summary>
Public MustInherit Class ChromeForm
    Inherits Form

    Private _sizingFrameStates As CaptionLayout
    Private _mouseOnControlBox As Boolean
    Private _isMaximized As Boolean
    Private _hoverState As CaptionButton
    Private _drawBorder As Boolean
    Private _isActivated As Boolean
    Private _smallIcon As Icon
    Private _inResize As Boolean

    Public MustOverride Sub PaintFrame(ByVal e As FlatPaintEventArgs)

    Public MustOverride Sub PaintArea(ByVal e As GroupPaintEventArgs)

    Public Sub New()
        ' The frame is repainted explicitly through UpdateAllStates, so automatic full redraw on
        ' resize is turned off.
        ResizeRedraw = False
        _sizingFrameStates = New CaptionLayout(Me, New ActionHandler(AddressOf PaintNonClient))
        ' Cached at the system small-icon size. SetIcon rebuilds it, so the form icon must be
        ' changed through SetIcon to keep the two in sync.
        _smallIcon = New Icon(Icon, SystemInformation.SmallIconSize)
    End Sub

    Protected Function IsFrameEnabled() As Boolean
        Return _drawBorder
    End Function

    Protected Sub SetFrameEnabled(ByVal value As Boolean)
        _drawBorder = value

        UpdateAllStates()
    End Sub

    Protected Function GetSmallIcon() As Icon
        Return _smallIcon
    End Function

    Public Function GetIcon() As Icon
        Return Icon
    End Function

    Public Sub SetIcon(ByVal value As Icon)
        Icon = value
        _smallIcon?.Dispose()
        _smallIcon = New Icon(Icon, SystemInformation.SmallIconSize)
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)

        ' Custom frame handling is turned on only at run time. In the designer, WndProc always
        ' goes to the base.
        If LicenseManager.UsageMode = LicenseUsageMode.Runtime Then
            _isActivated = True

            NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
        End If
    End Sub

    Public Overridable Sub PaintNonClient(ByVal e As ItemLayoutEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
    End Sub

    ''' <summary>
    ''' Here _isMaximized records that mouse tracking was already requested. It is cleared by
    ''' messages 674 and 675, so tracking is asked for again only after that.
    ''' </summary>
    Private Sub CalculateSizingFrame()
        If Not _isMaximized Then
            Dim position As New NativeMethods.MouseTrackInfo()
            position.cbSize = Marshal.SizeOf(GetType(NativeMethods.MouseTrackInfo))
            position.hwndTrack = Handle
            position.dwFlags = 18
            _isMaximized = NativeMethods.TrackMouseEvent(position)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If Not _isActivated Then
            MyBase.WndProc(m)
            Return
        End If

        Select Case m.Msg
            ' These are answered by repainting the custom frame and are not passed to the base.
            Case 133, 174, 175

                UpdateAllStates()

                Return

            Case 6

                ' The base handles the message first, then the frame is repainted on top.
                MyBase.WndProc(m)
                UpdateAllStates()

                Return

            Case 674, 675

                ' Hover and press state are dropped and the frame is repainted, then the message
                ' still falls through to the base.
                _isMaximized = False
                ResetControlBoxButtonState()
                UpdateAllStates()

            Case 160

                CalculateSizingFrame()

            Case 161

                If ControlBox Then
                    ' Marks a press that starts over a caption button, which CloseBoxState and the
                    ' others show as Pressed.
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)
                    UpdateControlBoxHoverState(IsMouseOnControlBox(mouseLocation))
                End If

            Case 162

                If ControlBox Then
                    ' The action is decided by where the button is released. Maximize toggles
                    ' between Normal and Maximized only when MaximizeBox is set.
                    ResetControlBoxButtonState()
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)

                    If _sizingFrameStates.CloseBounds().Contains(mouseLocation) Then
                        Close()
                    ElseIf _sizingFrameStates.MaximizeBounds().Contains(mouseLocation) Then
                        If MaximizeBox Then
                            If WindowState = FormWindowState.Normal Then
                                WindowState = FormWindowState.Maximized
                            Else
                                WindowState = FormWindowState.Normal
                            End If
                        End If
                    ElseIf _sizingFrameStates.MinimizeBounds().Contains(mouseLocation) AndAlso MinimizeBox Then
                        WindowState = FormWindowState.Minimized
                    End If
                End If

            Case 163

                If ControlBox AndAlso ShowIcon Then
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)

                    ' Double-clicking the icon closes the form.
                    If _sizingFrameStates.IconBounds().Contains(mouseLocation) Then
                        Close()
                    End If
                End If

            Case 132

                If ControlBox Then
                    Dim mouseLocation As Point = GetMouseCoords(m.LParam)
                    Dim mouseIsInControlBox As Boolean = True

                    If _sizingFrameStates.CloseBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Close)
                    ElseIf _sizingFrameStates.MaximizeBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Maximize)
                    ElseIf _sizingFrameStates.MinimizeBounds().Contains(mouseLocation) Then
                        UpdateHoverState(CaptionButton.Minimize)
                    Else
                        UpdateHoverState(CaptionButton.None)
                        mouseIsInControlBox = False
                    End If

                    ' Over a caption button the message is answered with 5 and the base never sees
                    ' it.
                    If mouseIsInControlBox Then
                        m.Result = New IntPtr(5)

                        Exit Sub
                    End If
                End If

                MyBase.WndProc(m)

                Dim result As Integer = m.Result.ToInt32()
                ' Base results 3, 8, 9 and 20 are reported as 2.
                Select Case result
                    Case 3, 8, 9, 20
                        m.Result = New IntPtr(2)
                End Select

                Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub UpdateHoverState(ByVal state As CaptionButton)
        If _hoverState <> state Then
            _hoverState = state

            UpdateAllStates()
        End If
    End Sub

    Private Sub UpdateControlBoxHoverState(ByVal state As Boolean)
        If _mouseOnControlBox <> state Then
            _mouseOnControlBox = state

            UpdateAllStates()
        End If
    End Sub

    Private Sub ResetControlBoxButtonState()
        _mouseOnControlBox = False
        _hoverState = CaptionButton.None
    End Sub

    Private Function GetMouseCoords(ByVal lParam As IntPtr) As Point
        ' Only the low 32 bits count; a 64-bit process may hand them zero-extended.
        Dim convertedValue As Integer = CInt(lParam.ToInt64() << 32 >> 32)

        ' Sign-extends the low word for x and shifts the high word for y: &H00C8FFF6 gives (-10,
        ' 200). Subtracting Left and Top makes the point window-relative, matching the caption
        ' bounds.
        Dim location As Point = New Point(convertedValue << 16 >> 16, convertedValue >> 16)

        location.Offset(-Left, -Top)

        Return location
    End Function

    Private Function IsMouseOnControlBox(ByVal mouseLocation As Point) As Boolean
        Return _sizingFrameStates.CloseBounds().Contains(mouseLocation) OrElse _sizingFrameStates.MaximizeBounds().Contains(mouseLocation) OrElse _sizingFrameStates.MinimizeBounds().Contains(mouseLocation)
    End Function

    ''' <summary>
    ''' Pressed needs both hover on this button and a press that began on a caption button. Hover
    ''' alone gives Hot.
    ''' </summary>
    Private Function CloseBoxState() As ItemState
        If _hoverState = CaptionButton.Close Then
            If _mouseOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hot
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    Private Function MaximizeBoxState() As ItemState
        If _hoverState = CaptionButton.Maximize Then
            If _mouseOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hot
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    Private Function MinimizeBoxState() As ItemState
        If _hoverState = CaptionButton.Minimize Then
            If _mouseOnControlBox Then
                Return ItemState.Pressed
            Else
                Return ItemState.Hot
            End If
        Else
            Return ItemState.Normal
        End If
    End Function

    Private Sub DrawControlBox()
        Dim captionRect As Rectangle = _sizingFrameStates.CaptionBounds()

        ' With the border enabled, the caption area is widened by BorderWidth on the left, right
        ' and top, but not the bottom. BorderWidth 4 and caption (4,4,200,30) give (0,0,208,34).
        If _drawBorder Then
            captionRect.Y -= _sizingFrameStates.BorderWidth()
            captionRect.X -= _sizingFrameStates.BorderWidth()
            captionRect.Width += _sizingFrameStates.BorderWidth() * 2
            captionRect.Height += _sizingFrameStates.BorderWidth()
        End If

        ' The window DC covers the non-client area. It is released only after the buffer has been
        ' rendered and disposed.
        Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
        Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(hdc, captionRect)
        Dim g As Graphics = buffer.Graphics
        Dim closeState As ItemState = CloseBoxState()
        Dim maximizeState As ItemState = MaximizeBoxState()
        Dim minimizeState As ItemState = MinimizeBoxState()

        g.SetClip(captionRect)

        Dim target As New FlatPaintEventArgs(g, closeState, maximizeState, minimizeState, _sizingFrameStates.ShowsIcon(), _sizingFrameStates.ShowsControlBox(), _sizingFrameStates.ShowsMinMaxButtons(), _sizingFrameStates.BorderWidth(), captionRect, _sizingFrameStates.CloseBounds(), _sizingFrameStates.MaximizeBounds(), _sizingFrameStates.MinimizeBounds(), _sizingFrameStates.IconBounds(), _sizingFrameStates.TitleBounds())
        PaintFrame(target)

        buffer.Render()
        buffer.Dispose()
        NativeMethods.ReleaseDC(Handle, hdc)
    End Sub

    Private Sub DrawBorder()
        ' While resizing, the whole frame is painted in one unbuffered pass, with the interior,
        ' and the caption when the border is on, excluded from the clip.
        If _inResize Then
            Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
            Dim g As Graphics = Graphics.FromHdc(hdc)
            Dim bounds As Rectangle = New Rectangle(0, 0, Width, Height)
            Dim innerBounds As Rectangle = bounds
            innerBounds.Inflate(-_sizingFrameStates.BorderWidth(), -_sizingFrameStates.BorderWidth())
            g.ExcludeClip(innerBounds)

            If _drawBorder Then
                Dim captionBounds As Rectangle = _sizingFrameStates.CaptionBounds()
                g.ExcludeClip(New Rectangle(0, 0, Width, captionBounds.Bottom))
            End If

            Dim target As New GroupPaintEventArgs(g, bounds, innerBounds, _sizingFrameStates.BorderWidth())
            PaintArea(target)
            g.Dispose()
            NativeMethods.ReleaseDC(Handle, hdc)
            Return
        End If

        Dim inner As Rectangle = New Rectangle(0, 0, Width, Height)
        inner.Inflate(-_sizingFrameStates.BorderWidth(), -_sizingFrameStates.BorderWidth())

        ' Four edge strips, each BorderWidth thick. Example: Height 300 and BorderWidth 4 put the
        ' bottom strip at y 296 and give the side strips y 4 and height 292.
        Dim topEdge As New Rectangle(0, 0, Width, _sizingFrameStates.BorderWidth())
        Dim bottomEdge As New Rectangle(0, Height - _sizingFrameStates.BorderWidth(), Width, _sizingFrameStates.BorderWidth())
        Dim leftEdge As New Rectangle(0, topEdge.Bottom, _sizingFrameStates.BorderWidth(), Height - _sizingFrameStates.BorderWidth() - _sizingFrameStates.BorderWidth())
        Dim rightEdge As New Rectangle(Width - _sizingFrameStates.BorderWidth(), topEdge.Bottom, _sizingFrameStates.BorderWidth(), Height - _sizingFrameStates.BorderWidth() - _sizingFrameStates.BorderWidth())

        ' With the border on, the top strip is left to DrawControlBox and the side strips start at
        ' the caption's bottom.
        If _drawBorder Then
            leftEdge.Height = bottomEdge.Y - _sizingFrameStates.CaptionBounds().Bottom
            leftEdge.Y = _sizingFrameStates.CaptionBounds().Bottom
            rightEdge.Height = leftEdge.Height
            rightEdge.Y = leftEdge.Y
        Else
            DrawBorderPart(topEdge, inner)
        End If

        DrawBorderPart(bottomEdge, inner)
        DrawBorderPart(leftEdge, inner)
        DrawBorderPart(rightEdge, inner)
    End Sub

    Private Sub UpdateAllStates()
        ' Layout must be computed before drawing, because both draws read its bounds. Nothing is
        ' drawn before activation or when the form is borderless.
        If _isActivated AndAlso FormBorderStyle <> FormBorderStyle.None Then
            _sizingFrameStates.ComputeLayout()
            DrawBorder()
            DrawControlBox()
        End If
    End Sub

    Private Sub DrawBorderPart(ByVal bounds As Rectangle, ByVal innerBounds As Rectangle)
        Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
        ' Each strip gets its own buffer sized to that strip only.
        Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(hdc, bounds)
        Dim g As Graphics = buffer.Graphics
        g.SetClip(bounds)

        Dim target As New GroupPaintEventArgs(g, bounds, innerBounds, _sizingFrameStates.BorderWidth())
        PaintArea(target)

        buffer.Render()
        buffer.Dispose()
        NativeMethods.ReleaseDC(Handle, hdc)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        UpdateAllStates()
    End Sub

    Protected Overrides Sub OnResizeEnd(e As EventArgs)
        MyBase.OnResizeEnd(e)
        _inResize = False
        UpdateAllStates()
    End Sub

    Protected Overrides Sub OnResizeBegin(e As EventArgs)
        MyBase.OnResizeBegin(e)
        _inResize = True
        UpdateAllStates()
    End Sub

    Protected Overrides Sub OnMove(e As EventArgs)
        MyBase.OnMove(e)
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
