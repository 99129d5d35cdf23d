''' <summary>
''' Provides a custom designer for text box based controls.
''' </summary>
Friend NotInheritable Class TextBoxControlDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    ''' <summary>
    ''' Design-time behaviour covering resize handles, a baseline snap line, a lazily built action
    ''' list and property shadowing. SelectionRules grants all four resize edges and drops top and
    ''' bottom only when the property read into multiline is false and the one read into autoSize is
    ''' true. PreFilterProperties re-creates two named descriptors against this designer type, so
    ''' the property grid resolves them on the designer rather than on the control.
    ''' InitializeNewComponent blanks a text property on newly added components.
    ''' </summary>
    Private m_actionLists As System.ComponentModel.Design.DesignerActionListCollection

    ''' <summary>
    ''' The base rules are widened with all four sizeable edges before the checks run. With
    ''' multiline False and autoSize True only Left and Right stay sizeable; if multiline is True or
    ''' its descriptor is missing, all four remain.
    ''' </summary>
    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Dim rules As System.Windows.Forms.Design.SelectionRules = MyBase.SelectionRules
            rules = rules Or System.Windows.Forms.Design.SelectionRules.TopSizeable Or System.Windows.Forms.Design.SelectionRules.BottomSizeable Or System.Windows.Forms.Design.SelectionRules.LeftSizeable Or System.Windows.Forms.Design.SelectionRules.RightSizeable

            ' Get the property descriptors.
            Dim multiline As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me.Component)(ResourceStrings.GetString(1790374992))
            If multiline IsNot Nothing Then
                If Not CBool(multiline.GetValue(Me.Component)) Then
                    Dim autoSize As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me.Component)(ResourceStrings.GetString(1790375098))
                    If autoSize IsNot Nothing AndAlso CBool(autoSize.GetValue(Me.Component)) Then
                        rules = rules And Not (System.Windows.Forms.Design.SelectionRules.TopSizeable Or System.Windows.Forms.Design.SelectionRules.BottomSizeable)
                    End If
                End If
            End If
            Return rules
        End Get
    End Property

    Public Overrides ReadOnly Property SnapLines() As IList
        Get
            Dim lines As ArrayList = CType(MyBase.SnapLines, ArrayList)
            Dim offset As Integer
            ' The baseline sits one font ascent below the top of the client area.
            offset = Control.ClientRectangle.Y + CInt(Control.Font.GetHeight() * Control.Font.FontFamily.GetCellAscent(Control.Font.Style) / Control.Font.FontFamily.GetLineSpacing(Control.Font.Style))

            ' With ClientRectangle.Y at 0, a font height of 16, a cell ascent of 1600 and a line
            ' spacing of 2000, the offset is 16*1600/2000 = 12.8, which CInt rounds to 13.
            lines.Add(New System.Windows.Forms.Design.Behavior.SnapLine(System.Windows.Forms.Design.Behavior.SnapLineType.Baseline, offset, System.Windows.Forms.Design.Behavior.SnapLinePriority.Medium))
            Return lines
        End Get
    End Property

    Private Function TextBase_Text() As String
        Return Me.Control.Text
    End Function

    Private Sub TextBase_Text(ByVal value As String)
        Me.Control.Text = value
        ' The caret is moved to the start and any selection is cleared after the text changes.
        CType(Me.Control, System.Windows.Forms.TextBoxBase).[Select](0, 0)
    End Sub

    Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
        Get
            ' Built on first read and then reused, so each designer creates only one
            ' MultilineActionList.
            If m_actionLists Is Nothing Then
                m_actionLists = New System.ComponentModel.Design.DesignerActionListCollection()
                m_actionLists.Add(New MultilineActionList(Me))
            End If

            Return m_actionLists
        End Get
    End Property

    Private Function TextBase_PasswordChar() As Char
        Dim textBox As System.Windows.Forms.TextBox = CType(Control, System.Windows.Forms.TextBox)

        ' While UseSystemPasswordChar is on, PasswordChar reports the system character instead of
        ' the assigned one, so the flag is cleared briefly to read the assigned value and then
        ' restored.
        If textBox.UseSystemPasswordChar Then
            textBox.UseSystemPasswordChar = False
            Dim passwordChar As Char = textBox.PasswordChar
            textBox.UseSystemPasswordChar = True

            Return passwordChar
        Else
            Return textBox.PasswordChar
        End If
    End Function

    Private Sub TextBase_PasswordChar(ByVal value As Char)
        CType(Me.Control, System.Windows.Forms.TextBox).PasswordChar = value
    End Sub

    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As IDictionary)
        MyBase.InitializeNewComponent(defaultValues)

        Dim textProp As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me.Component)(ResourceStrings.GetString(1790375085))

        If textProp IsNot Nothing Then
            Dim propType As Type = textProp.PropertyType
            ' Only a writable, browsable String property is blanked; a missing descriptor or any
            ' other type leaves the base defaults in place.
            If propType Is GetType(String) AndAlso Not textProp.IsReadOnly AndAlso textProp.IsBrowsable Then
                textProp.SetValue(Me.Component, String.Empty)
            End If
        End If
    End Sub

    Private Sub TextBase_Reset()
        Me.Control.Text = String.Empty
    End Sub

    Private Function TextBase_ShouldSerializeText() As Boolean
        ' The descriptor comes from the TextBoxBase type rather than from the component instance,
        ' so the replacement made in PreFilterProperties is not the one consulted.
        Dim prop As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(GetType(TextBoxBase))(ResourceStrings.GetString(1790375085))
        Return prop.ShouldSerializeValue(Me.Component)
    End Function

    Protected Overrides Sub PreFilterProperties(ByVal properties As IDictionary)
        MyBase.PreFilterProperties(properties)

        Dim shadowProperties() As String = {ResourceStrings.GetString(1790375085), ResourceStrings.GetString(1790375011)}
        For i As Integer = 0 To shadowProperties.Length - 1
            Dim oldPropertyDescriptor As System.ComponentModel.PropertyDescriptor = CType(properties(shadowProperties(i)), System.ComponentModel.PropertyDescriptor)

            ' Names without an entry are skipped; the empty attribute array keeps the old
            ' descriptor's attributes on the replacement.
            If oldPropertyDescriptor IsNot Nothing Then
                properties(shadowProperties(i)) = System.ComponentModel.TypeDescriptor.CreateProperty(GetType(TextBoxControlDesigner), oldPropertyDescriptor, New Attribute() {})
            End If
        Next
    End Sub
End Class
