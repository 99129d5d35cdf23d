' Base for single-line, label-like controls that draw their own text. OnPaint builds the text
' format flags and then a rectangle measured from those same flags. It passes both, with the
' graphics, to the derived class's PaintText. SetBoundsCore forces the height to the larger of 18
' and the font height.
Imports System.ComponentModel

<Designer(GetType(SelectionRulesDesigner))>
Friend MustInherit Class TextLabelControl
    Inherits Control

    Public MustOverride Sub PaintText(e As TextPaintEventArgs)

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.Selectable, False)
    End Sub



#Region "Paint override events"
    Protected NotOverridable Overrides Sub OnPaint(e As PaintEventArgs)

        Dim flags As TextFormatFlags = GetTextFormattingFlags()
        ' Flags must be built first because the measurement depends on them.
        Dim bounds As Rectangle = GetAlignedBounds(e.Graphics, flags)

        PaintText(New TextPaintEventArgs(e.Graphics, flags, bounds))
    End Sub

    Private Function GetTextFormattingFlags() As TextFormatFlags
        Dim flags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter

        If Not ShowKeyboardCues Then
            ' Hides the mnemonic underline when keyboard cues are off; the ampersand prefix is
            ' still treated as a prefix, not printed.
            flags = flags Or TextFormatFlags.HidePrefix
        End If

        If RightToLeft = RightToLeft.Yes Then
            flags = flags Or TextFormatFlags.RightToLeft Or TextFormatFlags.Right
        End If

        Return flags
    End Function

    Private Function GetAlignedBounds(g As Graphics, flags As TextFormatFlags) As Rectangle
        Dim rect As Rectangle = ClientRectangle
        ' Measured within the client size; the width then shrinks to the text width while the full
        ' client height is kept for vertical centering.
        Dim preferred As Size = TextRenderer.MeasureText(g, Text, Font, rect.Size, flags)

        rect.Width = preferred.Width
        If (flags And TextFormatFlags.Right) = TextFormatFlags.Right Then
            ' For right-to-left text the measured box moves to the right edge, e.g. Width 120 and
            ' text width 50 give X = 70.
            rect.X = Width - rect.Width
        End If
        Return rect
    End Function

    Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
        ' The requested height is discarded: a font height of 15 gives 18, and 22 gives 22.
        MyBase.SetBoundsCore(x, y, width, System.Math.Max(18, FontHeight), specified)
    End Sub
#End Region

End Class
