' Supplies the painting, layout and designer pieces for a set of dark-themed WinForms controls.
' Painter subclasses override base-class hooks such as DrawContent, PaintFill, PaintButton,
' PaintArrowButtons and PaintFrame, and draw with colors from ThemeColors and brushes and pens
' from BrushPalette and PenPalette. Caption buttons and arrows are drawn as characters of an
' embedded glyph font. IconPainter loads that font once from GlyphFontResources and scales each
' glyph to its target box. A message filter turns wheel input over a container into scroll bar
' value changes, and small Win32 wrappers query and scroll native text boxes.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

''' <summary>
''' Paints a label-like control: it clears to BackColor, then draws the optional image and the text
''' into rectangles that TextRenderArgs has already laid out.
''' </summary>
Friend NotInheritable Class ImageTextPainter
    Inherits FlatLabelBase
    Public Overrides Sub DrawContent(e As TextRenderArgs)
        ' Clearing first keeps pixels from the previous paint from showing through around the
        ' image and text.
        e.GetGraphics().Clear(Me.BackColor)
        If Enabled Then
            DrawEnabled(e)
        Else
            DrawDisabled(e)
        End If
    End Sub
    ''' <summary>
    ''' Draws the image unchanged and the text in ForeColor, using the bounds and format flags
    ''' carried by the args.
    ''' </summary>
    Private Sub DrawEnabled(e As TextRenderArgs)
        If Image IsNot Nothing Then
            e.GetGraphics().DrawImage(Image, e.GetImageBounds())
        End If
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetTextBounds(), ForeColor, e.GetFormatFlags())
    End Sub
    ''' <summary>
    ''' Keeps the enabled layout but routes the image through GradientPainter.DrawImage and draws
    ''' the text in NeutralGray, so only the colors change between states.
    ''' </summary>
    Private Sub DrawDisabled(e As TextRenderArgs)
        If Image IsNot Nothing Then
            GradientPainter.DrawImage(e.GetGraphics(), Image, e.GetImageBounds())
        End If
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetTextBounds(), ThemeColors.NeutralGray(), e.GetFormatFlags())
    End Sub
End Class

''' <summary>
''' Designer smart-tag list for a TextBox-based component; it exposes one property item whose name,
''' display text and category come from ResourceStrings ids.
''' </summary>
Friend NotInheritable Class MultilineActionList
    Inherits DesignerActionList
    Public Sub New(designer As ComponentDesigner)
        MyBase.New(designer.Component)
    End Sub
    Public Function IsMultiline() As Boolean
        ' The DirectCast fails at run time if the designed component is not a TextBox.
        Return DirectCast(Component, TextBox).Multiline
    End Function
    Public Sub SetMultiline(value As Boolean)
        ' Setting the value through the component's PropertyDescriptor, not by direct assignment,
        ' lets the designer host raise component-change notifications, so the edit is recorded
        ' like a Properties-window edit. The id must match the one used in GetSortedActionItems.
        TypeDescriptor.GetProperties(Component)(ResourceStrings.GetString(1790374992)).SetValue(Component, value)
    End Sub
    Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
        Dim actions As New DesignerActionItemCollection()
        ' The first id names the member that the smart tag binds to on this action list, so it
        ' must resolve to a property name the list exposes.
        actions.Add(New DesignerActionPropertyItem(ResourceStrings.GetString(1790374992), ResourceStrings.GetString(1790374976), ResourceStrings.GetString(1790375024)))
        Return actions
    End Function
End Class

''' <summary>
''' Progress-bar fill painter: it clears the whole control to DeepNight, then fills the bar bounds
''' with a DeepBlue-to-BrightBlue gradient when enabled, or with the pressed brush when disabled.
''' </summary>
Friend NotInheritable Class ColoredBackgroundPainter
    Inherits ProgressBarBase
    Public Overrides Sub PaintFill(e As ProgressPaintEventArgs)
        e.GetGraphics().Clear(ThemeColors.DeepNight())
        If Enabled Then
            GradientPainter.FillGradientRectangle(e.GetGraphics(), e.GetBounds(), ThemeColors.DeepBlue(), ThemeColors.BrightBlue(), 0.0F)
        Else
            e.GetGraphics().FillRectangle(BrushPalette.GetPressedBrush(), e.GetBounds())
        End If
    End Sub
End Class

