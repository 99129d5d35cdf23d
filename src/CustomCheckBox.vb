' Abstract owner-drawn check box that hands all painting to a subclass. The constructor turns on
' user painting, opaque double-buffered drawing and a fixed size. The mouse overrides keep a hover
' flag and a press flag, which GetItemState folds into one ItemState on each paint. OnPaint,
' sealed here, passes the Graphics, that state and a left or right alignment derived from Checked
' and RightToLeft to PaintContent inside a HeaderPaintArgs. SetBoundsCore pins the height to the
' larger of 18 and the font height, and the many hidden properties only store values for other
' code to read.
Imports System.ComponentModel

<Designer(GetType(ControlSelectionDesigner))>
Friend MustInherit Class CustomCheckBox
    Inherits CheckBox

    ''' <summary>
    ''' Set by OnMouseEnter and cleared by OnMouseLeave; GetItemState is its only reader.
    ''' </summary>
    Private isHovered As Boolean
    ''' <summary>
    ''' Set on mouse down and cleared on mouse up, so it stays set if the pointer leaves while a
    ''' button is held and the Pressed look lasts until release.
    ''' </summary>
    Private isPressed As Boolean

    ''' <summary>
    ''' Subclasses draw the whole control here; because Opaque is set no background is painted
    ''' beforehand, so the implementation must fill the client area itself.
    ''' </summary>
    Public MustOverride Sub PaintContent(ByVal args As HeaderPaintArgs)

    Sub New()
        MyBase.New()
        ' AutoSize is turned off so the size is not computed from the text; OnHandleCreated
        ' repeats this, and SetBoundsCore then decides the height.
        MyBase.AutoSize = False
        MyBase.UseCompatibleTextRendering = False
        ' UserPaint with Opaque leaves OnPaint as the only drawing and skips OnPaintBackground;
        ' AllPaintingInWmPaint and OptimizedDoubleBuffer route that drawing through one off-screen
        ' buffer, which avoids flicker.
        MyBase.SetStyle(ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' This property and every one below it down to ShowBorder only read and write a backing field,
    ''' with no repaint or other side effect; the attributes hide them from the property grid, data
    ''' binding and IntelliSense, and Hidden serialization keeps designer-set values out of
    ''' generated code.
    ''' </summary>
    Private _ButtonLook As Appearance
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property ButtonLook() As Appearance
        Get
            Return _ButtonLook
        End Get
        Set(ByVal value As Appearance)
            _ButtonLook = value
        End Set
    End Property

    Private _Highlight As Boolean
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Highlight() As Boolean
        Get
            Return _Highlight
        End Get
        Set(ByVal value As Boolean)
            _Highlight = value
        End Set
    End Property

    Private _FlatAppearanceConfig As FlatButtonAppearance
    <EditorBrowsable(EditorBrowsableState.Never), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FlatAppearanceConfig() As FlatButtonAppearance
        Get
            Return _FlatAppearanceConfig
        End Get
        Set(ByVal value As FlatButtonAppearance)
            _FlatAppearanceConfig = value
        End Set
    End Property

    Private _ButtonFlatStyle As FlatStyle
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property ButtonFlatStyle() As FlatStyle
        Get
            Return _ButtonFlatStyle
        End Get
        Set(ByVal value As FlatStyle)
            _ButtonFlatStyle = value
        End Set
    End Property

    Private _RightAlignCheck As Boolean
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property RightAlignCheck() As Boolean
        Get
            Return _RightAlignCheck
        End Get
        Set(ByVal value As Boolean)
            _RightAlignCheck = value
        End Set
    End Property

    Private _Caption As String
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    Private _ContentAlign As ContentAlignment
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property ContentAlign() As ContentAlignment
        Get
            Return _ContentAlign
        End Get
        Set(ByVal value As ContentAlignment)
            _ContentAlign = value
        End Set
    End Property

    Private _ImageRelation As TextImageRelation
    <EditorBrowsable(EditorBrowsableState.Never), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property ImageRelation() As TextImageRelation
        Get
            Return _ImageRelation
        End Get
        Set(ByVal value As TextImageRelation)
            _ImageRelation = value
        End Set
    End Property

    Private _CheckImage As Image
    <EditorBrowsable(EditorBrowsableState.Never), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property CheckImage() As Image
        Get
            Return _CheckImage
        End Get
        Set(ByVal value As Image)
            _CheckImage = value
        End Set
    End Property

    Private _InnerAlign As ContentAlignment
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property InnerAlign() As ContentAlignment
        Get
            Return _InnerAlign
        End Get
        Set(ByVal value As ContentAlignment)
            _InnerAlign = value
        End Set
    End Property

    Private _Spacing As Integer
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Spacing() As Integer
        Get
            Return _Spacing
        End Get
        Set(ByVal value As Integer)
            _Spacing = value
        End Set
    End Property

    Private _HintText As String
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property HintText() As String
        Get
            Return _HintText
        End Get
        Set(ByVal value As String)
            _HintText = value
        End Set
    End Property

    Private _IconList As ImageList
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property IconList() As ImageList
        Get
            Return _IconList
        End Get
        Set(ByVal value As ImageList)
            _IconList = value
        End Set
    End Property

    Private _BoxState As CheckState
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property BoxState() As CheckState
        Get
            Return _BoxState
        End Get
        Set(ByVal value As CheckState)
            _BoxState = value
        End Set
    End Property

    Private _HasFocusRing As Boolean
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property HasFocusRing() As Boolean
        Get
            Return _HasFocusRing
        End Get
        Set(ByVal value As Boolean)
            _HasFocusRing = value
        End Set
    End Property

    Private _BoxAlign As ContentAlignment
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property BoxAlign() As ContentAlignment
        Get
            Return _BoxAlign
        End Get
        Set(ByVal value As ContentAlignment)
            _BoxAlign = value
        End Set
    End Property

    Private _ShowBorder As Boolean
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property ShowBorder() As Boolean
        Get
            Return _ShowBorder
        End Get
        Set(ByVal value As Boolean)
            _ShowBorder = value
        End Set
    End Property

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' This runs after the base has created the window, so Handle is valid for the native call.
        NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
        ' AutoSize is cleared again once the handle exists, so the fixed-height rule in
        ' SetBoundsCore stays in force.
        MyBase.AutoSize = False
    End Sub

    ''' <summary>
    ''' Sealed so that every subclass draws through PaintContent; the state and the alignment are
    ''' recomputed on each paint from the current flags and Checked.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim state As ItemState = GetItemState()
        Dim alignment As LeftRightAlignment = GetCheckAlignment()
        PaintContent(New HeaderPaintArgs(e.Graphics, state, alignment))
    End Sub

    ''' <summary>
    ''' A checked box in left-to-right layout gives Right and an unchecked one gives Left;
    ''' RightToLeft.Yes swaps the two, so a checked box gives Left. Any RightToLeft value other than
    ''' Yes takes the left-to-right branch.
    ''' </summary>
    Private Function GetCheckAlignment() As LeftRightAlignment
        If RightToLeft = RightToLeft.Yes Then
            If MyBase.Checked Then
                Return LeftRightAlignment.Left
            End If
            Return LeftRightAlignment.Right
        End If
        If MyBase.Checked Then
            Return LeftRightAlignment.Right
        End If
        Return LeftRightAlignment.Left
    End Function

    ''' <summary>
    ''' Pressed outranks hover, so with both flags set the result is Pressed; after mouse up over
    ''' the control it falls back to Hover, and with neither flag set it is Normal.
    ''' </summary>
    Private Function GetItemState() As ItemState
        If isPressed Then
            Return ItemState.Pressed
        End If
        If isHovered Then
            Return ItemState.Hover
        End If
        Return ItemState.Normal
    End Function

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        ' The flag is updated before the base call so that event handlers, and any repaint the
        ' base requests, see the new state.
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

    ''' <summary>
    ''' Position and width pass through unchanged, but the requested height is replaced. A font
    ''' height of 13 gives a height of 18 and a font height of 24 gives 24, so no caller can make
    ''' the control shorter than 18 or than its font.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, width, Math.Max(18, MyBase.FontHeight), specified)
    End Sub

End Class
