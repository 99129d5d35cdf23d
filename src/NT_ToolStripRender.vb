' Holds a text-drawing request in TextRenderEventArgs and implements a horizontal menu strip that
' leaves all drawing to subclass hooks. A change to the padding properties calls PerformLayout.
' OnLayout then runs UpdateLayout, which stores each item's content, image, text and arrow bounds
' on the item, and then invalidates. OnPaint and mouse hit testing both read those stored bounds,
' so they depend on a prior layout pass. For an item with children, a click opens a drop-down menu
' that is cached on the item and rebuilt on each open. A click in that menu is mapped back to a
' child by its position.
Imports System.ComponentModel

#Region "TextRenderEventArgs"

''' <summary>
''' Immutable bundle of a graphics surface, bounds, flags, fonts and text. Values are set once in
''' the constructor and exposed only through getters.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class TextRenderEventArgs
	Inherits EventArgs

	''' <summary>
	''' Stores every argument as given, without validation, so null fonts or text are kept as they
	''' are.
	''' </summary>
	Public Sub New(graphics As Graphics, bounds As Rectangle, imageBounds As Rectangle, textBounds As Rectangle, checkBounds As Rectangle, textFlags As TextFormatFlags, measureFlags As TextFormatFlags, font As Font, shortcutFont As Font, text As String)
		Me.graphicsValue = graphics
		Me.boundsValue = bounds
		Me.imageBoundsValue = imageBounds
		Me.textBoundsValue = textBounds
		Me.checkBoundsValue = checkBounds

		Me.textFlagsValue = textFlags
		Me.measureFlagsValue = measureFlags
		Me.fontValue = font
		Me.shortcutFontValue = shortcutFont
		Me.textValue = text
	End Sub

	Public Function GetGraphics() As Graphics
		Return Me.graphicsValue
	End Function

	Public Function GetBounds() As Rectangle
		Return Me.boundsValue
	End Function

	Public Function GetImageBounds() As Rectangle
		Return Me.imageBoundsValue
	End Function

	Public Function GetTextBounds() As Rectangle
		Return Me.textBoundsValue
	End Function

	Public Function GetCheckBounds() As Rectangle
		Return Me.checkBoundsValue
	End Function

	Public Function GetTextFlags() As TextFormatFlags
		Return Me.textFlagsValue
	End Function

	Public Function GetMeasureFlags() As TextFormatFlags
		Return Me.measureFlagsValue
	End Function

	Public Function GetFont() As Font
		Return Me.fontValue
	End Function

	Public Function GetShortcutFont() As Font
		Return Me.shortcutFontValue
	End Function

	Public Function GetText() As String
		Return Me.textValue
	End Function

#Region "Privates"

	Private graphicsValue As Graphics
	Private boundsValue, imageBoundsValue, textBoundsValue, checkBoundsValue As Rectangle
	Private textFlagsValue, measureFlagsValue As TextFormatFlags
	Private fontValue, shortcutFontValue As Font
	Private textValue As String

#End Region
End Class

#End Region

''' <summary>
''' Owns layout, hit testing, hover state and drop-down menus for the items supplied by the base
''' class. Subclasses supply all drawing through the MustOverride hooks.
''' </summary>
Friend MustInherit Class CustomMenuStripBase
	Inherits TabSelectorControl

#Region "Privates"

	Private _itemPadding As Padding
	Private _dropDownItemPadding As Padding
	Private textFlags As TextFormatFlags
	Private _dropDownOffset As Point

#End Region

	''' <summary>
	''' PaintBackground, PaintBorder and PaintItem also paint the drop-down menus through the render
	''' handlers that OpenDropDown registers.
	''' </summary>
	Public MustOverride Sub PaintBackground(e As ToolStripRenderEventArgs)
	Public MustOverride Sub PaintBorder(e As ToolStripRenderEventArgs)
	Public MustOverride Sub PaintGrip(e As ToolStripRenderEventArgs)
	Public MustOverride Sub PaintItemImage(e As ToolStripItemImageRenderEventArgs)
	Public MustOverride Sub PaintItemText(e As ToolStripItemTextRenderEventArgs)
	Public MustOverride Sub PaintItem(e As ToolStripItemRenderEventArgs)
	Public MustOverride Sub PaintContent(e As PaintEventArgs)
	Public MustOverride Sub PaintOverlay(e As PaintEventArgs)
	Public MustOverride Sub PaintMenuItem(e As ItemPaintArgs)

	''' <summary>
	''' These defaults must match the values compared in the ShouldSerialize functions.
	''' </summary>
	Public Sub New()
		textFlags = TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
		_itemPadding = New Padding(7, 7, 7, 7)
		_dropDownItemPadding = New Padding(2, 2, 2, 2)
		_dropDownOffset = New Point(-1, 0)
	End Sub