''' <summary>
''' Resource accessor of the strongly typed resource kind. It holds a lazily built ResourceManager
''' and an optional culture override for the embedded glyph font data.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
Friend Module GlyphFontResources
    ''' <summary>
    ''' Created on first use by GetResourceManager and then reused for every lookup.
    ''' </summary>
    Private resourceMan As System.Resources.ResourceManager
    ''' <summary>
    ''' Nothing until SetResourceCulture is called; ResourceManager lookups with a Nothing culture
    ''' fall back to the current UI culture.
    ''' </summary>
    Private resourceCulture As System.Globalization.CultureInfo
    Friend Function GetResourceManager() As System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            ' The base name comes from a resource string id and is resolved against this module's
            ' own assembly.
            resourceMan = New System.Resources.ResourceManager(ResourceStrings.GetString(1790374942), GetType(GlyphFontResources).Assembly)
        End If
        Return resourceMan
    End Function
    Friend Function GetResourceCulture() As System.Globalization.CultureInfo
        Return resourceCulture
    End Function
    Friend Sub SetResourceCulture(culture As System.Globalization.CultureInfo)
        resourceCulture = culture
    End Sub
    Friend Function GetGlyphFontBytes() As Byte()
        ' Returns the raw font file bytes that IconPainter registers. The cast fails if the stored
        ' object is not a byte array.
        Return DirectCast(GetResourceManager().GetObject(ResourceStrings.GetString(1790374921), resourceCulture), Byte())
    End Function
End Module

''' <summary>
''' Fixed palette of RGB colors; each call builds a new opaque Color value, so nothing is cached or
''' shared. GrayMid and GrayMuted return the same value.
''' </summary>
Friend NotInheritable Class DarkThemeColors
    Public Shared Function Green() As Color
        Return Color.FromArgb(99, 191, 105)
    End Function
    Public Shared Function SlateDark() As Color
        Return Color.FromArgb(52, 63, 72)
    End Function
    Public Shared Function SlateMid() As Color
        Return Color.FromArgb(66, 79, 90)
    End Function
    Public Shared Function SlateLight() As Color
        Return Color.FromArgb(94, 105, 114)
    End Function
    Public Shared Function GrayMid() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function GrayLight() As Color
        Return Color.FromArgb(193, 193, 193)
    End Function
    Public Shared Function WhiteSmoke() As Color
        Return Color.FromArgb(242, 242, 242)
    End Function
    Public Shared Function GreenMedium() As Color
        Return Color.FromArgb(28, 158, 47)
    End Function
    Public Shared Function GreenDeep() As Color
        Return Color.FromArgb(15, 126, 32)
    End Function
    Public Shared Function GreenBright() As Color
        Return Color.FromArgb(33, 185, 55)
    End Function
    Public Shared Function ForestDark() As Color
        Return Color.FromArgb(40, 73, 62)
    End Function
    Public Shared Function ForestMid() As Color
        Return Color.FromArgb(61, 112, 96)
    End Function
    Public Shared Function ForestBlack() As Color
        Return Color.FromArgb(23, 35, 29)
    End Function
    Public Shared Function ForestShade() As Color
        Return Color.FromArgb(37, 48, 43)
    End Function
    Public Shared Function White() As Color
        Return Color.FromArgb(255, 255, 255)
    End Function
    Public Shared Function OffWhite() As Color
        Return Color.FromArgb(254, 254, 254)
    End Function
    Public Shared Function GrayMuted() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function NearBlack() As Color
        Return Color.FromArgb(17, 27, 21)
    End Function
    Public Shared Function PaleWhite() As Color
        Return Color.FromArgb(250, 250, 250)
    End Function
    Public Shared Function SkyBlue() As Color
        Return Color.FromArgb(130, 230, 255)
    End Function
    Public Shared Function Charcoal() As Color
        Return Color.FromArgb(51, 51, 51)
    End Function
    Public Shared Function Black() As Color
        Return Color.FromArgb(20, 20, 20)
    End Function
    Public Shared Function Red() As Color
        Return Color.FromArgb(232, 17, 35)
    End Function
    Public Shared Function DarkRed() As Color
        Return Color.FromArgb(165, 13, 28)
    End Function
    Public Shared Function InkGreen() As Color
        Return Color.FromArgb(29, 44, 36)
    End Function
End Class

