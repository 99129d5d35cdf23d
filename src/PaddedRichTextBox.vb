' Gives a RichTextBox a custom frame made from its InnerPadding instead of the native border.
' WndProc shrinks the client area by the padding on WM_NCCALCSIZE, and on WM_NCPAINT it paints the
' four padding strips by calling the derived class's PaintContent once for each strip. Losing or
' gaining focus repaints the same strips. Derived classes supply all frame drawing through
' PaintContent and receive the graphics, the strip being painted and the inner client rectangle.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

<Designer(GetType(TextBoxControlDesigner))>
Friend MustInherit Class PaddedRichTextBox
    Inherits RichTextBox

    ''' <summary>
    ''' Called four times per frame repaint, once per strip, with graphics clipped to that strip and
    ''' in window coordinates, so an implementation may paint the whole frame each time.
    ''' </summary>
    Public MustOverride Sub PaintContent(e As GraphicsPaintArgs)

    Public Sub New()
        MyBase.New()
        ' Two pixels on every side is the default; PaddingIsChanged compares against this same
        ' value.
        _innerPadding = New Padding(2)
        MyBase.BorderStyle = BorderStyle.None
    End Sub



#Region "Properties"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property Border As BorderStyle
        Get
            Return _border
        End Get
        Set(value As BorderStyle)
            _border = value
        End Set
    End Property
    Private _border As BorderStyle


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Overrides Property MinimumSize As Size
        Get
            ' Width is unconstrained and height is the text's preferred height plus top and bottom
            ' padding, for example 20 + 2 + 2 = 24; the setter discards any value.
            Return New Size(0, PreferredHeight + _innerPadding.Top + _innerPadding.Bottom)
        End Get
        Set(value As Size)

        End Set
    End Property


    <Bindable(False)>
    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    Public Property InnerPadding As Padding
        Get
            Return _innerPadding
        End Get
        Set(value As Padding)
            ' Assigning a new padding stores it only; it takes effect the next time the window
            ' receives WM_NCCALCSIZE or WM_NCPAINT.
            _innerPadding = value
        End Set
    End Property
    Private _innerPadding As Padding


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Browsable(False)>
    Public ReadOnly Property ClientBounds() As Rectangle
        Get
            ' Covers the whole control including the padding strips, in the control's own
            ' coordinates.
            Return New Rectangle(0, 0, Width, Height)
        End Get
    End Property

#End Region