#Region "Properties"

	''' <summary>
	''' The setter does not relayout, because the offset is read only when a drop-down opens.
	''' </summary>
	<Category("Layout")>
	Public Property DropDownOffset() As Point
		Get
			Return Me._dropDownOffset
		End Get
		Set(value As Point)
			Me._dropDownOffset = value
		End Set
	End Property

	<Category("Layout")>
	Public Property ItemPadding() As Padding
		Get
			Return Me._itemPadding
		End Get
		Set(value As Padding)
			' PerformLayout leads to OnLayout, which recomputes every item's bounds and repaints.
			_itemPadding = value
			MyBase.PerformLayout()
		End Set
	End Property

	<Category("Layout")>
	Public Property DropDownItemPadding() As Padding
		Get
			Return Me._dropDownItemPadding
		End Get
		Set(value As Padding)
			_dropDownItemPadding = value
			MyBase.PerformLayout()
		End Set
	End Property

#End Region

#Region "Implementation"

#Region "Common"

	''' <summary>
	''' NotOverridable fixes the paint order: content first, then each item, then the overlay on
	''' top.
	''' </summary>
	Protected NotOverridable Overrides Sub OnPaint(e As PaintEventArgs)
		PaintContent(e)
		DrawAllNTBoxes(e.Graphics)
		PaintOverlay(e)
	End Sub

	Private Sub DrawAllNTBoxes(g As Graphics)
		For Each box As ConfigurableItem In MyBase.Items
			Dim state As ItemState = box.GetItemState()

			' The bounds come from the last UpdateLayout pass.
			Dim args As New ItemPaintArgs(g, state, box, box.GetContentBounds(), box.GetImageBounds(), box.GetArrowBounds(), box.GetTextBounds(), textFlags)

			' Draw
			PaintMenuItem(args)
		Next box
	End Sub

	''' <summary>
	''' The base layout runs first, then item bounds are recomputed, then a repaint is queued.
	''' </summary>
	Protected Overrides Sub OnLayout(e As LayoutEventArgs)
		MyBase.OnLayout(e)

		' Calculate layout
		UpdateLayout()

		' Repaint
		Invalidate()
	End Sub

	''' <summary>
	''' Places items left to right. For example, take text measuring 40x15 with no image,
	''' HasDropDown set, padding 7 on all sides and Height 30. Then totalWidth is 40+0+14=54 and the
	''' area is 68 wide. paddingBounds is (x+7, 7, 54, 16). The check area is at (x+47, 8), and the
	''' text is at (x+7, 8). The next item starts at x+68.
	''' </summary>
	Private Sub UpdateLayout()
		' Size of the area reserved for the drop-down check mark.
		Dim noIconSize As New Size(14, 14)
		Dim x As Integer = 0

		For Each box As ConfigurableItem In MyBase.Items
			' Imagesize
			Dim imgSize As Size = Size.Empty

			' Textsize
			Dim textSize As Size = TextRenderer.MeasureText(box.Text, box.ResolveFont())

			Dim checkWidth As Integer = 0
			' When box.HasDropDown is set, a 14-pixel check area is reserved. Such items open a drop-down
			' on click.
			If box.HasDropDown Then
				checkWidth = noIconSize.Width
			End If

			If box.Image IsNot Nothing Then
				imgSize = box.Image.Size
			End If

			Dim totalWidth As Integer = textSize.Width + imgSize.Width + checkWidth

			' Calculate bounds
			Dim scrollControlArea As New Rectangle(x, 0, totalWidth + Me.ItemPadding.Right + Me.ItemPadding.Left, Height)
			Dim paddingBounds As New Rectangle(scrollControlArea.X + Me.ItemPadding.Left, Me.ItemPadding.Top, scrollControlArea.Width - Me.ItemPadding.Left - Me.ItemPadding.Right, scrollControlArea.Height - Me.ItemPadding.Top - Me.ItemPadding.Bottom)

			Dim iconBound As Rectangle = Rectangle.Empty, checkBound As Rectangle = Rectangle.Empty
			Dim textXoffset As Integer = 0

			' Icon
			If box.Image IsNot Nothing Then
				' The icon is centered vertically within the padded area.
				iconBound = New Rectangle(paddingBounds.X, paddingBounds.Y + paddingBounds.Height \ 2 - imgSize.Height \ 2, imgSize.Width, imgSize.Height)
				' The text starts 5 pixels after the icon. Without an image this stays 0, so the
				' Math.Max below places the text at the padded left edge.
				textXoffset = iconBound.Right + 5
			End If

			' CheckMark
			If box.HasDropDown Then
				' The check area is right-aligned and vertically centered in the padded area.
				checkBound = New Rectangle(paddingBounds.Right - noIconSize.Width, paddingBounds.Y + paddingBounds.Height \ 2 - noIconSize.Height \ 2, noIconSize.Width, noIconSize.Height)
			End If

			' Text
			Dim txtX As Integer = Math.Max(textXoffset, paddingBounds.X)
			Dim textBound As New Rectangle(txtX, paddingBounds.Y + paddingBounds.Height \ 2 - textSize.Height \ 2, textSize.Width, textSize.Height)

			' Set data
			box.SetContentBounds(scrollControlArea)
			box.SetTextBounds(textBound)
			box.SetArrowBounds(checkBound)
			box.SetImageBounds(iconBound)

			' Items are packed edge to edge with no gap.
			x += scrollControlArea.Width
		Next box
	End Sub

	Protected Overrides Sub OnMouseLeave(e As EventArgs)
		' Clears the hover once the cursor leaves the control.
		MyBase.SetHoveredItem(Nothing)
	End Sub

	Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
		' Hidden items still take up layout space, so a hidden item under the cursor clears the
		' hover instead of letting another item take it.
		Dim box As ConfigurableItem = BoxContainingPoint(e.Location)

		If box Is Nothing OrElse Not box.Visible Then
			MyBase.SetHoveredItem(Nothing)
			Return
		End If

		MyBase.SetHoveredItem(box)
	End Sub

	Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
		Dim box As ConfigurableItem = BoxContainingPoint(e.Location)

		If box Is Nothing Then
			Return
		End If
		If Not box.Visible Then
			Return
		End If

		If box.HasDropDown Then
			' If type is menu, toggle it
			OpenDropDown(box)
		Else
			box.Active = True
		End If
	End Sub