''' <summary>
''' Immutable carrier handed to paint hooks: a Graphics plus two rectangles fixed at construction.
''' </summary>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
Friend NotInheritable Class GraphicsPaintArgs
    Inherits EventArgs
    Private graphicsValue As System.Drawing.Graphics
    Private clipRectangle As Rectangle
    Private bounds As System.Drawing.Rectangle
    ''' <summary>
    ''' The second argument is stored as the clip rectangle and the third as the bounds, so callers
    ''' must pass them in that order.
    ''' </summary>
    Public Sub New(drawGraphics As System.Drawing.Graphics, drawBounds As Rectangle, stringBounds As Rectangle)
        graphicsValue = drawGraphics
        clipRectangle = drawBounds
        bounds = stringBounds
    End Sub
    Public Function GetGraphics() As System.Drawing.Graphics
        Return graphicsValue
    End Function
    Public Function GetClipRectangle() As Rectangle
        Return clipRectangle
    End Function
    Public Function GetBounds() As System.Drawing.Rectangle
        Return bounds
    End Function
End Class

''' <summary>
''' Shares the neutral, white, gray, blue and red entries of DarkThemeColors value for value. The
''' accent entries (PurpleMedium, PurpleDeep, PurpleBright) and the shade entries (the Plum colors)
''' replace the green and forest ones.
''' </summary>
Friend NotInheritable Class PurpleThemeColors
    Public Shared Function Green() As Color
        Return Color.FromArgb(99, 191, 105)
    End Function
    Public Shared Function SlateDark() As Color
        Return Color.FromArgb(52, 63, 72)
    End Function
    Public Shared Function SlateMid() As Color
        Return Color.FromArgb(66, 79, 90)
    End Function
    Public Shared Function SlateLight() As Color
        Return Color.FromArgb(94, 105, 114)
    End Function
    Public Shared Function GrayMid() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function GrayLight() As Color
        Return Color.FromArgb(193, 193, 193)
    End Function
    Public Shared Function WhiteSmoke() As Color
        Return Color.FromArgb(242, 242, 242)
    End Function
    Public Shared Function PurpleMedium() As Color
        Return Color.FromArgb(160, 12, 174)
    End Function
    Public Shared Function PurpleDeep() As Color
        Return Color.FromArgb(129, 1, 140)
    End Function
    Public Shared Function PurpleBright() As Color
        Return Color.FromArgb(188, 14, 204)
    End Function
    Public Shared Function PlumDark() As Color
        Return Color.FromArgb(73, 40, 59)
    End Function
    Public Shared Function PlumMid() As Color
        Return Color.FromArgb(112, 61, 89)
    End Function
    Public Shared Function PlumBlack() As Color
        Return Color.FromArgb(35, 23, 32)
    End Function
    Public Shared Function PlumShade() As Color
        Return Color.FromArgb(48, 37, 45)
    End Function
    Public Shared Function White() As Color
        Return Color.FromArgb(255, 255, 255)
    End Function
    Public Shared Function OffWhite() As Color
        Return Color.FromArgb(254, 254, 254)
    End Function
    Public Shared Function GrayMuted() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function PlumNearBlack() As Color
        Return Color.FromArgb(27, 17, 25)
    End Function
    Public Shared Function PaleWhite() As Color
        Return Color.FromArgb(250, 250, 250)
    End Function
    Public Shared Function SkyBlue() As Color
        Return Color.FromArgb(130, 230, 255)
    End Function
    Public Shared Function Charcoal() As Color
        Return Color.FromArgb(51, 51, 51)
    End Function
    Public Shared Function Black() As Color
        Return Color.FromArgb(20, 20, 20)
    End Function
    Public Shared Function Red() As Color
        Return Color.FromArgb(232, 17, 35)
    End Function
    Public Shared Function DarkRed() As Color
        Return Color.FromArgb(165, 13, 28)
    End Function
    Public Shared Function PlumInk() As Color
        Return Color.FromArgb(44, 29, 40)
    End Function
End Class

''' <summary>
''' Immutable carrier for header painting: the Graphics, the item's interaction state and its left
''' or right alignment.
''' </summary>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
Friend NotInheritable Class HeaderPaintArgs
    Inherits EventArgs
    Private graphicsValue As System.Drawing.Graphics
    Private state As ItemState
    Private alignmentValue As LeftRightAlignment
    Public Sub New(drawGraphics As System.Drawing.Graphics, state As ItemState, alignment As LeftRightAlignment)
        graphicsValue = drawGraphics
        Me.state = state
        Me.alignmentValue = alignment
    End Sub
    Public Function GetGraphics() As System.Drawing.Graphics
        Return graphicsValue
    End Function
    Public Function GetState() As ItemState
        Return state
    End Function
    Public Function GetAlignment() As LeftRightAlignment
        Return alignmentValue
    End Function
End Class

''' <summary>
''' Standard application settings class; GetDefault returns one shared instance.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.14.0.0")>
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Synchronized wraps the instance so that reads and writes through the shared default are
    ''' serialized across threads.
    ''' </summary>
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

    Public Shared Function GetDefault() As Settings
        Return defaultInstance
    End Function
End Class

