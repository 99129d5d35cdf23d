' Implements owner-drawn buttons and a custom tooltip painter. CustomFlatButtonBase records hover
' and press state from mouse events, and on each paint has its ButtonPainter lay out the image and
' text areas. It then passes the graphics, the current state and those bounds and flags to the
' subclass's PaintButton. BalloonPainter draws a dark tooltip with an optional icon, a title
' coloured by icon kind, the body text and a solid border.
Imports System.ComponentModel

Friend MustInherit Class CustomFlatButtonBase : Inherits Button

    ''' <summary>
    ''' Created in the constructor with this button; it is the only source of the image bounds, text
    ''' bounds and text flags used in OnPaint.
    ''' </summary>
    Private ReadOnly painter As ButtonPainter

    Private isHovered As Boolean

    Private isPressed As Boolean

    Public Sub New()
        MyBase.UseCompatibleTextRendering = False
        Me.painter = New ButtonPainter(Me)
        ' Opaque means the background is not erased before OnPaint, so PaintButton has to cover
        ' the whole client area itself.
        MyBase.SetStyle(ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

    End Sub

    ''' <summary>
    ''' These four properties are kept out of the designer, the property grid, IntelliSense and data
    ''' binding, and are never serialized.
    ''' </summary>
    <Bindable(False)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property IsCustomPaintSuppressed As Boolean

    <Bindable(False)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Appearance As FlatButtonAppearance

    <Bindable(False)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ButtonFlatStyle As FlatStyle

    <Bindable(False)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property IsFlatModeEnabled As Boolean

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' Runs on every handle creation, so the theme call is reapplied if the handle is
        ' recreated.
        NativeMethods.SetWindowTheme(MyBase.Handle, Nothing, String.Empty)

    End Sub

    ''' <summary>
    ''' Marked NotOverridable so subclasses cannot change the layout-then-paint sequence and can
    ''' customise drawing only through PaintButton.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(e As PaintEventArgs)
        ' Called before the bounds and flags are read into the paint args, so keep this order.
        Me.painter.Layout(e)
        Dim state As ItemState = Me.GetState()
        Me.PaintButton(New ComboButtonPaintArgs(e.Graphics, state, Me.painter.GetImageBounds(), Me.painter.GetTextBounds(), Me.painter.GetTextFlags()))

    End Sub

    ''' <summary>
    ''' Pressed wins over hover: a button that is both hovered and pressed reports Pressed, and
    ''' neither flag gives Normal.
    ''' </summary>
    Private Function GetState() As ItemState
        If Me.isPressed Then
            Return ItemState.Pressed
        ElseIf Me.isHovered Then
            Return ItemState.Hover
        Else
            Return ItemState.Normal

        End If

    End Function

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        ' The flag is set before the base call, so Enter handlers already see the new state.
        Me.isHovered = True
        MyBase.OnMouseEnter(e)

    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        Me.isHovered = False
        MyBase.OnMouseLeave(e)

    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' Any mouse button sets the pressed flag, not just the left one.
        Me.isPressed = True
        MyBase.OnMouseDown(e)

    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' Any button release clears the flag, even if it was not the button that set it.
        Me.isPressed = False
        MyBase.OnMouseUp(e)

    End Sub

    ''' <summary>
    ''' Receives a fully laid-out snapshot and must paint everything, since the control is opaque.
    ''' </summary>
    Public MustOverride Sub PaintButton(params As ComboButtonPaintArgs)

End Class

Friend NotInheritable Class BalloonPainter : Inherits CustomToolTip

    ''' <summary>
    ''' Draws in a fixed order: clear, icon, title, body, border, so the border is drawn last over
    ''' everything.
    ''' </summary>
    Public Overrides Sub DrawLayout(p As TextRenderEventArgs)
        p.GetGraphics().Clear(ThemeColors.CharcoalDark())

        Dim iconImage As Image = Nothing

        Select Case MyBase.ToolTipIcon
            Case ToolTipIcon.Warning
                iconImage = ToolTipIcons.GetWarningIcon()
            Case ToolTipIcon.Info
                iconImage = ToolTipIcons.GetInfoIcon()
            Case ToolTipIcon.Error
                iconImage = ToolTipIcons.GetErrorIcon()
        End Select

        ' ToolTipIcon.None matches no case, so no icon is drawn.
        If iconImage IsNot Nothing Then
            p.GetGraphics().DrawImage(iconImage, p.GetImageBounds())

        End If

        Select Case MyBase.ToolTipIcon
            ' Error and Warning titles use gray. Info and None titles use the green accent.
            Case ToolTipIcon.Error, ToolTipIcon.Warning
                TextRenderer.DrawText(p.GetGraphics(), MyBase.ToolTipTitle, p.GetShortcutFont(), p.GetCheckBounds(), ThemeColors.NeutralGray(), p.GetMeasureFlags())
            Case Else
                TextRenderer.DrawText(p.GetGraphics(), MyBase.ToolTipTitle, p.GetShortcutFont(), p.GetCheckBounds(), ThemeColors.GreenAccent(), p.GetMeasureFlags())
        End Select

        TextRenderer.DrawText(p.GetGraphics(), p.GetText(), p.GetFont(), p.GetTextBounds(), ThemeColors.OffWhite(), p.GetTextFlags())

        ControlPaint.DrawBorder(p.GetGraphics(), p.GetBounds(), ThemeColors.Ink(), ButtonBorderStyle.Solid)

    End Sub

End Class
