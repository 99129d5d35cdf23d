' Owner-draws a TrackBar. It asks the native control for the thumb and channel rectangles and for
' the tick positions by passing messages through WndProc, then hands them to the abstract
' PaintTicks together with an interaction state. The mouse overrides keep a hover flag for the
' thumb and a drag flag for a press that began on it, and invalidate the control when these
' change. One unmanaged buffer, allocated in the constructor, is reused by every rectangle query.
' CustomPaintEventArgs bundles graphics with a clip rectangle and a content rectangle.
Imports System.Runtime.InteropServices

Friend MustInherit Class TickedTrackBar
    Inherits TrackBar

    Private _mouseOverThumb As Boolean
    Private _isDragging As Boolean
    ''' <summary>
    ''' Unmanaged memory the size of one NativeRect, allocated once and reused by every call to
    ''' GetTrackBarElementRect.
    ''' </summary>
    Private _rectBuffer As IntPtr

    Public MustOverride Sub PaintTicks(ByVal e As ButtonPaintEventArgs)

    Public Sub New()
        ' With user painting, double buffering and Opaque set, OnPaint is responsible for the
        ' whole surface and no background is erased before it runs.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.Opaque, True)
        _rectBuffer = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(NativeMethods.NativeRect)))
    End Sub


    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
    End Sub


    ''' <summary>
    ''' Does no drawing itself and does not call the base; everything visible comes from PaintTicks.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim channelRect As Rectangle = GetChannelRectangle()
        Dim thumbRect As Rectangle = GetThumbRectangle()
        Dim selectedRect As Rectangle = GetSelectedRectangle(channelRect, thumbRect)
        Dim tickValues As Integer() = GetTickValues()

        Dim trackBarState As ItemState = GetTrackBarState()

        PaintTicks(New ButtonPaintEventArgs(e.Graphics, trackBarState, tickValues, channelRect, thumbRect, selectedRect))
    End Sub

    Private Function GetThumbRectangle() As Rectangle
        Dim rect As NativeMethods.NativeRect = GetTrackBarElementRect(1049)
        Return New Rectangle(rect.Left, rect.Top, rect.Right - rect.Left, rect.Bottom - rect.Top)
    End Function

    Private Function GetChannelRectangle() As Rectangle
        Dim rect As NativeMethods.NativeRect = GetTrackBarElementRect(1050)

        If Orientation = Orientation.Horizontal Then
            Return New Rectangle(rect.Left, rect.Top, rect.Right - rect.Left, rect.Bottom - rect.Top)
        Else
            ' For a vertical bar, the returned rectangle swaps the coordinates of the native one.
            ' A native rectangle from (8,20) to (12,180) becomes Rectangle(20,8,160,4).
            Return New Rectangle(rect.Top, rect.Left, rect.Bottom - rect.Top, rect.Right - rect.Left)
        End If
    End Function

    ''' <summary>
    ''' Horizontal: channel X 10, width 200 and thumb X 60 give X 10, width 50. With right-to-left,
    ''' thumb Right 70 and channel Right 210 give X 70, width 140. Vertical: the result runs from
    ''' the thumb's bottom to the channel's bottom.
    ''' </summary>
    Private Function GetSelectedRectangle(ByVal channelRectangle As Rectangle, ByVal thumbRectangle As Rectangle) As Rectangle
        Dim value As Rectangle = channelRectangle

        If Orientation = Orientation.Horizontal Then
            If Not RightToLeft = RightToLeft.Yes Then
                value.Width = thumbRectangle.X - channelRectangle.X
            Else
                value.X = thumbRectangle.Right
                value.Width = channelRectangle.Right - thumbRectangle.Right
            End If
        Else
            value.Y = thumbRectangle.Bottom
            value.Height = channelRectangle.Bottom - thumbRectangle.Bottom
        End If

        Return value
    End Function

    ''' <summary>
    ''' Minimum 0, Maximum 10 and TickFrequency 2 give an iteratorCount of 8 and query the indices
    ''' 1, 3, 5 and 7, which yields four values.
    ''' </summary>
    Private Function GetTickValues() As Integer()
        Dim iteratorCount As Integer = Math.Max(Maximum - Minimum - 2, 0)

        ' A range of 2 or less gives an empty array without querying the control.
        If iteratorCount = 0 Then Return New Integer(-1) {}

        Dim values As New List(Of Integer)()

        For iterator As Integer = TickFrequency - 1 To iteratorCount Step TickFrequency
            ' The message goes through this control's WndProc down to the native control, and its
            ' answer comes back in msg.Result.
            Dim msg As Message = Message.Create(Handle, 1039, New IntPtr(iterator), IntPtr.Zero)
            WndProc(msg)
            values.Add(msg.Result.ToInt32())
        Next

        Return values.ToArray()
    End Function

    Private Function GetTrackBarElementRect(ByVal element As Integer) As NativeMethods.NativeRect
        ' The native control writes the rectangle into _rectBuffer, which is then copied back out as
        ' a structure.
        Dim msg As Message = Message.Create(Handle, element, IntPtr.Zero, _rectBuffer)
        ' The native control writes the requested rectangle into the memory that LParam points to.
        WndProc(msg)

        Return CType(Marshal.PtrToStructure(_rectBuffer, GetType(NativeMethods.NativeRect)), NativeMethods.NativeRect)
    End Function

    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        ' The repaint is requested before the base raises ValueChanged.
        Invalidate()
        MyBase.OnValueChanged(e)
    End Sub

    Private Function GetTrackBarState() As ItemState
        ' Pressed takes priority over Hover.
        If _isDragging Then Return ItemState.Pressed
        If _mouseOverThumb Then Return ItemState.Hover
        Return ItemState.Normal
    End Function


    ''' <summary>
    ''' Hover means over the thumb, not merely over the control. A repaint happens only when that
    ''' changes, not on every move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim overThumb As Boolean = IsOverThumb(e.Location)
        If _mouseOverThumb <> overThumb Then
            _mouseOverThumb = overThumb

            Invalidate()
        End If

        MyBase.OnMouseMove(e)
    End Sub


    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        ' Leaving clears only the hover flag; a drag in progress keeps _isDragging until the
        ' button is released.
        _mouseOverThumb = False

        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' A press on the channel outside the thumb leaves the state at Normal or Hover.
        _isDragging = IsOverThumb(e.Location)

        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        _isDragging = False

        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Private Function IsOverThumb(ByVal location As Point) As Boolean
        Return GetThumbRectangle().Contains(location)
    End Function
End Class


''' <summary>
''' Carries a graphics object plus the clip rectangle, returned by GetClipRectangle, and the
''' content rectangle, returned by GetContentBounds.
''' </summary>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
Friend NotInheritable Class CustomPaintEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Set only by the constructor. The class exposes no setters.
    ''' </summary>
    Private fGraphics As System.Drawing.Graphics
    Private fClipRectangle As Rectangle
    Private fContentBounds As Rectangle



    Public Sub New(ByVal graphics As System.Drawing.Graphics, ByVal clipRectangle As Rectangle, ByVal contentBounds As Rectangle)
        fGraphics = graphics
        fClipRectangle = clipRectangle
        fContentBounds = contentBounds
    End Sub


    Public Function Graphics() As System.Drawing.Graphics
        Return fGraphics
    End Function

    Public Function GetClipRectangle() As Rectangle
        Return fClipRectangle
    End Function

    Public Function GetContentBounds() As Rectangle
        Return fContentBounds
    End Function
End Class