''' <summary>
''' Borderless themed window. PaintFrame draws the caption, icon, title, caption buttons and a
''' double outline, PaintArea repaints the client background, and LayoutCaption places the icon,
''' title and caption buttons that PaintFrame later reads from its args.
''' </summary>
Public Class ThemedForm
    Inherits ChromeForm
    Public Sub New()
        ' The frame is enabled in the constructor so PaintFrame and LayoutCaption take part from
        ' the start.
        SetFrameEnabled(True)
        BackColor = ThemeColors.NightBlack()
        ' The family name comes from a resource string id; the size is 9 points.
        Font = New Font(ResourceStrings.GetString(1790375378), 9.0F)
    End Sub
    ''' <summary>
    ''' Paints in back-to-front order: background, caption gradient, icon, title, button fills,
    ''' glyphs, and finally the border, so later steps overdraw earlier ones.
    ''' </summary>
    Public Overrides Sub PaintFrame(e As FlatPaintEventArgs)
        e.GetGraphics().Clear(ThemeColors.NightBlack())
        ' The caption band gets a 45-degree Midnight-to-NightBlack gradient over the cleared
        ' background.
        GradientPainter.FillGradientRectangle(e.GetGraphics(), e.GetCaptionBounds(), ThemeColors.Midnight(), ThemeColors.NightBlack(), 45.0F, True)
        If e.ShowsIcon() Then
            e.GetGraphics().DrawIcon(GetSmallIcon(), e.GetIconBounds())
        End If
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, e.GetTitleBounds(), ThemeColors.OffWhite(), e.GetTextFormat())
        ' ShowsMinMaxButtons governs the maximize and minimize boxes together, and ShowsControlBox
        ' governs the close box. Hover and pressed fills are painted before the glyphs so the
        ' glyphs stay on top.
        If e.ShowsMinMaxButtons() Then
            ' The hover or pressed fill is painted only while the box is enabled; when it is
            ' disabled, the glyph below is still drawn, but in NavyDark.
            If MaximizeBox Then
                Select Case e.GetMaximizeState()
                    Case ItemState.Pressed
                        e.GetGraphics().FillRectangle(BrushPalette.GetPressedBrush(), e.GetMaximizeBounds())
                    Case ItemState.Hover
                        e.GetGraphics().FillRectangle(BrushPalette.GetHighlightBrush(), e.GetMaximizeBounds())
                End Select
            End If
            Dim maximizeGlyph As CaptionGlyph = CaptionGlyph.Maximize
            ' A maximized window shows the Restore glyph in the same box, so the one button shows
            ' the action it will perform.
            If WindowState = FormWindowState.Maximized Then
                maximizeGlyph = CaptionGlyph.Restore
            End If
            Dim rectMaximize As Rectangle = e.GetMaximizeBounds()
            ' Shrinks the glyph area by 9 on each side; a 35 by 31 box from LayoutCaption leaves a
            ' 17 by 13 area for the glyph.
            rectMaximize.Inflate(-9, -9)
            If MaximizeBox Then
                IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectMaximize, maximizeGlyph, ThemeColors.OffWhite())
            Else
                IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectMaximize, maximizeGlyph, ThemeColors.NavyDark())
            End If
            If MinimizeBox Then
                Select Case e.GetMinimizeState()
                    Case ItemState.Pressed
                        e.GetGraphics().FillRectangle(BrushPalette.GetPressedBrush(), e.GetMinimizeBounds())
                    Case ItemState.Hover
                        e.GetGraphics().FillRectangle(BrushPalette.GetHighlightBrush(), e.GetMinimizeBounds())
                End Select
            End If
            Dim rectMinimize As Rectangle = e.GetMinimizeBounds()
            rectMinimize.Inflate(-9, -9)
            If MinimizeBox Then
                If e.GetMinimizeState() = ItemState.Normal Then
                    IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectMinimize, CaptionGlyph.Minimize, ThemeColors.OffWhite())
                Else
                    IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectMinimize, CaptionGlyph.Minimize, ThemeColors.OffWhite())
                End If
            Else
                IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectMinimize, CaptionGlyph.Minimize, ThemeColors.NavyDark())
            End If
        End If
        If e.ShowsControlBox() Then
            ' The close box uses its own pressed and hover brushes, separate from the ones used by
            ' the maximize and minimize boxes.
            Select Case e.GetCloseState()
                Case ItemState.Pressed
                    e.GetGraphics().FillRectangle(BrushPalette.GetClosePressedBrush(), e.GetCloseBounds())
                Case ItemState.Hover
                    e.GetGraphics().FillRectangle(BrushPalette.GetCloseHoverBrush(), e.GetCloseBounds())
            End Select
            Dim rectClose As Rectangle = e.GetCloseBounds()
            rectClose.Inflate(-9, -9)
            ' The glyph is OffWhite at rest and pure White while hovered or pressed.
            If e.GetCloseState() = ItemState.Normal Then
                IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectClose, CaptionGlyph.Close, ThemeColors.OffWhite())
            Else
                IconPainter.DrawCaptionGlyph(e.GetGraphics(), rectClose, CaptionGlyph.Close, ThemeColors.White())
            End If
        End If
        ' The outline is drawn only in the Normal state: an Ink rectangle on the outer pixel ring
        ' and a CharcoalDark one just inside it.
        If WindowState = FormWindowState.Normal Then
            Dim rect As New Rectangle(0, 0, Width, Height)
            Dim innerRect As Rectangle = rect
            innerRect.Inflate(-1, -1)
            ControlPaint.DrawBorder(e.GetGraphics(), rect, ThemeColors.Ink(), ButtonBorderStyle.Solid)
            ControlPaint.DrawBorder(e.GetGraphics(), innerRect, ThemeColors.CharcoalDark(), ButtonBorderStyle.Solid)
        End If
    End Sub
    ''' <summary>
    ''' Repaints the client background and the same two-ring outline that PaintFrame uses, so the
    ''' border stays continuous when only this area is redrawn.
    ''' </summary>
    Public Overrides Sub PaintArea(e As GroupPaintEventArgs)
        e.GetGraphics().Clear(ThemeColors.NightBlack())
        If WindowState = FormWindowState.Normal Then
            Dim outerRect As New Rectangle(0, 0, Width, Height)
            Dim innerRect As Rectangle = outerRect
            innerRect.Inflate(-1, -1)
            ControlPaint.DrawBorder(e.GetGraphics(), outerRect, ThemeColors.Ink(), ButtonBorderStyle.Solid)
            ControlPaint.DrawBorder(e.GetGraphics(), innerRect, ThemeColors.CharcoalDark(), ButtonBorderStyle.Solid)
        End If
    End Sub
    ''' <summary>
    ''' Adjusts the default caption layout: it pins the icon to the border corner, lifts the title
    ''' by the same amount, and stacks the three caption buttons from the right edge. Each result is
    ''' written back through the args setters.
    ''' </summary>
    Public Overrides Sub LayoutCaption(e As ItemLayoutEventArgs)
        ' For example, with IconBounds at (8, 6) and BorderWidth 1, dy is 5 and dx is 7. The icon
        ' moves to (1, 1) and the title moves up 5 pixels.
        Dim dy As Integer = e.IconBounds.Y - e.BorderWidth
        Dim dx As Integer = e.IconBounds.X - e.BorderWidth
        Dim rectIcon As Rectangle = e.IconBounds
        ' The icon rectangle is moved so that its top-left lands at (BorderWidth, BorderWidth).
        ' The text rectangle is then lifted by the same dy so the two stay aligned.
        rectIcon.Offset(-dx, -dy)
        Dim rectText As Rectangle = e.TextBounds
        rectText.Y = rectText.Y - dy
        Dim rectClose As Rectangle = e.CloseBounds
        rectClose.Width = 35
        rectClose.Height = e.CaptionBounds.Height + e.BorderWidth
        ' Both terms are the same value, so Y comes out as 0. With a caption height of 30 and a
        ' border of 1, the height is 31 and Y is 15 − 15 = 0.
        rectClose.Y = (e.CaptionBounds.Height + e.BorderWidth) \ 2 - rectClose.Height \ 2
        ' The close box is 35 wide and sits against the right edge, shifted by BorderWidth. Maximize
        ' and minimize each step one width further left. With Right = 800 and BorderWidth = 1, their
        ' X values are 766, 731 and 696.
        rectClose.X = e.CaptionBounds.Right - rectClose.Width + e.BorderWidth
        ' Maximize and minimize copy the close rectangle, so all three share its 35-pixel width,
        ' its height and its Y; only X differs.
        Dim rectMaximize As Rectangle = rectClose
        rectMaximize.X -= rectClose.Width
        Dim rectMinimize As Rectangle = rectMaximize
        rectMinimize.X -= rectMaximize.Width
        e.IconBounds(rectIcon)
        e.TextBounds(rectText)
        e.CloseBounds(rectClose)
        e.MaximizeBounds(rectMaximize)
        e.MinimizeBounds(rectMinimize)
    End Sub
