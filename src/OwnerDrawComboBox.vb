' Turns a ComboBox into an owner-drawn control whose subclasses only implement two Draw overloads.
' The closed box and the edit part of a list both go through PaintCombo, which builds DrawTextArgs
' with the state, the drop-down button and selection rectangles, the selected text and the text
' flags. List rows become ComboItemDrawArgs for the other overload. Two flags, hover and dropped,
' are set by mouse, drop-down and mouse-leave messages; each change invalidates the control, and
' GetComboState maps them to Pressed, Hover or Normal at paint time.
Imports DrawingGraphics = System.Drawing.Graphics
Imports System.ComponentModel

Friend MustInherit Class OwnerDrawComboBox
    Inherits ComboBox

    Private _buttonPainter As ButtonPainter
    Private _ownerFlatStyle As FlatStyle
    Private _ownerDropDownStyle As ComboBoxStyle
    Private _ownerDrawMode As DrawMode

    Public MustOverride Sub Draw(ByVal e As DrawTextArgs)
    Public MustOverride Sub Draw(ByVal e As ComboItemDrawArgs)

    Public Sub New()
        ' Set default property values.
        MyBase.DropDownStyle = ComboBoxStyle.DropDownList
        ' OwnerDrawVariable makes the base raise OnDrawItem for each list row. The styles set next
        ' route all painting to OnPaint and skip background erasing, so Draw must cover the whole
        ' control.
        MyBase.DrawMode = DrawMode.OwnerDrawVariable

        ' Set style.
        Me.SetStyle(ControlStyles.UserPaint Or _
                    ControlStyles.OptimizedDoubleBuffer Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.Opaque, True)
    End Sub

#Region "Hidden Properties"

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False)> _
    Public Property OwnerFlatStyle() As FlatStyle
        Get
            Return Me._ownerFlatStyle
        End Get

        Set(ByVal value As FlatStyle)
            Me._ownerFlatStyle = value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False)> _
    Public Property OwnerDropDownStyle() As ComboBoxStyle
        Get
            Return Me._ownerDropDownStyle
        End Get

        Set(ByVal value As ComboBoxStyle)
            Me._ownerDropDownStyle = value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False)> _
    Public Property OwnerDrawMode() As DrawMode
        Get
            Return Me._ownerDrawMode
        End Get

        Set(ByVal value As DrawMode)
            Me._ownerDrawMode = value
        End Set
    End Property

#End Region

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' SetWindowTheme needs a native window, so it runs here after the base has created the
        ' handle.
        NativeMethods.SetWindowTheme(Me.Handle, Nothing, String.Empty)
    End Sub

