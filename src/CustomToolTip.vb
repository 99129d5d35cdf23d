' Base tooltip that draws itself: on each draw it works out rectangles for the icon, title and
' body text, then passes them with the flags and fonts to the subclass's DrawLayout. The
' constructor turns on owner drawing so that the base Draw event reaches OnToolTipDraw. Layout
' runs top-down: the icon is placed first, the title to its right, then the text to the right of
' the icon and below the title. The bold title font is disposed as soon as DrawLayout returns, so
' overrides must not keep it.
Imports System.ComponentModel

Friend MustInherit Class CustomToolTip
    Inherits ToolTip

    Private compactValue As Boolean
    Private highlightedValue As Boolean

    Public Delegate Sub ToolTipDrawHandler(sender As Object, e As DrawToolTipEventArgs)

    Public MustOverride Sub DrawLayout(e As TextRenderEventArgs)

    Public Sub New()
        ' Without OwnerDraw the base Draw event is not raised, so OnToolTipDraw and DrawLayout
        ' would never run.
        MyBase.OwnerDraw = True
    End Sub

    <Bindable(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Compact As Boolean
        Get
            Return compactValue
        End Get
        Set(value As Boolean)
            compactValue = value
        End Set
    End Property

    <Bindable(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Highlighted As Boolean
        Get
            Return highlightedValue
        End Get
        Set(value As Boolean)
            highlightedValue = value
        End Set
    End Property

    <Bindable(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Event Draw As ToolTipDrawHandler

    Private Sub OnToolTipDraw(ByVal sender As Object, e As DrawToolTipEventArgs) Handles MyBase.Draw
        Dim titleFont = New Font(e.Font, FontStyle.Bold)
        ' An icon alone still counts as a title, so the text is laid out below a title row.
        Dim hasTitle = (Me.ToolTipIcon <> ToolTipIcon.None OrElse Not String.IsNullOrEmpty(Me.ToolTipTitle))

        Dim textFlags As TextFormatFlags = GetTextFormatFlags(e.AssociatedControl.RightToLeft)
        Dim titleFlags As TextFormatFlags =
            GetTextFormatFlags(e.AssociatedControl.RightToLeft) Or
            TextFormatFlags.SingleLine
        ' Under a title the body wraps onto several lines; with no title it is a single centred
        ' block with no padding.
        If hasTitle Then
            textFlags = textFlags Or TextFormatFlags.WordBreak
        Else
            textFlags = textFlags Or TextFormatFlags.VerticalCenter Or
                      TextFormatFlags.NoPadding
        End If

        ' The order matters because the title bounds depend on the icon bounds, and the text
        ' bounds depend on both.
        Dim iconBounds = GetIconBounds()
        Dim titleBounds = GetTitleBounds(iconBounds, e.Bounds, titleFont, titleFlags)
        Dim textBounds = GetTextBounds(iconBounds, titleBounds, e.Bounds, e.Font, textFlags, e.ToolTipText, hasTitle)

        DrawLayout(New TextRenderEventArgs(e.Graphics, e.Bounds, iconBounds, textBounds, titleBounds, textFlags, titleFlags, e.Font, titleFont, e.ToolTipText))
        titleFont.Dispose()
    End Sub

    Private Function GetIconBounds() As Rectangle
        If Me.ToolTipIcon = ToolTipIcon.None Then Return Rectangle.Empty
        ' The fixed 16x16 square at (4,4) has a right edge of 20, so the title and text start at x
        ' 23.
        Return New Rectangle(4, 4, 16, 16)
    End Function

    Private Function GetTitleBounds(
            ByVal iconBounds As Rectangle,
            ByVal textAreaBounds As Rectangle,
            ByVal font As Font,
            ByVal flags As TextFormatFlags) _
            As Rectangle
        If String.IsNullOrEmpty(Me.ToolTipTitle) Then Return Rectangle.Empty

        ' With no icon, Rectangle.Empty has Right 0 and Y 0, which gives x 3 and y 4.
        Dim bounds = New Rectangle(iconBounds.Right + 3, Math.Max(iconBounds.Y, 4), 0, 0)
        bounds.Width = Math.Max(textAreaBounds.Width - bounds.X, 0)
        bounds.Height = Math.Max(textAreaBounds.Height - bounds.Y, 0)
        ' The available size is replaced by the size the title actually needs.
        bounds.Size = TextRenderer.MeasureText(Me.ToolTipTitle, font, bounds.Size, flags)
        Return bounds
    End Function

    Private Function GetTextBounds(
            ByVal iconBounds As Rectangle,
            ByVal titleBounds As Rectangle,
            ByVal textAreaBounds As Rectangle,
            ByVal font As Font,
            ByVal flags As TextFormatFlags,
            ByVal text As String,
            ByVal hasTitle As Boolean) _
            As Rectangle
        Dim minY = 0
        If hasTitle Then
            ' For example, a title at y 4 that is 15 high has Bottom 19, so the text starts at y
            ' 22.
            minY = Math.Max(titleBounds.Bottom + 3, iconBounds.Y)
        End If
        Dim bounds = New Rectangle(iconBounds.Right + 3, minY, 0, 0)
        ' The text keeps a 3 px right margin; for example, a width of 200 at x 23 leaves 174.
        bounds.Width = Math.Max(textAreaBounds.Width - bounds.X - 3, 0)
        bounds.Height = Math.Max(textAreaBounds.Height - bounds.Y, 0)
        bounds.Size = TextRenderer.MeasureText(text, font, bounds.Size, flags)
        Return bounds
    End Function

    Private Function GetTextFormatFlags(ByVal rtlLayout As RightToLeft) As TextFormatFlags
        Dim flags As TextFormatFlags = 0

        If Not Me.StripAmpersands Then
            ' NoPrefix draws "&" literally instead of treating it as an underline prefix.
            flags = flags Or TextFormatFlags.NoPrefix
        End If
        If rtlLayout = RightToLeft.Yes Then
            ' The text direction follows the associated control's RightToLeft setting.
            flags = flags Or TextFormatFlags.RightToLeft
        End If
        Return flags
    End Function
End Class