End Class

''' <summary>
''' Draws glyphs from the embedded font, scaled to fit a given rectangle. Every public draw method
''' maps an enum value to a fixed character code and hands it to DrawCenteredChar.
''' </summary>
Friend NotInheritable Class IconPainter
    ''' <summary>
    ''' Shared by all callers and built once; the base font is never disposed, because each draw
    ''' scales a temporary copy.
    ''' </summary>
    Private Shared cachedFont As Font
    Private Shared Function GetGlyphFont() As Font
        If cachedFont Is Nothing Then
            ' The font bytes must be registered under the resource-string name before
            ' FindFontFamily can look that family up by the same name.
            FontLoader.RegisterFontBytes(ResourceStrings.GetString(1790375201), GlyphFontResources.GetGlyphFontBytes())
            cachedFont = New Font(FontLoader.FindFontFamily(ResourceStrings.GetString(1790375201)), 9.0F, FontStyle.Regular, GraphicsUnit.Point)
        End If
        Return cachedFont
    End Function
    Public Shared Sub DrawArrow(g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, direction As ArrowDirection, glyphColor As Color)
        ' Directions outside the four handled cases draw nothing.
        Select Case direction
            Case ArrowDirection.Up
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57354)
            Case ArrowDirection.Right
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57355)
            Case ArrowDirection.Down
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57356)
            Case ArrowDirection.Left
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57353)
        End Select
    End Sub
    ''' <summary>
    ''' Uses a second set of four character codes from the same font; the up/down arrow painter
    ''' below draws these.
    ''' </summary>
    Public Shared Sub DrawThinArrow(g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, direction As ArrowDirection, glyphColor As Color)
        Select Case direction
            Case ArrowDirection.Up
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57350)
            Case ArrowDirection.Right
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57351)
            Case ArrowDirection.Down
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57352)
            Case ArrowDirection.Left
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57349)
        End Select
    End Sub
    Public Shared Sub DrawCaptionGlyph(g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, glyph As CaptionGlyph, glyphColor As Color)
        Select Case glyph
            Case CaptionGlyph.Minimize
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57344)
            Case CaptionGlyph.Maximize
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57345)
            Case CaptionGlyph.Restore
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57346)
            Case CaptionGlyph.Close
                DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57347)
        End Select
    End Sub
    Public Shared Sub DrawDefaultGlyph(g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, glyphColor As Color)
        DrawCenteredChar(g, bounds, glyphColor, GetGlyphFont(), 57348)
    End Sub
    ''' <summary>
    ''' Fits one character inside bounds. It measures the character at the base size, takes the
    ''' smaller of the width and height ratios, and redraws at the base size times that ratio,
    ''' centered.
    ''' </summary>
    Public Shared Sub DrawCenteredChar(g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, glyphColor As Color, glyphFont As Font, charCode As Integer)
        ' An empty or negative box draws nothing; this also avoids measuring and building a font
        ' for a zero-sized target.
        If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
        Dim text As Char = Convert.ToChar(charCode)
        Dim textSize As Size = TextRenderer.MeasureText(CStr(text), glyphFont)
        Dim facW As Single = CSng(bounds.Width / textSize.Width)
        Dim facH As Single = CSng(bounds.Height / textSize.Height)
        ' For example, an 18 by 18 box and a 12 by 15 measurement at 9 points give ratios of 1.5
        ' and 1.2. The factor is 1.2, so the glyph is drawn at 10.8 points and fits the height
        ' exactly.
        Dim factor = Math.Min(facW, facH)
        Dim sizeInPoint = factor * glyphFont.SizeInPoints
        Dim scaledFont As New Font(glyphFont.FontFamily, sizeInPoint, glyphFont.Style, GraphicsUnit.Point)
        ' NoPadding makes the drawn extent match the measurement the scale was based on, and
        ' PreserveGraphicsTranslateTransform keeps any translation the caller applied to g.
        Dim flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding
        TextRenderer.DrawText(g, CStr(text), scaledFont, bounds, glyphColor, flags)
        ' The scaled font is built for each call and disposed right after drawing; only the base
        ' font is kept.
        scaledFont.Dispose()
    End Sub
End Class

''' <summary>
''' Thin wrappers that send fixed messages to a native window handle and return the raw result.
''' </summary>
Friend NotInheritable Class NativeWindowMessages
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function
    Public Shared Function GetFirstVisibleLine(handle As IntPtr) As Integer
        ' The message result is returned as an Integer, with both parameters zero.
        Return CInt(SendMessage(handle, 206, IntPtr.Zero, IntPtr.Zero))
    End Function
    Public Shared Sub ScrollLines(handle As IntPtr, lineCount As Integer)
        ' A zero line count sends nothing.
        If lineCount <> 0 Then
            ' The line count travels in lParam and is passed unchanged, positive or negative.
            SendMessage(handle, 182, IntPtr.Zero, New IntPtr(lineCount))
        End If
    End Sub
