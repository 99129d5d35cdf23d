Option Strict On
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Provides a base implementation for a numeric up-down control that paints its own non client area.
''' </summary>
Friend MustInherit Class ThemedNumericUpDown : Inherits NumericUpDown
	Public MustOverride Sub PaintArrowButtons(ByVal e As ArrowPaintArgs)
	Public MustOverride Sub PaintBorder(ByVal e As CustomPaintEventArgs)

	' Fields
	Private _itemPadding As Padding
	Private _ignoreRequest As Boolean
	Private _requestDelegate As MouseDownDelegate
	Private _pressed As Boolean
	Private _hotPart As HotPart
	Private _frameStyle As BorderStyle

	''' <summary>
	''' Initializes a new instance of the <see cref="ThemedNumericUpDown"/> class.
	''' </summary>
	Public Sub New()
		' The base border is turned off because the frame is painted in the padding area by
		' PaintNC.
		MyBase.BorderStyle = BorderStyle.None
		Me._itemPadding = New Padding(2)
		Me.ConfigureRequest()
		' Opaque with an empty, sealed OnPaint means the client area gets no background or paint
		' of its own. Drawing goes through the two Paint overloads.
		MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.UserPaint, True)
	End Sub

	''' <summary>
	''' Gets or sets the border style of the control.
	''' </summary>
	<Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False)> _
	Public Property FrameStyle() As BorderStyle
		Get
			Return Me._frameStyle
		End Get
		Set(ByVal value As BorderStyle)
			Me._frameStyle = value
		End Set
	End Property
	''' <summary>
	''' Gets the minimum size of the control.
	''' </summary>
	<Browsable(False), Bindable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property MinimumSize() As Size
		Get
			' The height is the base preferred height plus vertical padding. For example, 20 + 2 +
			' 2 = 24. The setter ignores its value.
			Return New Size(0, MyBase.PreferredHeight + Me._itemPadding.Top + Me._itemPadding.Bottom)
		End Get
		Set(ByVal value As Size)
		End Set
	End Property
	''' <summary>
	''' This member represents an additional space margin around the control content.
	''' </summary>
	<Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Bindable(False)> _
	Public Property ItemPadding() As Padding
		Get
			Return Me._itemPadding
		End Get
		Set(ByVal value As Padding)
			Me._itemPadding = value
		End Set
	End Property
	''' <summary>
	''' Gets the bounds of the whole control.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced), Browsable(False)> _
	Public ReadOnly Property FullBounds() As Rectangle
		Get
			Return New Rectangle(0, 0, MyBase.Width, MyBase.Height)
		End Get
	End Property

	Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
		MyBase.OnHandleCreated(e)
		' An empty subclass list turns visual styles off for this window, so themed drawing does
		' not cover the custom frame.
		NativeMethods.SetWindowTheme(MyBase.Handle, Nothing, String.Empty)
	End Sub

	Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
	End Sub

	Protected Overrides Sub WndProc(ByRef m As Message)
		' WM_NCHITTEST. The point arrives in screen coordinates, and any hit inside the window
		' answers HTCLIENT (1), so the padding frame behaves as client area for the mouse.
		If (m.Msg = 132) Then
			' Only the low 32 bits count; a 64-bit process may hand them zero-extended.
			Dim packedPoint As Integer = CInt(m.LParam.ToInt64() << 32 >> 32)
			' The shifts sign-extend each 16-bit half, so negative screen coordinates on
			' multi-monitor setups survive. For example, 0x0005FFFE gives x = -2, y = 5.
			Dim screenPoint As New Point(packedPoint << 16 >> 16, packedPoint >> 16)
			If Me.FullBounds.Contains(MyBase.PointToClient(Me.GetMousePosition(screenPoint))) Then
				m.Result = New IntPtr(1)
			End If
			Return
		ElseIf (m.Msg = &H83) Then
			' WM_NCCALCSIZE. With wParam zero, lParam points at a single RECT. Otherwise it points
			' at NCCALCSIZE_PARAMS, whose first rectangle becomes the client area. Shrinking it by
			' the padding reserves the frame.
			If (m.WParam = IntPtr.Zero) Then
				Dim rect As NativeMethods.NativeRect = DirectCast(Marshal.PtrToStructure(m.LParam, GetType(NativeMethods.NativeRect)), NativeMethods.NativeRect)
				rect = Me.GetCalcSize(rect)
				Marshal.StructureToPtr(rect, m.LParam, False)
			Else
				Dim calcParams As NativeMethods.NcCalcSizeParams = DirectCast(Marshal.PtrToStructure(m.LParam, GetType(NativeMethods.NcCalcSizeParams)), NativeMethods.NcCalcSizeParams)
				calcParams.Rgrc0 = Me.GetCalcSize(calcParams.Rgrc0)
				Marshal.StructureToPtr(calcParams, m.LParam, False)
			End If
		ElseIf (m.Msg = &H85) Then
			' WM_NCPAINT is handled fully here. The base is not called, so the default border is
			' never drawn.
			Me.PaintNC()
			Return
		End If
		MyBase.WndProc(m)
	End Sub

	''' <summary>
	''' Paints the arrow buttons.
	''' </summary>
	Private Sub PaintArrows()
		'Create rectangles needed to draw the arrows.
		Dim windowRect As New Rectangle(0, 0, MyBase.Width, MyBase.Height)
		Dim upRect As Rectangle = Me.UpArrowRectangle()
		Dim downRect As Rectangle = Me.DownArrowRectangle()
		Dim upState As ItemState = Me.GetUpArrowState()
		Dim downState As ItemState = Me.GetDownArrowState()
		' The clip spans both arrows, plus one pixel to the left. For an up rectangle (60, 2, 16,
		' 10), the clip is (59, 2, 17, 20).
		Dim clip As New Rectangle(upRect.X - 1, upRect.Y, upRect.Width + 1, upRect.Height * 2)
		' Get the device context of the whole window.
		Dim windowDC As IntPtr = NativeMethods.GetWindowDC(MyBase.Handle)
		' Paint through a buffer.
		Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(windowDC, clip)
		' Get the graphic from BufferedGraphics
		Dim g As Graphics = buffer.Graphics
		' Limit the painting to the arrows.
		g.SetClip(clip)
		' Pass graphics and rectangles to renderer
		Me.PaintArrowButtons(New ArrowPaintArgs(g, upState, downState, windowRect, upRect, downRect, clip))
		' Render the graphics by BufferedGraphics
		buffer.Render()
		' Clean up the BufferedGraphics
		buffer.Dispose()
		' Release the device context
		NativeMethods.ReleaseDC(MyBase.Handle, windowDC)
	End Sub
	Private Sub PaintFrame(ByVal bounds As Rectangle)
		' Get the device context of the whole window.
		Dim windowDC As IntPtr = NativeMethods.GetWindowDC(MyBase.Handle)
		' Paint through a buffer.
		Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(windowDC, bounds)
		' Get the graphic from BufferedGraphics
		Dim g As Graphics = buffer.Graphics
		' Limit the painting to the given part of the frame.
		g.SetClip(bounds)
		' Pass graphics and rectangles to renderer
		Me.PaintBorder(New CustomPaintEventArgs(g, bounds, Me.GetContentRectangle()))
		' Render the graphics by BufferedGraphics
		buffer.Render()
		' Clean up the BufferedGraphics
		buffer.Dispose()
		' Release the device context
		NativeMethods.ReleaseDC(MyBase.Handle, windowDC)
	End Sub
	Private Sub PaintNC()
		'Get the rectangles of the non client area
		Dim topRect As New Rectangle(0, 0, MyBase.Width, Me._itemPadding.Top)
		Dim bottomRect As New Rectangle(0, MyBase.Height - Me._itemPadding.Bottom, MyBase.Width, Me._itemPadding.Bottom)
		Dim leftRect As New Rectangle(0, topRect.Bottom, Me._itemPadding.Left, MyBase.Height - Me._itemPadding.Top - Me._itemPadding.Bottom)
		Dim rightRect As New Rectangle(MyBase.Width - Me._itemPadding.Right, topRect.Bottom, Me._itemPadding.Right, MyBase.Height - Me._itemPadding.Top - Me._itemPadding.Bottom)
		' Paint top non client area.
		Me.PaintFrame(topRect)
		' Paint bottom non client area.
		Me.PaintFrame(bottomRect)
		' Paint left non client area.
		Me.PaintFrame(leftRect)
		' Paint right non client area.
		Me.PaintFrame(rightRect)
		' Paint the arrows.
		Me.PaintArrows()
	End Sub
	''' <summary>
	''' Represent the EventHandler for GotFocus event.
	''' </summary>
	Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
		Me.PaintNC()
		MyBase.OnGotFocus(e)
	End Sub
	''' <summary>
	''' Represent the EventHandler for LostFocus event.
	''' </summary>
	Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
		Me.PaintNC()
		MyBase.OnLostFocus(e)
	End Sub

	''' <summary>
	''' Represent the content rectangle inside the margin.
	''' </summary>
	Private Function GetContentRectangle() As Rectangle
		Return New Rectangle(
							Me._itemPadding.Left,
							Me._itemPadding.Top,
							MyBase.Width - Me._itemPadding.Left - Me._itemPadding.Right,
							MyBase.Height - Me._itemPadding.Top - Me._itemPadding.Bottom
						   )
	End Function

	Private Function GetArrowsRectangle() As Rectangle
		' The child's bounds are in client coordinates. Offsetting by the padding puts them in
		' window coordinates, the space that PaintArrows and GetMousePosition use.
		Dim rect As Rectangle = MyBase.Controls(0).Bounds
		rect.Offset(Me._itemPadding.Left, Me._itemPadding.Top)
		rect.Height += 1
		rect.X += 1
		Return rect
	End Function
	Private Function UpArrowRectangle() As Rectangle
		Dim rect As Rectangle = Me.GetArrowsRectangle()
		' Integer halving. With an odd height such as 21, each arrow gets 10 rows and the last row
		' belongs to neither.
		rect.Height \= 2
		Return rect
	End Function
	Private Function DownArrowRectangle() As Rectangle
		Dim rect As Rectangle = Me.UpArrowRectangle()
		rect.Y += rect.Height
		Return rect
	End Function

	Private Function IsPaddingCustomized() As Boolean
		Dim defaultPadding As Padding = New Padding(2)
		If (Me.ItemPadding.Equals(defaultPadding)) Then
			Return False
		End If
		Return True
	End Function

	Private Sub ConfigureRequest()
		Dim ctl As Control = MyBase.Controls.Item(0)
		' The child is hidden, so the arrows are painted in PaintArrows instead, while its mouse
		' handling is still reached through the delegate.
		ctl.Visible = False
		' If no method with that name exists, info is Nothing and CreateDelegate throws, so
		' construction fails.
		Dim info As MethodInfo = ctl.GetType.GetMethod(ResourceStrings.GetString(1790375052), (BindingFlags.Instance Or BindingFlags.NonPublic))
		_requestDelegate = DirectCast([Delegate].CreateDelegate(GetType(MouseDownDelegate), ctl, info), MouseDownDelegate)
	End Sub
	Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
		If (GetArrowsRectangle().Contains(GetMousePosition(e.Location))) Then
			' The flag keeps the forwarded call from being forwarded again if it re-enters this
			' handler.
			If Not Me._ignoreRequest Then
				Me._ignoreRequest = True
				Me._requestDelegate.Invoke(e)
			End If
			Me._ignoreRequest = False
			RequestPressed(True)
		Else
			' A click outside the arrows sends focus to the second child control.
			MyBase.Controls(1).Focus()
			RequestPressed(False)
		End If
		MyBase.OnMouseDown(e)
	End Sub
	Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
		Dim overArrows As Boolean = True
		Dim position As Point = GetMousePosition(e.Location)
		If (UpArrowRectangle().Contains(position)) Then
			RequestHotPart(HotPart.Up)
		ElseIf (DownArrowRectangle().Contains(position)) Then
			RequestHotPart(HotPart.Down)
		Else
			overArrows = False
			RequestHotPart(HotPart.None)
		End If
		' Over the arrows the cursor is the arrow pointer. Elsewhere it is the text I-beam.
		If (overArrows) Then
			MyBase.Cursor = Cursors.Default
		Else
			MyBase.Cursor = Cursors.IBeam
		End If
		MyBase.OnMouseMove(e)
	End Sub
	Private Function GetMousePosition(ByVal p As Point) As Point
		' Client coordinates are shifted by the padding into window coordinates to match the arrow
		' rectangles.
		p.Offset(Me._itemPadding.Left, Me._itemPadding.Top)
		Return p
	End Function
	Private Function GetCalcSize(ByVal ncRec As NativeMethods.NativeRect) As NativeMethods.NativeRect
		' For example, a window rectangle (0, 0, 100, 24) with padding 2 leaves the client area
		' (2, 2, 98, 22).
		ncRec.Left += Me._itemPadding.Left
		ncRec.Top += Me._itemPadding.Top
		ncRec.Right -= Me._itemPadding.Right
		ncRec.Bottom -= Me._itemPadding.Bottom
		Return ncRec
	End Function
	Private Sub RequestHotPart(ByVal value As HotPart)
		' Repaints only on a change, so mouse moves within the same part do not redraw the frame.
		If Not (Me._hotPart = value) Then
			Me._hotPart = value
			Me.PaintNC()
		End If
	End Sub
	Private Sub RequestPressed(ByVal value As Boolean)
		If Not (Me._pressed = value) Then
			Me._pressed = value
			Me.PaintNC()
		End If
	End Sub
	Private Function GetUpArrowState() As ItemState
		If (Me._hotPart = HotPart.Up) Then
			' The pressed look is shown only while the pointer is over that arrow.
			If (Me._pressed) Then
				Return ItemState.Pressed
			End If
			Return ItemState.Hover
		Else
			Return ItemState.Normal
		End If
	End Function
	Private Function GetDownArrowState() As ItemState
		If (Me._hotPart = HotPart.Down) Then
			If (Me._pressed) Then
				Return ItemState.Pressed
			End If
			Return ItemState.Hover
		Else
			Return ItemState.Normal
		End If
	End Function
	Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
		RequestHotPart(HotPart.None)
		MyBase.OnMouseLeave(e)
	End Sub
	Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
		RequestPressed(False)
		MyBase.OnMouseUp(e)
	End Sub

	Private Delegate Sub MouseDownDelegate(ByVal e As MouseEventArgs)

End Class
