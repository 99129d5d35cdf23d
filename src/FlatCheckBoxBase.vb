Imports System.ComponentModel

''' <summary>
''' The base class for owner-drawn check box controls.
''' It hides the standard appearance options.
''' </summary>
Friend MustInherit Class FlatCheckBoxBase
    Inherits CheckBox

    ''' <summary>
    ''' Sets up rendering before a handle exists: GDI text, a painter bound to this control, and
    ''' style flags that send all drawing through OnPaint.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' False sends text through GDI (TextRenderer) instead of GDI+.
        MyBase.UseCompatibleTextRendering = False

        ' The painter keeps a reference to this control. OnPaint reads the layout bounds and text
        ' flags from it.
        Me.painter = New ButtonPainter(Me)

        ' UserPaint with AllPaintingInWmPaint skips background erasing, and Opaque stops
        ' OnPaintBackground. DrawContent must therefore cover the whole client area, or stale
        ' pixels stay visible. OptimizedDoubleBuffer draws off-screen to avoid flicker.
        MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                        ControlStyles.Opaque Or
                        ControlStyles.UserPaint Or
                        ControlStyles.OptimizedDoubleBuffer,
                        True)

    End Sub

#Region " Designer "

    ''' <summary>
    ''' Gets or sets the appearance of the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(False),
        EditorBrowsable(EditorBrowsableState.Never),
        Bindable(False)>
    Public Property ButtonMode As Appearance

    ''' <summary>
    ''' Shadows the inherited member. Code that holds a CheckBox-typed reference still reaches the
    ''' base member, not this auto-property.
    ''' </summary>
    <Bindable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(False),
        EditorBrowsable(EditorBrowsableState.Never)>
    Public Shadows Property ShowFocusCues As Boolean

    ''' <summary>
    ''' Gets or sets the border and selection colors
    ''' in the <see cref="FlatStyle.Flat"/> mode.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(False),
        Bindable(False)>
    Public Property ButtonAppearance As FlatButtonAppearance

    ''' <summary>
    ''' Gets or sets the flat style of the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        EditorBrowsable(EditorBrowsableState.Never),
        Bindable(False),
        Browsable(False)>
    Public Property BoxStyle As FlatStyle

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        EditorBrowsable(EditorBrowsableState.Never),
        Bindable(False),
        Browsable(False)>
    Public Property UseOpaqueBackground As Boolean

#End Region

#Region " Flat Style Painting "

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        ' Runs after the base handler because only then does the handle exist. Theme settings
        ' belong to the native window, so this call repeats whenever the handle is recreated.
        MyBase.OnHandleCreated(e) : NativeMethods.SetWindowTheme(MyBase.Handle, Nothing, String.Empty)

    End Sub

    ''' <summary>
    ''' Sealed, so subclasses can change drawing only through DrawContent. MyBase.OnPaint is never
    ''' called, so Paint event handlers attached to this control are not raised.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal pe As PaintEventArgs)

        ' The painter lays out for this paint event before its bounds and flags are read below.
        painter.Layout(pe)

        Dim state As ItemState = GetState()

        DrawContent(New TextRenderArgs(
            pe.Graphics, state,
            painter.GetGlyphBounds(), painter.GetImageBounds(),
            painter.GetTextBounds(), painter.GetTextFlags()))

    End Sub

    ''' <summary>
    ''' Draws the content of the control.
    ''' </summary>
    Public MustOverride Sub DrawContent(ByVal ButtonProperties As TextRenderArgs)

#End Region

#Region " State Properties "

    Private isHovered As Boolean

    Private isPressed As Boolean

    Private painter As ButtonPainter

    ''' <summary>
    ''' Pressed outranks hover. If the user presses and then drags off the control, the state stays
    ''' Pressed until release, because OnMouseLeave clears only the hover flag.
    ''' </summary>
    Private Function GetState() As ItemState
        If isPressed Then
            Return ItemState.Pressed
        End If
        If isHovered Then
            Return ItemState.Hover
        End If
        Return ItemState.Normal
    End Function

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)

        ' Each mouse handler sets its flag before the base call, so handlers raised by the base
        ' already see the new state.
        isHovered = True
        MyBase.OnMouseEnter(e)

    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)

        isHovered = False
        MyBase.OnMouseLeave(e)

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        isPressed = True
        MyBase.OnMouseDown(e)

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal eventargs As MouseEventArgs)
        ' Cleared even when the button is released outside the control, which returns the state to
        ' Hover or Normal.
        isPressed = False
        MyBase.OnMouseUp(eventargs)
    End Sub

#End Region

End Class