End Class

''' <summary>
''' Button painter with rounded corners: the state fill is clipped to a rounded path, then the
''' outline is stroked over it with the clip removed.
''' </summary>
Friend NotInheritable Class RoundedBorderPainter
    Inherits CustomFlatButtonBase
    Public Overrides Sub PaintButton(e As ComboButtonPaintArgs)
        e.Graphics.Clear(Me.BackColor)
        ' Width − 1 and Height − 1 keep the right and bottom strokes of the outline inside the
        ' control.
        Dim rect As Rectangle = New Rectangle(0, 0, Width - 1, Height - 1)
        Dim path As GraphicsPath = RoundedPathFactory.CreateRoundedPath(CType(rect, RectangleF), 2.0F, CornerFlags.All)
        ' The clip keeps the gradient fill and the image inside the 2-pixel rounded corners.
        e.Graphics.SetClip(path)
        If Enabled Then
            DrawEnabled(e)
        Else
            DrawDisabled(e)
        End If
        ' The clip is removed before the outline is stroked, so the antialiased pen is not cut off
        ' at the path edge.
        e.Graphics.ResetClip()
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        If Enabled Then
            e.Graphics.DrawPath(PenPalette.GetHighlightPen(), path)
        Else
            e.Graphics.DrawPath(PenPalette.GetInactivePen(), path)
        End If
        path.Dispose()
    End Sub
    Private Sub DrawEnabled(e As ComboButtonPaintArgs)
        ' Pressed, hover and rest each use a vertical gradient (90 degrees) between BlueAccent and
        ' another blue; rest reverses the order used on hover.
        Select Case e.State
            Case ItemState.Pressed
                GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.BrightBlue(), ThemeColors.BlueAccent(), 90.0F)
            Case ItemState.Hover
                GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.DeepBlue(), ThemeColors.BlueAccent(), 90.0F)
            Case Else
                GradientPainter.FillGradientRectangle(e.Graphics, ClientRectangle, ThemeColors.BlueAccent(), ThemeColors.DeepBlue(), 90.0F)
        End Select
        If Image IsNot Nothing Then
            e.Graphics.DrawImage(Image, e.ImageBounds)
        End If
        TextRenderer.DrawText(e.Graphics, Text, Font, e.TextBounds, ForeColor, e.TextFlags)
    End Sub
    Private Sub DrawDisabled(e As ComboButtonPaintArgs)
        ' Disabled buttons get a flat Midnight background instead of a gradient, with the image
        ' passed through GradientPainter.DrawImage and the text drawn in NeutralGray.
        e.Graphics.Clear(ThemeColors.Midnight())
        If Image IsNot Nothing Then
            GradientPainter.DrawImage(e.Graphics, Image, e.ImageBounds)
        End If
        TextRenderer.DrawText(e.Graphics, Text, Font, e.TextBounds, ThemeColors.NeutralGray(), e.TextFlags)
    End Sub
