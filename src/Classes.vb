' Custom-drawn WinForms support code: a fixed color palette, abstract label and group-box bases
' that do layout and hand painting to a subclass, a flat owner-drawn combo box, a value-type key
' with field-wise equality and hashing, and two argument bundles for paint handlers. Each base
' class's sealed OnPaint works out rectangles and text flags, then calls its abstract DrawContent
' with one argument object, so subclasses only draw. LookupKey keeps Equals, the operators and
' GetHashCode over the same five fields in the same order, so keys that compare equal also hash
' equal.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Windows.Forms.Design

''' <summary>
''' Named colors as shared functions. Each call builds a new Color value from fixed RGB components,
''' so callers cannot change the shared palette.
''' </summary>
Friend NotInheritable Class Palette
    Public Shared Function SuccessGreen() As Color
        Return Color.FromArgb(99, 191, 105)
    End Function
    Public Shared Function SlateMid() As Color
        Return Color.FromArgb(66, 79, 90)
    End Function
    Public Shared Function SlateDark() As Color
        Return Color.FromArgb(52, 63, 72)
    End Function
    Public Shared Function SlateLight() As Color
        Return Color.FromArgb(94, 105, 114)
    End Function
    Public Shared Function GrayPale() As Color
        Return Color.FromArgb(242, 242, 242)
    End Function
    Public Shared Function GrayLight() As Color
        Return Color.FromArgb(193, 193, 193)
    End Function
    Public Shared Function GrayMid() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function White() As Color
        Return Color.FromArgb(255, 255, 255)
    End Function
    Public Shared Function WarmBlack() As Color
        Return Color.FromArgb(27, 19, 17)
    End Function
    Public Shared Function NearWhite() As Color
        Return Color.FromArgb(250, 250, 250)
    End Function
    Public Shared Function OffWhite() As Color
        Return Color.FromArgb(254, 254, 254)
    End Function
    Public Shared Function MaroonDarkest() As Color
        Return Color.FromArgb(33, 2, 5)
    End Function
    Public Shared Function RedBright() As Color
        Return Color.FromArgb(217, 15, 32)
    End Function
    Public Shared Function MaroonDark() As Color
        Return Color.FromArgb(141, 10, 21)
    End Function
    Public Shared Function RedVivid() As Color
        Return Color.FromArgb(255, 17, 37)
    End Function
    Public Shared Function MaroonShade() As Color
        Return Color.FromArgb(76, 5, 11)
    End Function
    Public Shared Function RedDeep() As Color
        Return Color.FromArgb(175, 1, 15)
    End Function
    Public Shared Function MaroonDeep() As Color
        Return Color.FromArgb(65, 5, 10)
    End Function
    ''' <summary>
    ''' Returns the same components as GrayMid, so the two compare equal as Color values.
    ''' </summary>
    Public Shared Function GrayNeutral() As Color
        Return Color.FromArgb(130, 130, 130)
    End Function
    Public Shared Function Charcoal() As Color
        Return Color.FromArgb(51, 51, 51)
    End Function
    Public Shared Function NearBlack() As Color
        Return Color.FromArgb(20, 20, 20)
    End Function
    Public Shared Function RedCoral() As Color
        Return Color.FromArgb(232, 17, 35)
    End Function
    Public Shared Function RedBrick() As Color
        Return Color.FromArgb(165, 13, 28)
    End Function
    Public Shared Function BrownDark() As Color
        Return Color.FromArgb(44, 33, 29)
    End Function
    Public Shared Function SkyBlue() As Color
        Return Color.FromArgb(130, 230, 255)
    End Function
End Class

''' <summary>
''' Abstract label that sets up painting and layout, then hands every paint to DrawContent.
''' Subclasses supply the drawing but cannot override OnPaint.
''' </summary>
Friend MustInherit Class FlatLabelBase
    Inherits Label
    ''' <summary>
    ''' Created in the constructor with this control. OnPaint uses it to turn size, image and
    ''' alignment into text flags and an image rectangle.
    ''' </summary>
    Private _binder As NativeBinder
    Private _border As BorderStyle
    Private _style As FlatStyle
    Private _highlighted As Boolean
    Public MustOverride Sub DrawContent(ByVal args As TextRenderArgs)
    Public Sub New()
        MyBase.UseCompatibleTextRendering = False
        _binder = New NativeBinder(Me)
        ' UserPaint and Opaque together mean the framework neither paints nor erases the
        ' background, so DrawContent must fill the whole client area on every call.
        ' OptimizedDoubleBuffer with AllPaintingInWmPaint makes that drawing go to an off-screen
        ' buffer first.
        Dim styles As ControlStyles = ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.OptimizedDoubleBuffer
        MyBase.SetStyle(styles, True)
    End Sub
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Border As BorderStyle
        Get
            Return _border
        End Get
        Set(ByVal value As BorderStyle)
            ' Only stores the value. Nothing here calls Invalidate, so a change shows on the next
            ' repaint.
            _border = value
        End Set
    End Property
    <Browsable(False)>
    <Bindable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Style As FlatStyle
        Get
            Return _style
        End Get
        Set(ByVal value As FlatStyle)
            _style = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    <Bindable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Highlighted As Boolean
        Get
            Return _highlighted
        End Get
        Set(ByVal Value As Boolean)
            ' Only stores the flag. The shown OnPaint passes ItemState.Normal and not this value,
            ' so a subclass must read Highlighted itself.
            _highlighted = Value
        End Set
    End Property
    ''' <summary>
    ''' Sealed so that layout always runs first. Text flags come from the size left after padding,
    ''' and the image rectangle is worked out only when an Image is set. Otherwise Rectangle.Empty
    ''' is passed. ClientRectangle is given as the full bounds, and the padded area as the content
    ''' bounds.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim rect As Rectangle = GetClientArea()
        Dim imageRect As Rectangle = Rectangle.Empty
        Dim flags As TextFormatFlags = _binder.MapTextFlags(Size - Padding.Size)
        If Not Image Is Nothing Then
            imageRect = _binder.MapImageLayout(Image, rect, _binder.MapAlignment(ImageAlign))
        End If
        DrawContent(New TextRenderArgs(e.Graphics, ItemState.Normal, ClientRectangle, imageRect, rect, flags))
    End Sub
    ''' <summary>
    ''' Client area minus padding, e.g. Width 100, Height 30 and Padding 3 on all sides give (3, 3,
    ''' 94, 24). If padding is wider than the control, the size goes negative.
    ''' </summary>
    Private Function GetClientArea() As Rectangle
        Return New Rectangle(Padding.Left, Padding.Top, Width - Padding.Left - Padding.Right, Height - Padding.Top - Padding.Bottom)
    End Function
End Class

''' <summary>
''' Designer selection rules: the control can be moved and resized from its left and right edges
''' only, so its height cannot be dragged in the designer.
''' </summary>
Friend NotInheritable Class SelectionRulesDesigner
    Inherits ControlDesigner
    Public Overrides ReadOnly Property SelectionRules As SelectionRules
        Get
            Return System.Windows.Forms.Design.SelectionRules.Moveable Or System.Windows.Forms.Design.SelectionRules.LeftSizeable Or System.Windows.Forms.Design.SelectionRules.RightSizeable
        End Get
    End Property
End Class

''' <summary>
''' Abstract group box with the same pattern as FlatLabelBase. The same style flags make DrawContent
''' responsible for every pixel. OnPaint measures the caption and the header strip and passes them
''' in a GroupBoxPaintEventArgs.
''' </summary>
Friend MustInherit Class FlatGroupBoxBase
    Inherits GroupBox
    Private _showBorder As Boolean
    Private _style As FlatStyle
    Public MustOverride Sub DrawContent(ByVal args As GroupBoxPaintEventArgs)
    Public Sub New()
        MyBase.UseCompatibleTextRendering = False
        Dim styles As ControlStyles = ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.OptimizedDoubleBuffer
        MyBase.SetStyle(styles, True)
    End Sub
    <Bindable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Property ShowBorder As Boolean
        Get
            Return _showBorder
        End Get
        Set(ByVal value As Boolean)
            _showBorder = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Style As FlatStyle
        Get
            Return _style
        End Get
        Set(ByVal value As FlatStyle)
            _style = value
        End Set
    End Property
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' Runs after MyBase.OnHandleCreated so the native handle exists when
        ' NativeMethods.SetWindowTheme is called on it. It runs again each time the handle is
        ' recreated.
        NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
    End Sub
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim flags As TextFormatFlags = GetTextFormatFlags()
        Dim textRect As Rectangle = MeasureTextBounds(e.Graphics, flags)
        Dim headerRect As Rectangle = GetHeaderBounds()
        ' GroupBoxPaintEventArgs takes the text rectangle before the header rectangle. Both are
        ' Rectangle, so swapping them would still compile.
        DrawContent(New GroupBoxPaintEventArgs(e.Graphics, flags, textRect, headerRect))
    End Sub
    ''' <summary>
    ''' WordBreak lets a long caption wrap. HidePrefix is added when keyboard cues are off, so a
    ''' mnemonic prefix is not underlined. For right-to-left layout, both reading order and right
    ''' alignment are set, and MeasureTextBounds checks the Right flag.
    ''' </summary>
    Private Function GetTextFormatFlags() As TextFormatFlags
        Dim flags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform
        If Not ShowKeyboardCues Then
            flags = flags Or TextFormatFlags.HidePrefix
        End If
        If RightToLeft = System.Windows.Forms.RightToLeft.Yes Then
            flags = flags Or TextFormatFlags.RightToLeft Or TextFormatFlags.Right
        End If
        Return flags
    End Function
    Private Function MeasureTextBounds(ByVal target As Graphics, ByVal flags As TextFormatFlags) As Rectangle
        ' Width 14 pixels less than the control caps how wide the measured caption may be. With
        ' WordBreak, longer text wraps within it.
        Dim bounds As New Rectangle(0, 0, Width - 14, Height)
        Dim proposedSize As Size = TextRenderer.MeasureText(target, Text, Font, bounds.Size, flags)
        bounds.Width = proposedSize.Width
        bounds.Height = proposedSize.Height
        ' Example: Width 200 and a caption measuring 80 wide give X = 200 - 80 - 7 + 1 = 114 when
        ' right-aligned, or X = 6 otherwise. Y stays 0 in both cases.
        If (flags And TextFormatFlags.Right) = TextFormatFlags.Right Then
            bounds.X = Width - bounds.Width - 7 + 1
        Else
            bounds.X += 6
        End If
        Return bounds
    End Function
    ''' <summary>
    ''' Full-width strip one font line tall at the top of the box, passed as the argument's Bounds.
    ''' </summary>
    Private Function GetHeaderBounds() As Rectangle
        Return New Rectangle(0, 0, Width, FontHeight)
    End Function
End Class

''' <summary>
''' Flat owner-drawn combo box. One Draw overload paints the closed control: body, drop arrow, text
''' and rounded border. The other paints each drop-down item.
''' </summary>
Friend NotInheritable Class FlatButton
    Inherits OwnerDrawComboBox
    Public Overrides Sub Draw(ByVal e As DrawTextArgs)
        e.GetGraphics().Clear(BackColor)
        ' The path uses Width - 1 and Height - 1 so the one-pixel outline stroked later stays
        ' inside the control.
        Dim borderPath As GraphicsPath = RoundedPathFactory.CreateRoundedPath(CType(New Rectangle(0, 0, Width - 1, Height - 1), RectangleF), 1.0F, CornerFlags.All)
        e.GetGraphics().SetClip(borderPath)
        If Enabled Then
            DrawEnabled(e)
        Else
            DrawDisabled(e)
        End If
        ' The clip is reset before the border is stroked, so the outline is not trimmed by the
        ' clip. Antialiasing is switched on only after the body is painted, and it stays set on
        ' this Graphics.
        e.GetGraphics().ResetClip()
        e.GetGraphics().SmoothingMode = SmoothingMode.AntiAlias
        If Focused Then
            e.GetGraphics().DrawPath(PenPalette.GetFocusPen(), borderPath)
        Else
            e.GetGraphics().DrawPath(PenPalette.GetInactivePen(), borderPath)
        End If
        ' Disposed at the end because the path was used first as the clip and then for the
        ' outline.
        borderPath.Dispose()
    End Sub
    Private Sub DrawEnabled(ByVal e As DrawTextArgs)
        e.GetGraphics().Clear(ThemeColors.DeepNight())
        ' Inflate(-3, -3) moves each edge in by 3, then X is put back to the button's left edge.
        ' For example, (80, 0, 20, 20) becomes (80, 3, 14, 14): the arrow box is 6 pixels narrower
        ' and shorter and starts at the button's left edge.
        Dim arrowRect As Rectangle = e.GetButtonBounds()
        arrowRect.Inflate(-3, -3)
        arrowRect.X = e.GetButtonBounds().X
        Dim textRect As Rectangle = e.GetSelectionBounds()
        ' Moving X by 5 and cutting the width by 10 leaves a 5-pixel margin on each side of the
        ' text.
        textRect.X += 5
        textRect.Width -= 10
        IconPainter.DrawThinArrow(e.GetGraphics(), arrowRect, ArrowDirection.Down, ForeColor)
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, textRect, ForeColor, e.GetFormatFlags())
    End Sub
    ''' <summary>
    ''' Same layout as DrawEnabled, but with a different background, and the arrow and text drawn in
    ''' NeutralGray.
    ''' </summary>
    Private Sub DrawDisabled(ByVal e As DrawTextArgs)
        e.GetGraphics().Clear(ThemeColors.NightBlack())
        Dim arrowRect As Rectangle = e.GetButtonBounds()
        arrowRect.Inflate(-3, -3)
        arrowRect.X = e.GetButtonBounds().X
        Dim textRect As Rectangle = e.GetSelectionBounds()
        textRect.X += 5
        textRect.Width -= 10
        IconPainter.DrawThinArrow(e.GetGraphics(), arrowRect, ArrowDirection.Down, ThemeColors.NeutralGray())
        TextRenderer.DrawText(e.GetGraphics(), Text, Font, textRect, ThemeColors.NeutralGray(), e.GetFormatFlags())
    End Sub
    ''' <summary>
    ''' Item drawing: selected items get the pressed brush and others the field brush. Text is drawn
    ''' in OffWhite either way.
    ''' </summary>
    Public Overrides Sub Draw(ByVal e As ComboItemDrawArgs)
        If e.IsSelected() Then
            e.Graphics().FillRectangle(BrushPalette.GetPressedBrush(), e.Bounds())
        Else
            e.Graphics().FillRectangle(BrushPalette.GetFieldBrush(), e.Bounds())
        End If
        TextRenderer.DrawText(e.Graphics(), e.Text(), Font, e.Bounds(), ThemeColors.OffWhite(), e.TextFlags())
    End Sub
End Class

''' <summary>
''' Mutable value type that holds a phase, a message and three optional progress numbers. It is a
''' Structure, so SetX calls change only the copy they are called on. GetHashCode reads every field,
''' so changing a key already stored in a hashed collection leaves it under its old hash.
''' </summary>
Public Structure LookupKey
    Implements IEquatable(Of LookupKey)
    Private _phase As UpdatePhase
    Private _message As String
    Private _percent As Integer?
    Private _bytesRead As Long?
    Private _totalBytes As Long?
    Public Sub New(ByVal phase As UpdatePhase, ByVal message As String, Optional ByVal percent As Integer? = Nothing, Optional ByVal bytesRead As Long? = Nothing, Optional ByVal totalBytes As Long? = Nothing)
        _phase = phase
        _message = message
        _percent = percent
        _bytesRead = bytesRead
        _totalBytes = totalBytes
    End Sub
    Public Function Phase() As UpdatePhase
        Return _phase
    End Function
    Public Sub SetPhase(ByVal value As UpdatePhase)
        _phase = value
    End Sub
    Public Function Message() As String
        Return _message
    End Function
    Public Sub SetMessage(ByVal value As String)
        _message = value
    End Sub
    Public Function Percent() As Integer?
        Return _percent
    End Function
    Public Sub SetPercent(ByVal value As Integer?)
        _percent = value
    End Sub
    Public Function BytesRead() As Long?
        Return _bytesRead
    End Function
    Public Sub SetBytesRead(ByVal value As Long?)
        _bytesRead = value
    End Sub
    Public Function TotalBytes() As Long?
        Return _totalBytes
    End Function
    Public Sub SetTotalBytes(ByVal value As Long?)
        _totalBytes = value
    End Sub
    Public Overrides Function ToString() As String
        ' The output opens with two resource strings, then the member text from PrintMembers, then
        ' a space (PrintMembers always returns True), then a closing brace.
        Dim builder As New StringBuilder(ResourceStrings.GetString(1790377949))
        builder.Append(ResourceStrings.GetString(1790377232))
        If PrintMembers(builder) Then
            builder.Append(" "c)
        End If
        builder.Append("}"c)
        Return builder.ToString()
    End Function
    ''' <summary>
    ''' Puts a resource-string label before each of the five values, in constructor order. A
    ''' nullable with no value prints as an empty string, and a Nothing message adds no text.
    ''' </summary>
    Private Function PrintMembers(ByVal builder As StringBuilder) As Boolean
        builder.Append(ResourceStrings.GetString(1790377974))
        builder.Append(Phase().ToString())
        builder.Append(ResourceStrings.GetString(1790377977))
        builder.Append(Message())
        builder.Append(ResourceStrings.GetString(1790377876))
        builder.Append(Percent().ToString())
        builder.Append(ResourceStrings.GetString(1790377859))
        builder.Append(BytesRead().ToString())
        builder.Append(ResourceStrings.GetString(1790377894))
        builder.Append(TotalBytes().ToString())
        Return True
    End Function
    Public Shared Operator <>(ByVal left As LookupKey, ByVal right As LookupKey) As Boolean
        ' Defined through = so the two operators cannot disagree.
        Return Not (left = right)
    End Operator
    Public Shared Operator =(ByVal left As LookupKey, ByVal right As LookupKey) As Boolean
        Return left.Equals(right)
    End Operator
    Public Overrides Function GetHashCode() As Integer
        ' Starts from the phase hash and folds in the other fields in the same order Equals
        ' compares them. A Nothing message and an empty nullable both hash to 0.
        Dim hash As Integer = EqualityComparer(Of UpdatePhase).Default.GetHashCode(_phase)
        hash = CombineHash(hash, EqualityComparer(Of String).Default.GetHashCode(_message))
        hash = CombineHash(hash, EqualityComparer(Of Integer?).Default.GetHashCode(_percent))
        hash = CombineHash(hash, EqualityComparer(Of Long?).Default.GetHashCode(_bytesRead))
        hash = CombineHash(hash, EqualityComparer(Of Long?).Default.GetHashCode(_totalBytes))
        Return hash
    End Function
    ''' <summary>
    ''' Multiplies in Long, so even the largest Integer inputs stay far below Long.MaxValue, and
    ''' VB's overflow checking never throws. The result is masked to the low 32 bits and mapped back
    ''' into the signed range. Example: hash 1 and value 0 give -1521134295, masked to 2773833001.
    ''' That is above Integer.MaxValue, so 4294967296 is subtracted, giving -1521134295.
    ''' </summary>
    Private Shared Function CombineHash(ByVal hash As Integer, ByVal value As Integer) As Integer
        Dim combined As Long = (CLng(hash) * -1521134295L + value) And &HFFFFFFFFL
        If combined > Integer.MaxValue Then
            combined -= &H100000000L
        End If
        Return CInt(combined)
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Nothing or any other type is never equal. A boxed LookupKey is unboxed and compared
        ' field by field.
        If Not TypeOf obj Is LookupKey Then
            Return False
        End If
        Return Equals(DirectCast(obj, LookupKey))
    End Function
    ''' <summary>
    ''' A key matches only when all five fields match. Two Nothing messages, or two empty nullable
    ''' values, count as equal. An empty value never equals one that has a value.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As LookupKey) As Boolean Implements IEquatable(Of LookupKey).Equals
        ' String comparison goes through String.Equals, so messages must match exactly, including
        ' case.
        If Not EqualityComparer(Of UpdatePhase).Default.Equals(_phase, other._phase) Then
            Return False
        End If
        If Not EqualityComparer(Of String).Default.Equals(_message, other._message) Then
            Return False
        End If
        If EqualityComparer(Of Integer?).Default.Equals(_percent, other._percent) AndAlso EqualityComparer(Of Long?).Default.Equals(_bytesRead, other._bytesRead) Then
            Return EqualityComparer(Of Long?).Default.Equals(_totalBytes, other._totalBytes)
        End If
        Return False
    End Function
    ''' <summary>
    ''' The out parameters follow the constructor order: phase, message, percent, bytes read,
    ''' total bytes.
    ''' </summary>
    Public Sub Deconstruct(ByRef phase As UpdatePhase, ByRef keyMessage As String, ByRef keyPercent As Integer?, ByRef keyBytesRead As Long?, ByRef keyTotalBytes As Long?)
        ' Me. is needed because the parameter named phase hides the Phase method inside this
        ' procedure.
        phase = Me.Phase()
        keyMessage = Me.Message()
        keyPercent = Me.Percent()
        keyBytesRead = Me.BytesRead()
        keyTotalBytes = Me.TotalBytes()
    End Sub
End Structure

''' <summary>
''' Bundle of one drawing surface, a state and several rectangles for a track-style paint handler.
''' The values are fixed at construction, and there are no setters.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class ButtonPaintEventArgs
    Inherits EventArgs
    Private _graphics As Graphics
    Private _state As ItemState
    Private _tickPositions As Integer()
    Private _channelBounds As Rectangle
    Private _thumbBounds As Rectangle
    Private _selectedBounds As Rectangle
    Public Sub New(ByVal target As Graphics, ByVal state As ItemState, ByVal tickPositions As Integer(), ByVal channelBounds As Rectangle, ByVal thumbBounds As Rectangle, ByVal selectedBounds As Rectangle)
        _graphics = target
        _state = state
        ' The array is stored as given, and TickPositions returns that same instance. Changes made
        ' to it by the caller or the handler are visible to both.
        _tickPositions = tickPositions
        _channelBounds = channelBounds
        _thumbBounds = thumbBounds
        _selectedBounds = selectedBounds
    End Sub
    Public Function Graphics() As Graphics
        Return _graphics
    End Function
    Public Function State() As ItemState
        Return _state
    End Function
    Public Function TickPositions() As Integer()
        Return _tickPositions
    End Function
    Public Function ChannelBounds() As Rectangle
        Return _channelBounds
    End Function
    Public Function ThumbBounds() As Rectangle
        Return _thumbBounds
    End Function
    Public Function SelectedBounds() As Rectangle
        Return _selectedBounds
    End Function
End Class

''' <summary>
''' Arguments FlatGroupBoxBase passes to DrawContent: Bounds is the header strip from
''' GetHeaderBounds, TextBounds is the measured caption, and Flags are the flags used to measure it,
''' which should also be used to draw it.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class GroupBoxPaintEventArgs
    Inherits EventArgs
    Private _graphics As Graphics
    Private _bounds As Rectangle
    Private _textBounds As Rectangle
    Private _flags As TextFormatFlags
    ''' <summary>
    ''' Parameter order is flags, text rectangle, then header rectangle. This does not match the
    ''' order of the fields below.
    ''' </summary>
    Public Sub New(ByVal target As Graphics, ByVal flags As TextFormatFlags, ByVal textBounds As Rectangle, ByVal bounds As Rectangle)
        _graphics = target
        _bounds = bounds
        _textBounds = textBounds
        _flags = flags
    End Sub
    Public Function Graphics() As Graphics
        Return _graphics
    End Function
    Public Function Bounds() As Rectangle
        Return _bounds
    End Function
    Public Function TextBounds() As Rectangle
        Return _textBounds
    End Function
    Public Function Flags() As TextFormatFlags
        Return _flags
    End Function
End Class
