''' <summary>
''' Base for owner-drawn radio buttons. It tracks hover and press itself and hands the layout and
''' state to PaintCore.
''' </summary>
Friend MustInherit Class FlatRadioButtonBase
    Inherits RadioButton

    Private ReadOnly painter As ButtonPainter
    Private isHovered As Boolean
    Private isPressed As Boolean

    Public MustOverride Sub PaintCore(ByVal e As TextRenderArgs)

    Public Sub New()
        MyBase.UseCompatibleTextRendering = False
        painter = New ButtonPainter(Me)
        MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Sealed so subclasses paint only through PaintCore: glyph, image and text bounds in that order.
    ''' Pressed wins over hover.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        painter.Layout(pe)
        Dim state As ItemState = If(isPressed, ItemState.Pressed, If(isHovered, ItemState.Hover, ItemState.Normal))
        PaintCore(New TextRenderArgs(pe.Graphics, state, painter.GetGlyphBounds(), painter.GetImageBounds(), painter.GetTextBounds(), painter.GetTextFlags()))
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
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

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        isPressed = False
        MyBase.OnMouseUp(e)
    End Sub
End Class