#End Region

#Region "Helper methods"

	''' <summary>
	''' Returns the first item in Items order whose stored content area holds the point. Layout
	''' makes these areas adjacent rather than overlapping.
	''' </summary>
	Private Function BoxContainingPoint(location As Point) As ConfigurableItem
		For Each box As ConfigurableItem In MyBase.Items
			If box.GetContentBounds().Contains(location) Then
				Return box
			End If
		Next box

		Return Nothing
	End Function

	''' <summary>
	''' By the designer's ShouldSerialize convention, the value is written only when it differs from
	''' the constructor default.
	''' </summary>
	Private Function ShouldSerializeDropDownOffset() As Boolean
		Return Not (Me._dropDownOffset = New Point(-1, 0))
	End Function

	Private Function ShouldSerializeItemPadding() As Boolean
		Return Not (Me._itemPadding = New Padding(7, 7, 7, 7))
	End Function

	Private Function ShouldSerializeDropDownItemPadding() As Boolean
		Return Not (Me._dropDownItemPadding = New Padding(2, 2, 2, 2))
	End Function

#End Region

#Region "Drop-down"

	Private Sub OpenDropDown(box As ConfigurableItem)
		' An item with no children is not checked, and no menu opens for it.
		If box.SubItems.Count = 0 Then
			Return
		End If ' No children

		' The checked state stays on while the menu is open and is cleared in DropDown_Closing.
		box.SetChecked(True)
		Dim m As DropDownMenu
		' The menu is created once per item and cached, so the event and render handlers are
		' attached only once. Tag links the menu back to its item for the handlers.
		If box.GetDropDownMenu() Is Nothing Then
			m = New DropDownMenu()
			m.DropShadowEnabled = True
			m.ShowCheckMargin = False
			m.Tag = box

			AddHandler m.Closing, AddressOf DropDown_Closing
			AddHandler m.VisibleChanged, AddressOf DropDown_VisibleChanged
			AddHandler m.ItemClicked, AddressOf DropDown_ItemClicked

			m.AddRenderHandler(New DropDownMenu.BackgroundHandler(AddressOf PaintBackground))
			m.AddRenderHandler(New DropDownMenu.BorderHandler(AddressOf PaintBorder))
			m.AddRenderHandler(New DropDownMenu.ItemHandler(AddressOf PaintItem))
			' Separators are drawn by the same PaintItem hook as ordinary items.
			m.AddRenderHandler(New DropDownMenu.SeparatorHandler(AddressOf PaintItem))

			box.SetDropDownMenu(m)
		Else
			m = box.GetDropDownMenu()
		End If

		' Update items each time, because they may have changed
		m.Font = box.ResolveFont()

		' Rebuilt on every open in the same order as box.SubItems, which ItemClicked relies on to
		' map positions.
		m.Items.Clear()

		Dim showImageMargin As Boolean = False
		For Each i As SurfaceBinder In box.SubItems
			Dim tsi As ToolStripItem = m.Items.Add(i.Text)
			' Hidden children are shown disabled rather than left out, so menu positions stay
			' aligned with SubItems indexes.
			tsi.Enabled = i.Visible
			tsi.Padding = Me.DropDownItemPadding
			tsi.Image = i.Image

			If i.Image IsNot Nothing Then
				showImageMargin = True
			End If
		Next i

		' The image margin appears only when at least one child has an image.
		m.ShowImageMargin = showImageMargin

		' The menu is at least as wide as its item plus 16 pixels.
		m.MinimumSize = New Size(box.GetContentBounds().Width + 16, 0)

		' Show
		Dim p As New Point(box.GetContentBounds().X + Me._dropDownOffset.X, box.GetContentBounds().Bottom + Me._dropDownOffset.Y)
		' The menu opens under the item's bottom-left corner, shifted by DropDownOffset, which is
		' one pixel left by default. The point is converted to screen coordinates.
		m.Show(PointToScreen(p))
	End Sub

	Private Sub DropDown_VisibleChanged(sender As Object, e As EventArgs)
		Dim m As DropDownMenu = CType(sender, DropDownMenu)

		' Only the change to visible is animated here. Closing is animated in DropDown_Closing
		' with different arguments.
		If m.Visible Then
			NativeMethods.AnimateWindow(m.Handle, 75, 4)
		End If
	End Sub

	Private Sub DropDown_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs)
		Dim m As DropDownMenu = CType(sender, DropDownMenu)

		NativeMethods.AnimateWindow(m.Handle, 75, 65544)

		' Undoes the SetChecked(True) made in OpenDropDown, using the item stored in Tag.
		CType(m.Tag, ConfigurableItem).SetChecked(False)

		' Post repaint, as items don't "unhover" otherwise
		Invalidate()
	End Sub

	Private Sub DropDown_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
		Dim m As DropDownMenu = CType(sender, DropDownMenu)
		Dim box As ConfigurableItem = CType(m.Tag, ConfigurableItem)

		' The index in m.Items equals the child's index in box.SubItems because both share the
		' order set in OpenDropDown.
		For i As Integer = 0 To m.Items.Count - 1
			' Matches by reference. If no entry matches, no child is selected.
			If m.Items(i) Is e.ClickedItem Then
				box.SubItems(i).Select()
				Exit For
			End If
		Next i
	End Sub

#End Region

#End Region
End Class
