' Turns a TabControl into a page switcher whose tab strip is shrunk to nearly nothing and whose
' whole surface is painted in the parent's background color. The constructor fixes the base
' layout: flat buttons, 1x1 fixed items, no padding and fully user-drawn painting. Pages take the
' parent's color when the handle is created and whenever a page is added later. Most public
' properties only store values in their own fields and leave the base control unchanged.
' SelectedTabIndex passes straight through to SelectedIndex.
Imports System.ComponentModel

Friend NotInheritable Class FlatTabControl
    Inherits TabControl

    Public Sub New()
        MyBase.New()
        Appearance = TabAppearance.FlatButtons
        Padding = Point.Empty
        ' A 1x1 item size with Fixed sizing keeps each tab header as small as the base control
        ' allows, so only the page area remains visible.
        ItemSize = New Size(1, 1)
        SizeMode = TabSizeMode.Fixed
        ' With UserPaint, Opaque and AllPaintingInWmPaint, no background erase happens and OnPaint
        ' alone decides what is drawn.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.Selectable, False)
    End Sub


#Region "Properties"
    ''' <summary>
    ''' Shadows the base DrawMode, so setting it through this type writes only _drawMode and the
    ''' base control keeps its own draw mode; the attributes hide it from the designer, IntelliSense
    ''' and data binding.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Shadows Property DrawMode As TabDrawMode
        Get
            Return _drawMode
        End Get
        Set(value As TabDrawMode)
            _drawMode = value
        End Set
    End Property
    Private _drawMode As TabDrawMode


    ''' <summary>
    ''' Only stored in _tabStyle; the base Appearance stays FlatButtons as set in the constructor.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property TabStyle As TabAppearance
        Get
            Return _tabStyle
        End Get
        Set(value As TabAppearance)
            _tabStyle = value
        End Set
    End Property
    Private _tabStyle As TabAppearance


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property HeaderAlignment As TabAlignment
        Get
            Return _headerAlignment
        End Get
        Set(value As TabAlignment)
            _headerAlignment = value
        End Set
    End Property
    Private _headerAlignment As TabAlignment


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Shadows Property HotTrack As Boolean
        Get
            Return _hotTrack
        End Get
        Set(value As Boolean)
            _hotTrack = value
        End Set
    End Property
    Private _hotTrack As Boolean


    ''' <summary>
    ''' Not copied to ItemSize, so the base item size stays 1x1 whatever is assigned here.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property TabItemSize As Size
        Get
            Return _tabItemSize
        End Get
        Set(value As Size)
            _tabItemSize = value
        End Set
    End Property
    Private _tabItemSize As Size


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property TabPadding As Point
        Get
            Return _tabPadding
        End Get
        Set(value As Point)
            _tabPadding = value
        End Set
    End Property
    Private _tabPadding As Point


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property AutoFit As Boolean
        Get
            Return _autoFit
        End Get
        Set(value As Boolean)
            _autoFit = value
        End Set
    End Property
    Private _autoFit As Boolean


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Bindable(False)>
    <Browsable(False)>
    Public Property TabSizing As TabSizeMode
        Get
            Return _tabSizing
        End Get
        Set(value As TabSizeMode)
            _tabSizing = value
        End Set
    End Property
    Private _tabSizing As TabSizeMode


    ''' <summary>
    ''' Reads and writes MyBase.SelectedIndex directly, so it follows the same range rules and
    ''' change events as SelectedIndex; Hidden serialization keeps the designer from writing it out.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Category("Behavior")>
    Public Property SelectedTabIndex As Integer
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(value As Integer)
            MyBase.SelectedIndex = value
        End Set
    End Property
#End Region

#Region "Handle Paints and Visual Functionality"
    Protected Overrides Sub OnHandleCreated(e As EventArgs)

        ' Runs before the base handle creation and uses the parent's color at that moment; later
        ' changes to the parent's BackColor are not pushed to the pages by this class.
        For Each page As TabPage In TabPages
            page.BackColor = GetTabParentBackColor()
        Next
        MyBase.OnHandleCreated(e)
    End Sub
    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        ' Covers pages added after the handle exists, which the loop in OnHandleCreated would not
        ' reach.
        If (TypeOf (e.Control) Is TabPage) Then
            e.Control.BackColor = GetTabParentBackColor()
        End If
        MyBase.OnControlAdded(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        With e
            ' Only clears to the parent's color and never calls MyBase.OnPaint, so handlers
            ' attached to the Paint event are not raised.
            .Graphics.Clear(GetTabParentBackColor())
        End With
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)

        ' This message gets a zero result and never reaches the base window procedure; every other
        ' message is passed on unchanged.
        If m.Msg = &H1328 Then
            m.Result = IntPtr.Zero
            Return
        End If

        MyBase.WndProc(m)
    End Sub


#Region "Helper functions"
    Private Function GetTabParentBackColor() As Color
        ' Without a parent, for example before the control is placed on a form, the default
        ' control background color is used.
        If (Parent IsNot Nothing) Then
            Return Parent.BackColor
        Else
            Return DefaultBackColor
        End If
    End Function
#End Region

#End Region

End Class