#Region "Handle Paints and Visual Functionality"

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        ' Base handle creation runs first so that Handle refers to the new window before it is
        ' passed on.
        MyBase.OnHandleCreated(e)

        NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
    End Sub

    ''' <summary>
    ''' Left empty and sealed, so derived classes cannot draw over the text area, which the native
    ''' control paints.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(e As PaintEventArgs)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = 132 Then ' WM_NCHITTEST
            ' Only the low 32 bits count; a 64-bit process may hand them zero-extended.
            Dim lparam As Integer = CInt(m.LParam.ToInt64() << 32 >> 32)

            ' Shifting left then right by 16 sign-extends the low word for x, and the arithmetic
            ' right shift keeps y's sign, e.g. lparam &H000AFFFD gives x = -3 and y = 10.
            Dim screenPoint As New Point(lparam << 16 >> 16, lparam >> 16)

            Dim clientPoint As Point = PointToClient(ScreenToWindowCoordinates(screenPoint))

            ' Answers HTCLIENT only inside the bounds; otherwise the result is left as it was, and
            ' in either case the base procedure is skipped.
            If ClientBounds.Contains(clientPoint) Then
                m.Result = New IntPtr(1) ' HTCLIENT
            End If

            Return
        ElseIf m.Msg = 131 Then ' WM_NCCALCSIZE
            ' With wParam zero, lParam points to a single rectangle; otherwise it points to the
            ' size-calculation structure whose first rectangle is adjusted. In both cases the
            ' shrunk rectangle is written back before the base procedure runs.
            If m.WParam = IntPtr.Zero Then
                Dim rect As NativeMethods.NativeRect = CType(Marshal.PtrToStructure(m.LParam, GetType(NativeMethods.NativeRect)), NativeMethods.NativeRect)

                ' Moves each edge inward by its padding, e.g. window rect (100,100,300,140) with
                ' padding 2 becomes (102,102,298,138).
                rect = WindowToClientCoordinates(rect)

                Marshal.StructureToPtr(rect, m.LParam, False)
            Else
                Dim csp As NativeMethods.NcCalcSizeParams = CType(Marshal.PtrToStructure(m.LParam, GetType(NativeMethods.NcCalcSizeParams)), NativeMethods.NcCalcSizeParams)

                csp.Rgrc0 = WindowToClientCoordinates(csp.Rgrc0)

                Marshal.StructureToPtr(csp, m.LParam, False)
            End If
        ElseIf m.Msg = 133 Then ' WM_NCPAINT
            ' The base procedure is skipped here, so no default frame is painted over the strips.
            DrawBorders()

            Return
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub DrawBorders()
        ' With Width 100, Height 30 and padding 2: top (0,0,100,2), bottom (0,28,100,2), left
        ' (0,2,2,26), right (98,2,2,26); the side strips sit between top and bottom so no corner
        ' is painted twice.
        Dim topBorder As New Rectangle(0, 0, Width, _innerPadding.Top)
        Dim bottomBorder As New Rectangle(0, Height - _innerPadding.Bottom, Width, _innerPadding.Bottom)
        Dim leftBorder As New Rectangle(0, topBorder.Bottom, _innerPadding.Left, Height - _innerPadding.Top - _innerPadding.Bottom)
        Dim rightBorder As New Rectangle(Width - _innerPadding.Right, topBorder.Bottom, _innerPadding.Right, Height - _innerPadding.Top - _innerPadding.Bottom)

        DrawBorder(topBorder)
        DrawBorder(bottomBorder)
        DrawBorder(leftBorder)
        DrawBorder(rightBorder)
    End Sub

    Private Sub DrawBorder(r As Rectangle)
        ' A window DC is needed because the strips lie outside the client area; it is released
        ' after each strip is rendered.
        Dim hdc As IntPtr = NativeMethods.GetWindowDC(Handle)
        ' The buffer is sized to this strip only, and Render copies it to the window DC in a
        ' single step.
        Dim bufferedGraphics = BufferedGraphicsManager.Current.Allocate(hdc, r)
        Dim g = bufferedGraphics.Graphics
        g.SetClip(r)

        PaintContent(New GraphicsPaintArgs(g, r, GetClientRectangle()))

        bufferedGraphics.Render()
        bufferedGraphics.Dispose()

        NativeMethods.ReleaseDC(Handle, hdc)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        ' Repaints the frame on focus changes so PaintContent can draw a focused or unfocused
        ' look.
        DrawBorders()
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        DrawBorders()
        MyBase.OnGotFocus(e)
    End Sub

    Private Function GetClientRectangle() As Rectangle
        ' The area inside the padding, e.g. 100x30 with padding 2 gives (2,2,96,26).
        Return New Rectangle(_innerPadding.Left, _innerPadding.Top, Width - _innerPadding.Left - _innerPadding.Right, Height - _innerPadding.Top - _innerPadding.Bottom)
    End Function

    Private Function PaddingIsChanged() As Boolean
        Return Not InnerPadding.Equals(New Padding(2))
    End Function

#Region "Helper functions"
    Private Function ScreenToWindowCoordinates(screenPoint As Point) As Point
        ' Adds the left and top padding so the point lines up with the client origin, which
        ' WM_NCCALCSIZE moved inward by that same amount.
        screenPoint.Offset(_innerPadding.Left, _innerPadding.Top)

        Return screenPoint
    End Function

    Private Function WindowToClientCoordinates(rect As NativeMethods.NativeRect) As NativeMethods.NativeRect
        rect.Left += _innerPadding.Left
        rect.Top += _innerPadding.Top
        rect.Right -= _innerPadding.Right
        rect.Bottom -= _innerPadding.Bottom

        Return rect
    End Function
#End Region

#End Region

End Class