#Region "Painting Methods"

    ''' <summary>
    ''' Sealed so subclasses change appearance only through the Draw overloads.
    ''' </summary>
    Protected NotOverridable Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Me.PaintCombo(e.Graphics)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        ' The edit part of the box is painted like the closed combo.
        If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
            Me.PaintCombo(e.Graphics)
        Else
            Dim itemText As String = String.Empty
            Dim selected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)
            Dim textFormatFlags As TextFormatFlags = Me.GetTextFormatFlags

            ' Index is -1 when there is no item to draw, such as an empty list; the text then
            ' stays empty.
            If e.Index <> -1 Then
                itemText = Me.GetItemText(Me.Items(e.Index))
            End If

            ' Paint the item.
            Me.Draw( _
                New ComboItemDrawArgs( _
                    e.Graphics, _
                    e.Bounds, _
                    selected, _
                    e.Index, _
                    itemText, _
                    textFormatFlags))
        End If
    End Sub

    Private Sub PaintCombo(ByVal g As DrawingGraphics)
        ' The button is as wide as a scroll bar arrow and as tall as the control. Example: width
        ' 120 and arrow width 17 give a button at X 103 and a selection of (0, 0, 103, height).
        Dim buttonRectangle As Rectangle = Me.GetDropDownButtonRectangle
        Dim selectionRectangle As Rectangle = Me.GetSelectionRectangle
        Dim textFormatFlags As TextFormatFlags = Me.GetTextFormatFlags

        Dim comboState As ItemState = Me.GetComboState

        Me.Draw( _
            New DrawTextArgs( _
                g, _
                comboState, _
                buttonRectangle, _
                selectionRectangle, _
                Me.GetItemText(Me.SelectedItem), _
                textFormatFlags))
    End Sub

    Private Function GetDropDownButtonRectangle() As Rectangle
        ' The standard width of the scroll bar.
        Dim buttonWidth As Integer = SystemInformation.HorizontalScrollBarArrowWidth

        ' Right to left mirrors the layout: button on the left edge, selection to its right.
        If Me.RightToLeft = RightToLeft.Yes Then
            ' Top left.
            Return New Rectangle(0, 0, buttonWidth, Me.Height)
        Else
            ' Top right.
            Return New Rectangle((Me.Width - buttonWidth), 0, buttonWidth, Me.Height)
        End If
    End Function

    Private Function GetSelectionRectangle() As Rectangle
        Dim buttonRect As Rectangle = Me.GetDropDownButtonRectangle

        If Me.RightToLeft = RightToLeft.Yes Then
            Return New Rectangle(buttonRect.Width, 0, Me.Width - buttonRect.Width, Me.Height)
        Else
            Return New Rectangle(0, 0, Me.Width - buttonRect.Width, Me.Height)
        End If
    End Function

    Private Function GetTextFormatFlags() As TextFormatFlags
        ' With right to left the format flags are right to left so need to be swapped.
        Dim textFormatFlags As TextFormatFlags = _
            TextFormatFlags.NoPrefix Or _
            TextFormatFlags.VerticalCenter

        ' Right to left adds both reading order and right alignment to the base NoPrefix and
        ' VerticalCenter flags.
        If Me.RightToLeft = RightToLeft.Yes Then
            textFormatFlags = textFormatFlags Or _
                TextFormatFlags.RightToLeft Or _
                TextFormatFlags.Right
        End If

        Return textFormatFlags
    End Function

    ''' <summary>
    ''' Dropped wins over hover, so an open list always paints as pressed even with the cursor over
    ''' it.
    ''' </summary>
    Private Function GetComboState() As ItemState
        If Me._dropped Then
            Return ItemState.Pressed
        ElseIf Me._hover Then
            Return ItemState.Hover
        End If

        Return ItemState.Normal
    End Function

#End Region

#Region "Events"

    ''' <summary>
    ''' Cleared on mouse leave, on the leave messages in WndProc and when the list closes; drop-down
    ''' close recomputes it from the cursor.
    ''' </summary>
    Private _hover As Boolean
    ''' <summary>
    ''' Set on a left mouse press or when the list opens; cleared only in OnDropDownClosed.
    ''' </summary>
    Private _dropped As Boolean

    ''' <summary>
    ''' Focus changes only trigger a repaint; GetComboState itself does not read focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        Me.Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        Me.Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        Me._hover = True
        Me.Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        Me._hover = False
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Set before the base call, so the pressed look is already queued when the list opens. Only
        ' the left button opens it.
        If e.Button = MouseButtons.Left Then Me._dropped = True
        Me.Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Also covers lists opened without a left click, such as from the keyboard.
    ''' </summary>
    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        Me._dropped = True
        Me.Invalidate()
        MyBase.OnDropDown(e)
    End Sub

    Protected Overrides Sub OnDropDownClosed(ByVal e As EventArgs)
        ' The leave message goes straight to the base handler, so it does not reach this class's
        ' WndProc override; hover is instead set below from the cursor position.
        Me.SendMouseLeave()

        Me._dropped = False
        ' Example: when an item is picked with the cursor still over the control, hover stays True
        ' and the box paints as Hover, not Normal.
        Me._hover = Me.ClientRectangle.Contains(Me.PointToClient(Control.MousePosition))
        Me.Invalidate()

        MyBase.OnDropDownClosed(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' WM_NCMOUSELEAVE or WM_MOUSELEAVE.
        If m.Msg = 674 OrElse m.Msg = 675 Then
            ' Either message clears hover, whether it comes from Windows or from elsewhere.
            Me._hover = False
            Me.Invalidate()
        End If

        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Sends a mouse leave message so the hover state is reset.
    ''' </summary>
    Private Sub SendMouseLeave()
        ' Built with zero wParam and lParam and passed to MyBase.WndProc, bypassing the override
        ' above.
        Dim m As Message = Message.Create(Me.Handle, 675, IntPtr.Zero, IntPtr.Zero)
        MyBase.WndProc(m)
    End Sub

#End Region
End Class