End Class

''' <summary>
''' Application message filter that lets the mouse wheel scroll a given scroll bar while the pointer
''' is over a container or over the scroll bar itself. The filter has to be added to the
''' application's message filters to take effect.
''' </summary>
Friend NotInheritable Class MouseWheelFilter
    Implements System.Windows.Forms.IMessageFilter
    Private ReadOnly containerControl As System.Windows.Forms.Control
    Private ReadOnly scrollBar As ScrollBarControl
    <DllImport("user32.dll", EntryPoint:="WindowFromPoint")>
    Private Shared Function WindowFromPoint(p As Point) As IntPtr
    End Function
    Public Sub New(container As System.Windows.Forms.Control, scrollControl As ScrollBarControl)
        containerControl = container
        Me.scrollBar = scrollControl
    End Sub
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' Every other message is passed on untouched, with False.
        If m.Msg <> 522 Then Return False
        ' The target is the window under the pointer's screen position, not the focused window, so
        ' scrolling follows the mouse.
        Dim handle As IntPtr = WindowFromPoint(PointFromLParam(m.LParam))
        If handle = IntPtr.Zero Then Return False
        Dim hoveredCtrl As System.Windows.Forms.Control = System.Windows.Forms.Control.FromChildHandle(handle)
        If hoveredCtrl Is Nothing Then Return False
        ' Both checks walk the hovered control's parent chain, so nested children of the container
        ' also count.
        If Not IsSubCtrl(containerControl, hoveredCtrl) AndAlso Not IsSubCtrl(scrollBar, hoveredCtrl) Then Return False
        If scrollBar.Visible AndAlso scrollBar.Enabled Then
            ' The signed high word is divided by 120 with integer division. A delta of −120 gives
            ' −1 step and raises Value; a partial delta below 120 gives 0 steps and changes
            ' nothing.
            Dim wheelSteps As Integer = SignedHighWord(m.WParam) \ 120
            If wheelSteps <> 0 Then
                Dim wheelLines As Integer = System.Windows.Forms.SystemInformation.MouseWheelScrollLines
                ' A value of −1 is the system's one-page-per-notch setting, so a page step is used
                ' instead, at least 1.
                If wheelLines = -1 Then
                    wheelLines = Math.Max(1, scrollBar.PageStep)
                ElseIf wheelLines <= 0 Then
                    wheelLines = 3
                End If
                ' A positive delta lowers Value. For example, wheelSteps = 2, wheelLines = 3 and
                ' SmallChange = 1 subtract 6. Math.Max keeps a zero SmallChange from cancelling
                ' the step.
                scrollBar.Value -= wheelSteps * wheelLines * Math.Max(1, scrollBar.SmallChange)
            End If
        End If
        ' Once the pointer is over the container or scroll bar, the message is swallowed even if
        ' the scroll bar is hidden, disabled or the step is 0, so the control under the pointer
        ' never sees the wheel.
        Return True
    End Function
    ''' <summary>
    ''' Walks upward from child through Parent links; it returns True when child is parent itself or
    ''' any of its ancestors is, and False at the top of the chain.
    ''' </summary>
    Private Shared Function IsSubCtrl(parent As System.Windows.Forms.Control, child As System.Windows.Forms.Control) As Boolean
        Dim current As System.Windows.Forms.Control = child
        Do While current IsNot Nothing
            If current Is parent Then
                Return True
            End If
            current = current.Parent
        Loop
        Return False
    End Function
    Private Shared Function SignedHighWord(n As IntPtr) As Integer
        ' Masks bits 16 to 31 and sign-extends them. A high word of 65416 exceeds 32767 and
        ' becomes 65416 − 65536 = −120.
        Dim hi As Integer = CInt((n.ToInt64() >> 16) And &HFFFFL)
        If hi > Short.MaxValue Then hi -= 65536
        Return hi
    End Function
    ''' <summary>
    ''' Unpacks two signed 16-bit coordinates from the low and high words. Negative values such as
    ''' 65526 become −10, so positions left of or above the primary screen stay correct.
    ''' </summary>
    Private Shared Function PointFromLParam(n As IntPtr) As Point
        Dim v As Long = n.ToInt64()
        Dim lo As Integer = CInt(v And &HFFFFL)
        If lo > Short.MaxValue Then lo -= 65536
        Dim hi As Integer = CInt((v >> 16) And &HFFFFL)
        If hi > Short.MaxValue Then hi -= 65536
        Return New Point(lo, hi)
    End Function
End Class

''' <summary>
''' Numeric up/down with dark colors and thin arrow glyphs. PaintArrowButtons draws the state fills
''' first and then the arrows over them; PaintBorder draws a rounded field with a focus-dependent
''' outline.
''' </summary>
Friend NotInheritable Class ArrowButtonPainter
    Inherits ThemedNumericUpDown
    Public Sub New()
        ForeColor = ThemeColors.SnowWhite()
        BackColor = ThemeColors.DeepNight()
        ' The padding is 4 pixels left and right and 3 pixels top and bottom.
        ItemPadding = New Padding(4, 3, 4, 3)
    End Sub
    Public Overrides Sub PaintArrowButtons(e As ArrowPaintArgs)
        e.GetGraphics().Clear(ThemeColors.DeepNight())
        ' Each arrow box gets its own hover or pressed fill; a box at rest keeps the cleared
        ' DeepNight background.
        Select Case e.GetUpState()
            Case ItemState.Pressed
                e.GetGraphics().FillRectangle(BrushPalette.GetPressedBrush(), e.GetUpBounds())
            Case ItemState.Hover
                e.GetGraphics().FillRectangle(BrushPalette.GetHighlightBrush(), e.GetUpBounds())
        End Select
        Select Case e.GetDownState()
            Case ItemState.Pressed
                e.GetGraphics().FillRectangle(BrushPalette.GetPressedBrush(), e.GetDownBounds())
            Case ItemState.Hover
                e.GetGraphics().FillRectangle(BrushPalette.GetHighlightBrush(), e.GetDownBounds())
        End Select
        If Enabled Then
            DrawEnabled(e)
        Else
            DrawDisabled(e)
        End If
    End Sub
    Private Sub DrawEnabled(e As ArrowPaintArgs)
        ' The arrow boxes are shrunk by 1 pixel on each side, so the glyph is scaled slightly
        ' smaller than its hover fill.
        Dim rectUp As Rectangle = e.GetUpBounds()
        rectUp.Inflate(-1, -1)
        Dim rectDown As Rectangle = e.GetDownBounds()
        rectDown.Inflate(-1, -1)
        IconPainter.DrawThinArrow(e.GetGraphics(), rectUp, ArrowDirection.Up, ForeColor)
        IconPainter.DrawThinArrow(e.GetGraphics(), rectDown, ArrowDirection.Down, ForeColor)
    End Sub
    Private Sub DrawDisabled(e As ArrowPaintArgs)
        Dim rectUp As Rectangle = e.GetUpBounds()
        rectUp.Inflate(-1, -1)
        Dim rectDown As Rectangle = e.GetDownBounds()
        rectDown.Inflate(-1, -1)
        ' Disabled arrows keep the same boxes but use NeutralGray instead of ForeColor.
        IconPainter.DrawThinArrow(e.GetGraphics(), rectUp, ArrowDirection.Up, ThemeColors.NeutralGray())
        IconPainter.DrawThinArrow(e.GetGraphics(), rectDown, ArrowDirection.Down, ThemeColors.NeutralGray())
    End Sub
    Public Overrides Sub PaintBorder(e As CustomPaintEventArgs)
        e.Graphics.Clear(Me.BackColor)
        Dim rect As Rectangle = New Rectangle(0, 0, Width - 1, Height - 1)
        ' The rounded path has a 1-pixel radius; it is filled with the field brush, then
        ' antialiased and stroked.
        Dim path As GraphicsPath = RoundedPathFactory.CreateRoundedPath(CType(rect, RectangleF), 1.0F, CornerFlags.All)
        e.Graphics.FillPath(BrushPalette.GetFieldBrush(), path)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' The focus pen marks the focused control; every other state uses the inactive pen.
        If Focused Then
            e.Graphics.DrawPath(PenPalette.GetFocusPen(), path)
        Else
            e.Graphics.DrawPath(PenPalette.GetInactivePen(), path)
        End If
        path.Dispose()
    End Sub
End Class

''' <summary>
''' Designer selection rules for this control: it can be moved and resized from its left and right
''' edges, but no top or bottom resize handle is offered.
''' </summary>
Friend NotInheritable Class ControlSelectionDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    Public Overrides ReadOnly Property SelectionRules As System.Windows.Forms.Design.SelectionRules
        Get
            Return System.Windows.Forms.Design.SelectionRules.Moveable Or System.Windows.Forms.Design.SelectionRules.LeftSizeable Or System.Windows.Forms.Design.SelectionRules.RightSizeable
        End Get
    End Property
End Class
