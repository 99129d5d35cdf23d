''' <summary>
''' Lays out an owner-drawn button, check box or radio button. Layout(e) works out the glyph, image
''' and text bounds and the text flags; the getters then return them.
''' </summary>
Friend NotInheritable Class ButtonPainter

    Private ReadOnly _owner As ButtonBase
    Private _glyphBounds As Rectangle
    Private _imageBounds As Rectangle
    Private _textBounds As Rectangle
    Private _flags As TextFormatFlags

    Public Sub New(ByVal owner As ButtonBase)
        _owner = owner
    End Sub

    ''' <summary>
    ''' Check boxes and radio buttons get a square glyph one text line high at the left edge of the
    ''' padded area, or the right edge when right to left; the text takes what is left beside it, 4
    ''' pixels away. The image is placed in the text area by ImageAlign.
    ''' </summary>
    Public Sub Layout(ByVal e As PaintEventArgs)
        Dim pad As Padding = _owner.Padding
        Dim content As New Rectangle(pad.Left, pad.Top, _owner.Width - pad.Horizontal, _owner.Height - pad.Vertical)
        Dim isRightToLeft As Boolean = _owner.RightToLeft = RightToLeft.Yes

        _glyphBounds = Rectangle.Empty
        If TypeOf _owner Is CheckBox OrElse TypeOf _owner Is RadioButton Then
            Dim side As Integer = Math.Min(_owner.Font.Height, content.Height)
            _glyphBounds = New Rectangle(If(isRightToLeft, content.Right - side, content.X), content.Y + (content.Height - side) \ 2, side, side)
            content.Width -= side + 4
            If Not isRightToLeft Then
                content.X += side + 4
            End If
        End If

        _textBounds = content
        _imageBounds = Rectangle.Empty
        If _owner.Image IsNot Nothing Then
            _imageBounds = AlignBox(_owner.Image.Size, content, _owner.ImageAlign)
        End If

        _flags = TextFormatFlags.WordBreak Or AlignFlags(_owner.TextAlign)
        If isRightToLeft Then
            _flags = _flags Or TextFormatFlags.RightToLeft
        End If
        If Not _owner.UseMnemonic Then
            _flags = _flags Or TextFormatFlags.NoPrefix
        End If
    End Sub

    ''' <summary>
    ''' The check or radio glyph; empty for a plain button.
    ''' </summary>
    Public Function GetGlyphBounds() As Rectangle
        Return _glyphBounds
    End Function

    ''' <summary>
    ''' The image; empty when the owner has no image.
    ''' </summary>
    Public Function GetImageBounds() As Rectangle
        Return _imageBounds
    End Function

    ''' <summary>
    ''' The text.
    ''' </summary>
    Public Function GetTextBounds() As Rectangle
        Return _textBounds
    End Function

    Public Function GetTextFlags() As TextFormatFlags
        Return _flags
    End Function

    ''' <summary>
    ''' Maps an alignment to text flags: a centre column gives HorizontalCenter, a right column
    ''' Right, a middle row VerticalCenter and a bottom row Bottom.
    ''' </summary>
    Private Shared Function AlignFlags(ByVal align As ContentAlignment) As TextFormatFlags
        Dim flags As TextFormatFlags = TextFormatFlags.Left Or TextFormatFlags.Top
        If (align And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then
            flags = flags Or TextFormatFlags.HorizontalCenter
        ElseIf (align And (ContentAlignment.TopRight Or ContentAlignment.MiddleRight Or ContentAlignment.BottomRight)) <> 0 Then
            flags = flags Or TextFormatFlags.Right
        End If
        If (align And (ContentAlignment.MiddleLeft Or ContentAlignment.MiddleCenter Or ContentAlignment.MiddleRight)) <> 0 Then
            flags = flags Or TextFormatFlags.VerticalCenter
        ElseIf (align And (ContentAlignment.BottomLeft Or ContentAlignment.BottomCenter Or ContentAlignment.BottomRight)) <> 0 Then
            flags = flags Or TextFormatFlags.Bottom
        End If
        Return flags
    End Function

    ''' <summary>
    ''' Places a box of the given size in bounds. For example, a 16x16 image centred in (0, 0, 100,
    ''' 20) lands at (42, 2).
    ''' </summary>
    Private Shared Function AlignBox(ByVal size As Size, ByVal bounds As Rectangle, ByVal align As ContentAlignment) As Rectangle
        Dim flags As TextFormatFlags = AlignFlags(align)
        Dim location As Point = bounds.Location
        If (flags And TextFormatFlags.HorizontalCenter) <> 0 Then
            location.X += (bounds.Width - size.Width) \ 2
        ElseIf (flags And TextFormatFlags.Right) <> 0 Then
            location.X = bounds.Right - size.Width
        End If
        If (flags And TextFormatFlags.VerticalCenter) <> 0 Then
            location.Y += (bounds.Height - size.Height) \ 2
        ElseIf (flags And TextFormatFlags.Bottom) <> 0 Then
            location.Y = bounds.Bottom - size.Height
        End If
        Return New Rectangle(location, size)
    End Function
End Class
