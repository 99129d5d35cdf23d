#Region " Imports "

Imports System.ComponentModel

#End Region

''' <summary>
''' Provides an abstract class to store and manipulate properties associated to every tab item drawing and mouse status.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never), _
Bindable(False), _
Browsable(False)> _
Friend MustInherit Class TabItemBase

	''' <summary>
	''' Initializes a new instance of the <see cref="TabItemBase"/> class.
	''' </summary>
	Public Sub New()
	End Sub

	Private _tag As Object
	''' <summary>
	''' Gets or sets an object that contains data about the item.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> _
	Public Property Tag() As Object
		Get
			Return _tag
		End Get
		Set(ByVal value As Object)
			_tag = value
		End Set
	End Property

	Private _selected As Boolean
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> _
	Public Property Selected() As Boolean
		Get
			' An item that is not visible never reports itself selected, whatever the stored flag
			' holds.
			If Not (Me.Visible) Then Return False
			Return _selected
		End Get
		Set(ByVal value As Boolean)
			' Only a real change acts, so setting the same value again neither selects the item
			' nor repaints.
			If (_selected <> value) Then

				_selected = value
				' Turning the flag on makes this item the host's selected item; turning it off
				' only repaints.
				If (_selected) Then
					SelectInHost()
				End If

				InvalidateHost()
			End If
		End Set
	End Property

	Private _text As String
	''' <summary>
	''' Gets or sets the text associated with this item.
	''' </summary>
	<DefaultValue("")> _
	Public Property Text() As String
		Get
			' Never returns Nothing, so callers can measure or concatenate the text without a
			' check.
			If Not (_text Is Nothing) Then
				Return _text
			Else
				Return String.Empty
			End If
		End Get
		Set(ByVal value As String)
			_text = value
			PerformHostLayout()
		End Set
	End Property

	Private _font As Font
	''' <summary>Gets the font of the text displayed by the <see cref="TabItemBase"/></summary>
	''' <value>A <see cref="System.Drawing.Font"/> to apply to the text displayed by the <see cref="TabItemBase"/>.</value>
	Public Function ResolveFont() As Font
		' Resolution order is the item's own font, then the host's font, then the control default,
		' so the result is never Nothing.
		If Not (_font Is Nothing) Then
			Return _font
		Else

			' Take the font of the host control.
			Dim hostFont As Font = GetHostFont()
			If Not (hostFont Is Nothing) Then
				Return hostFont
			Else
				' Fallback font
				Return Control.DefaultFont
			End If

		End If
	End Function
	''' <summary>Sets the font of the text displayed by the <see cref="TabItemBase"/></summary>
	Public Sub SetFont(ByVal value As Font)
		_font = value
		PerformHostLayout()
	End Sub

	Private _visible As Boolean = True
	''' <summary>
	''' Gets or sets if this item is shown by the host control.
	''' </summary>
	<DefaultValue(True)> _
	Public Property Visible() As Boolean
		Get
			' With no host, or a disabled host, the item reports itself hidden even if the stored
			' flag is True.
			If Not (IsHostEnabled()) Then Return False
			Return _visible
		End Get
		Set(ByVal value As Boolean)
			_visible = value
			InvalidateHost()
		End Set
	End Property

	''' <summary>
	''' Gets the image displayed on the tab.
	''' </summary>
	<Browsable(False), _
	DefaultValue(DirectCast(Nothing, String)), _
	Category("Appearance")> _
	Public ReadOnly Property Image() As System.Drawing.Image
		Get
			Dim _imageList As ImageList = ResolveImageList()
			If Not (_imageList Is Nothing) Then
				If (_imageList.Images.Count > 0) Then

					' An index of 0 or more takes precedence over the key, and an index past the
					' end is clamped to the last image. With 3 images and index 5, image 2 is
					' used.
					If (_imageIndex > -1) Then
						Return _imageList.Images(Math.Min(_imageList.Images.Count - 1, _imageIndex))
					Else
						Return _imageList.Images(_imageKey)
					End If

				End If
			End If
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' Gets the image list for the tab.
	''' </summary>
	<DefaultValue(DirectCast(Nothing, String)), _
	Category("Appearance")> _
	Public ReadOnly Property ImageList() As ImageList
		Get
			Return ResolveImageList()
		End Get
	End Property

	Private _imageIndex As Integer = -1
	''' <summary>
	''' Gets or sets the index of the image that is displayed on the item.
	''' </summary>
	<Category("Appearance"), _
	Editor("System.Windows.Forms.Design.ImageIndexEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)), _
	TypeConverter(GetType(ImageIndexConverter)), DefaultValue(-1)> _
	Public Property ImageIndex() As Integer
		Get
			Dim _imageList As ImageList = ResolveImageList()
			' The clamp is applied on read only. The stored index is kept, so it takes effect
			' again if the list grows.
			If _imageIndex <> -1 Then
				If Not _imageList Is Nothing AndAlso _
				   _imageIndex >= _imageList.Images.Count Then
					Return _imageList.Images.Count - 1
				End If
			End If
			Return _imageIndex
		End Get
		Set(ByVal value As Integer)
			' -1 means "no index" and is the lowest value accepted.
			If value < -1 Then
				Throw New ArgumentOutOfRangeException(ResourceStrings.GetString(1790374969))
			End If
			' Index and key are mutually exclusive. Setting one clears the other, so the Image
			' getter knows which to use.
			_imageKey = String.Empty
			_imageIndex = value
			InvalidateHost()
		End Set
	End Property

	Private _imageKey As String = String.Empty
	''' <summary>Gets or sets the key for the image associated with this item.</summary>
	<Category("Appearance"), _
	Editor("System.Windows.Forms.Design.ImageIndexEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)), _
	TypeConverter(GetType(System.Windows.Forms.ImageKeyConverter))> _
	Public Property ImageKey() As String
		Get
			Return _imageKey
		End Get
		Set(ByVal value As String)
			_imageIndex = -1
			_imageKey = value
			InvalidateHost()
		End Set
	End Property

	Private _tabPage As TabPage
	<DefaultValue(DirectCast(Nothing, String)), Category("Behavior")> _
	Public Property TabPage() As TabPage
		Get
			Return _tabPage
		End Get
		Set(ByVal value As TabPage)
			' The handler must come off the old page first, or disposing that page later would
			' clear whatever page is assigned by then.
			If (_tabPage IsNot Nothing) Then
				RemoveHandler _tabPage.Disposed, New EventHandler(AddressOf OnTabPageDisposed)
			End If

			_tabPage = value

			If (value Is Nothing) Then
				Return
			End If

			' When the page is disposed, the item drops its reference to it.
			AddHandler value.Disposed, AddressOf OnTabPageDisposed
		End Set
	End Property

	Private _imageBounds As Rectangle
	Friend Function GetImageBounds() As Rectangle
		Return _imageBounds
	End Function
	Friend Sub SetImageBounds(ByVal value As Rectangle)
		_imageBounds = value
	End Sub

	Private _textBounds As Rectangle
	Friend Function GetTextBounds() As Rectangle
		Return _textBounds
	End Function
	Friend Sub SetTextBounds(ByVal value As Rectangle)
		_textBounds = value
	End Sub

	Private _contentBounds As Rectangle
	Friend Function GetContentBounds() As Rectangle
		Return _contentBounds
	End Function
	Friend Sub SetContentBounds(ByVal value As Rectangle)
		_contentBounds = value
	End Sub

	Private _pressed As Boolean
	Friend Function IsPressed() As Boolean
		Return _pressed
	End Function
	Friend Sub SetPressed(ByVal value As Boolean)
		_pressed = value
	End Sub

	Private _host As TabSelectorControl
	Friend Function GetHost() As TabSelectorControl
		Return _host
	End Function

	Private _attached As Boolean
	Friend Function IsAttached() As Boolean
		Return _attached
	End Function

	Private _checked As Boolean
	Friend Function IsChecked() As Boolean
		Return _checked
	End Function
	Friend Sub SetChecked(ByVal value As Boolean)
		_checked = value
	End Sub

	Private Sub OnTabPageDisposed(ByVal sender As Object, ByVal e As EventArgs)
		Me.TabPage = Nothing
	End Sub

	''' <summary>
	''' Attaches the <see cref="TabItemBase"/> to its host control.
	''' </summary>
	Friend Overridable Sub Attach(ByVal host As TabSelectorControl, ByVal attached As Boolean)
		' A layout pass runs after attaching, because font and image list resolve through the host
		' and may now differ.
		_host = host
		_attached = attached
		PerformHostLayout()
	End Sub

	''' <summary>
	''' Gets the default font from the host.
	''' </summary>
	''' <returns>The Font to apply.</returns>
	Private Function GetHostFont() As Font
		If Not (_host Is Nothing) Then
			Return _host.Font
		Else
			Return Nothing
		End If
	End Function
	''' <summary>
	''' Gets the ImageList from the host.
	''' </summary>
	''' <returns>The ImageList to apply.</returns>
	Private Function ResolveImageList() As ImageList
		If Not (_host Is Nothing) Then
			' Attached items draw from the host's Images and detached items from StateImages.
			If (_attached) Then
				Return _host.Images
			Else
				Return _host.StateImages
			End If
		Else
			Return Nothing
		End If
	End Function

	Private Function IsHostEnabled() As Boolean
		If Not (_host Is Nothing) Then Return _host.Enabled
		Return False
	End Function

	Private Function IsHostItemEnabled() As Boolean
		If Not (_host Is Nothing) Then
			If (_attached) Then
				If TypeOf _host Is MenuPainter Then
					Return DirectCast(_host, MenuPainter).ItemsEnabled
				End If
				Return True
			End If
			Return True
		End If
		Return True
	End Function

	Private Function IsFontCustomized() As Boolean
		' ResolveFont never returns Nothing, so Equals is safe here, and it returns False when
		' there is no host font.
		If ResolveFont().Equals(GetHostFont()) Then Return False
		If ResolveFont().Equals(Control.DefaultFont) Then Return False
		Return True
	End Function

	Private Function IsImageKeySet() As Boolean
		' A key counts as set only when the current list, if there is one, actually contains it.
		If String.IsNullOrEmpty(_imageKey) Then Return False
		Dim _imageList As ImageList = ResolveImageList()
		If Not (_imageList Is Nothing) Then
			If Not (_imageList.Images.ContainsKey(ImageKey)) Then Return False
		End If
		Return True
	End Function

	Public Overrides Function ToString() As String
		Dim _String As String = ResourceStrings.GetString(1790375894)
		_String &= Me.Text
		_String &= ResourceStrings.GetString(1790375896)
		Return _String
	End Function

	''' <summary>
	''' Invalidates the entire surface of the host.
	''' </summary>
	Protected Sub InvalidateHost()
		If Not (_host Is Nothing) Then
			_host.Invalidate()
		End If
	End Sub

	''' <summary>
	''' Forces the host control to reposition all its items.
	''' </summary>
	Protected Sub PerformHostLayout()
		If Not (_host Is Nothing) Then
			_host.PerformLayout()
		End If
	End Sub

	Protected Sub SelectInHost()
		If Not (_host Is Nothing) Then
			_host.SetSelectedItem(Me, True)
		End If
	End Sub

	Friend Function GetItemState() As ItemState
		If Not (IsHostItemEnabled()) Then
			Return ItemState.Normal
		End If
		' Checked and pressed look the same. Both map to Hover.
		If (_pressed OrElse _checked) Then
			Return ItemState.Hover
		End If
		Return ItemState.Normal
	End Function

	Public Sub [Select]()
		' This sets Selected to True, which on a change selects the item in the host.
		Me.Selected = True
	End Sub

End Class
