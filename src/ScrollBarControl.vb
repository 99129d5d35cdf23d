' Implements a vertical scroll bar drawn as a rounded track and thumb. Value is always kept
' between Minimum and RangeMaximum, and the Scroll event fires only when Value actually changes.
' The thumb height is proportional to PageStep against the range. Dragging maps the thumb position
' back to a value, clicking above or below the thumb pages by PageStep, and the wheel moves by
' lines times SmallChange.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Public NotInheritable Class ScrollBarControl : Inherits Control

    Private _minimum As Integer
    Private _maximum As Integer
    Private _value As Integer
    ''' <summary>
    ''' Used both as the page jump for track clicks and as the visible-portion size in the thumb
    ''' height formula.
    ''' </summary>
    Private _pageStep As Integer = 10
    Private _smallChange As Integer = 1

    Private isHovered As Boolean

    Private isPressed As Boolean

    ''' <summary>
    ''' Distance from the thumb's top edge to the grab point, so the thumb keeps its position under
    ''' the cursor instead of snapping its top to it.
    ''' </summary>
    Private m_dragOffset As Integer

    Private _trackColor As Color
    Private _thumbColor As Color
    Private _hoverThumbColor As Color
    Private _pressedThumbColor As Color

    Public Sub New()
        MyBase.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        MyBase.TabStop = False
        ' With the 2-pixel inset on each side, the default track is 8 pixels wide.
        MyBase.Width = 12
        Me.SetTrackColor(Color.FromArgb(22, 26, 32))
        Me.SetThumbColor(Color.FromArgb(90, 98, 112))
        Me.SetHoverColor(Color.FromArgb(112, 120, 136))
        ' The colour setters do not invalidate, so later changes show only at the next repaint.
        Me.SetPressedColor(Color.FromArgb(132, 140, 156))

    End Sub

    <DefaultValue(0)>
    Public Property Minimum As Integer
        Get
            Return Me._minimum

        End Get
        Set

            If Me._minimum = value Then
                Return

            End If

            Me._minimum = value

            ' Raising Minimum pushes the maximum up with it. Reassigning Value re-clamps it: with
            ' min 0, max 50 and value 10, setting Minimum to 60 makes max and value 60 and raises
            ' Scroll.
            If Me._maximum < Me._minimum Then
                Me._maximum = Me._minimum

            End If
            Me.Value = Me._value

            MyBase.Invalidate()

        End Set
    End Property

    <DefaultValue(0)>
    Public Property RangeMaximum As Integer
        Get
            Return Me._maximum

        End Get
        Set

            If Me._maximum = value Then
                Return

            End If

            ' The maximum cannot fall below the minimum: with min 20, setting 5 stores 20. This
            ' keeps the Clamp in Value valid, because its lower bound never exceeds its upper
            ' bound.
            Me._maximum = Math.Max(value, Me._minimum)
            Me.Value = Me._value

            MyBase.Invalidate()

        End Set
    End Property

    <DefaultValue(0)>
    Public Property Value As Integer
        Get
            Return Me._value

        End Get
        Set

            ' Out-of-range input is clamped rather than rejected, so callers may add or subtract
            ' freely.
            Dim newVal As Integer = Math.Clamp(value, Me._minimum, Me._maximum)

            If Me._value = newVal Then
                Return

            End If

            Me._value = newVal

            MyBase.Invalidate()

            RaiseEvent Scroll(Me, EventArgs.Empty)

        End Set
    End Property

    <DefaultValue(10)>
    Public Property PageStep As Integer
        Get
            Return Me._pageStep

        End Get
        Set

            ' Forced to at least 1 so that track clicks always move the value and the thumb ratio
            ' stays positive.
            Dim newVal As Integer = Math.Max(1, value)
            If Me._pageStep = newVal Then
                Return

            End If

            Me._pageStep = newVal

            MyBase.Invalidate()

        End Set
    End Property

    <DefaultValue(1)>
    Public Property SmallChange As Integer
        Get
            Return Me._smallChange

        End Get
        Set

            ' No repaint is needed because SmallChange affects only wheel steps, not drawing.
            Me._smallChange = Math.Max(1, value)

        End Set
    End Property

    Public Function GetTrackColor() As Color
        Return Me._trackColor

    End Function

    Public Sub SetTrackColor(color As Color)
        Me._trackColor = color

    End Sub

    Public Function GetThumbColor() As Color
        Return Me._thumbColor

    End Function

    Public Sub SetThumbColor(color As Color)
        Me._thumbColor = color

    End Sub

    Public Function GetHoverColor() As Color
        Return Me._hoverThumbColor

    End Function

    Public Sub SetHoverColor(color As Color)
        Me._hoverThumbColor = color

    End Sub

    Public Function GetPressedColor() As Color
        Return Me._pressedThumbColor

    End Function

    Public Sub SetPressedColor(color As Color)
        Me._pressedThumbColor = color

    End Sub

    Public Event Scroll As EventHandler

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        MyBase.OnPaint(e)

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' Clears to the parent's colour so the areas outside the rounded corners blend in. Falls
        ' back to the control's own BackColor when there is no parent.
        e.Graphics.Clear(If(Me.Parent?.BackColor, MyBase.BackColor))

        Dim trackBounds As Rectangle = Me.GetTrackRect()
        Using trackBrush As New SolidBrush(Me.GetTrackColor())
            ScrollBarControl.RoundRect(e.Graphics, trackBrush, trackBounds, 6)
        End Using

        ' With an empty range, only the track is drawn and no thumb appears.
        If Me._maximum <= Me._minimum Then
            Return

        End If

        Dim thumbRect As Rectangle = Me.GetThumbRect(trackBounds)
        Using thumbBrush As New SolidBrush(If(Me.isPressed, Me.GetPressedColor(), If(Me.isHovered, Me.GetHoverColor(), Me.GetThumbColor())))
            ScrollBarControl.RoundRect(e.Graphics, thumbBrush, thumbRect, 6)
        End Using

    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        Me.isHovered = True
        MyBase.Invalidate()

    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)

        ' While a drag is in progress, the hover look is kept after leaving. Capture keeps events
        ' coming, and OnMouseUp recomputes hover.
        If Me.isPressed Then
            Return

        End If

        Me.isHovered = False
        MyBase.Invalidate()

    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then
            Return
        End If

        MyBase.Focus()

        Dim trackBounds As Rectangle = Me.GetTrackRect()
        Dim thumbRect As Rectangle = Me.GetThumbRect(trackBounds)

        ' Pressing on the thumb starts a drag. Capture lets moves and the release outside the
        ' control still arrive here.
        If thumbRect.Contains(e.Location) Then
            Me.isPressed = True
            Me.m_dragOffset = e.Y - thumbRect.Top
            MyBase.Capture = True
            MyBase.Invalidate()
            Return

        End If

        ' A click above or below the thumb pages by PageStep. The Value setter clamps the result
        ' at the ends.
        If e.Y < thumbRect.Top Then
            Me.Value -= Me._pageStep
            Return

        End If

        If e.Y > thumbRect.Bottom Then
            Me.Value += Me._pageStep

        End If

    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        If Not Me.isPressed Then
            Return

        End If

        Dim trackBounds As Rectangle = Me.GetTrackRect()
        Dim thumbRect As Rectangle = Me.GetThumbRect(trackBounds)

        Dim range As Integer = Me.RangeMaximum - Me.Minimum
        Dim travel As Integer = trackBounds.Height - thumbRect.Height

        If range <= 0 OrElse travel <= 0 Then
            Return

        End If

        ' Worked example: height 200 gives track 2..198 (196 px). With range 100 and PageStep 10
        ' the thumb is 28 px and travel is 168. A newTop of 86 gives offset 84, fraction 0.5, and
        ' Value = Minimum + 50.
        Dim newTop As Integer = Math.Clamp(e.Y - Me.m_dragOffset, trackBounds.Top, trackBounds.Bottom - thumbRect.Height)

        Dim offset As Integer = newTop - trackBounds.Top
        Dim fraction As Double = offset / travel

        Me.Value = Me.Minimum + CInt(fraction * range)

    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        If e.Button <> MouseButtons.Left Then
            Return

        End If

        If Me.isPressed Then
            Me.isPressed = False
            ' Hover is recomputed from the release point, because OnMouseLeave skipped clearing it
            ' during the drag.
            Me.isHovered = MyBase.ClientRectangle.Contains(e.Location)
            MyBase.Capture = False
            MyBase.Invalidate()

        End If

    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)

        If Me.RangeMaximum <= Me.Minimum Then
            Return

        End If

        Dim lines As Integer = SystemInformation.MouseWheelScrollLines
        ' A non-positive system setting falls back to 3 lines per notch.
        If lines <= 0 Then
            lines = 3

        End If

        ' One notch is 120 units, and integer division drops partial deltas. Wheel-up, with a
        ' positive delta, lowers Value: one notch with 3 lines and SmallChange 1 subtracts 3.
        Me.Value -= (e.Delta \ 120) * lines * Me.SmallChange

    End Sub

    Private Function GetTrackRect() As Rectangle
        Dim pad As Integer = 2

        Return Rectangle.FromLTRB(pad, pad, Me.Width - pad, Me.Height - pad)

    End Function

    Private Function GetThumbRect(trackRect As Rectangle) As Rectangle
        Dim range As Integer = Me.RangeMaximum - Me.Minimum

        If range <= 0 Then
            Return trackRect

        End If

        Dim view As Integer = trackRect.Height
        ' The thumb height is view × PageStep / (range + PageStep). For 196 px, range 100 and step
        ' 10 that is 18, raised to the 28-pixel minimum. On tracks shorter than 28 px the thumb
        ' fills the track.
        Dim thumbH As Integer = CInt(view * (Me.PageStep / (range + Me.PageStep)))
        thumbH = Math.Clamp(thumbH, Math.Min(28, view), view)
        Dim usable As Integer = view - thumbH
        Dim fraction As Double = If(range = 0, 0.0, (Me._value - Me._minimum) / range)

        ' The thumb top moves linearly over the travel left after the thumb height, so the maximum
        ' value puts the thumb's bottom at the track's bottom.
        Dim thumbTop As Integer = trackRect.Top + CInt(usable * fraction)
        Return New Rectangle(trackRect.Left, thumbTop, trackRect.Width, thumbH)

    End Function

    Private Shared Sub RoundRect(g As Graphics, brush As Brush, rect As Rectangle, radius As Integer)

        If rect.Width <= 0 OrElse rect.Height <= 0 Then
            Return

        End If

        ' The radius is capped at half the shorter side. For the default 8-pixel-wide track a
        ' radius of 6 becomes 4, so the ends are fully round.
        Dim r As Integer = Math.Clamp(radius, 0, Math.Min(rect.Width, rect.Height) \ 2)

        If r <= 0 Then
            g.FillRectangle(brush, rect)
            Return

        End If

        Using path As New GraphicsPath
            Dim diameter As Integer = r * 2

            ' The four corner arcs are added clockwise from top-left. AddArc joins consecutive
            ' arcs with straight edges, and CloseFigure closes the left side.
            path.AddArc(rect.Left, rect.Top, diameter, diameter, 180, 90)
            path.AddArc(rect.Right - diameter, rect.Top, diameter, diameter, 270, 90)
            path.AddArc(rect.Right - diameter, rect.Bottom - diameter, diameter, diameter, 0, 90)
            path.AddArc(rect.Left, rect.Bottom - diameter, diameter, diameter, 90, 90)
            path.CloseFigure()
            g.FillPath(brush, path)

        End Using

    End Sub

End Class
