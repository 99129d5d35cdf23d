' Builds a context menu strip that hands all of its drawing to derived classes. The constructor
' creates one CustomToolStripRenderer and registers nine private handlers with it, one for each
' rendering step. Each handler drops the sender and passes the event arguments unchanged to a
' matching abstract Paint member. When the window handle is created, a native theme call is made
' on the strip's window.
Imports System.ComponentModel

''' <summary>
''' A context menu strip whose painting is done by derived classes.
''' </summary>
Friend MustInherit Class CustomRenderMenuStrip
	Inherits ContextMenuStrip

#Region "Identity"
	''' <summary>
	''' Initializes a new instance of the <see cref="CustomRenderMenuStrip"/> class.
	''' </summary>
	Public Sub New()
		MyBase.New()

		' Route every rendering step of the strip to the paint members below
		Dim dispatcher As New CustomToolStripRenderer()
		' The dispatcher is built and fully wired before it is assigned to Renderer, so no render
		' step can reach an unregistered handler.
		dispatcher.AddBackgroundRenderHandler(AddressOf OnRenderToolStripBackgroundHandler)
		dispatcher.AddBorderRenderHandler(AddressOf OnRenderToolStripBorderHandler)
		dispatcher.AddGripRenderHandler(AddressOf OnRenderGripHandler)
		dispatcher.AddItemCheckRenderHandler(AddressOf OnRenderItemCheckHandler)
		dispatcher.AddItemImageRenderHandler(AddressOf OnRenderItemImageHandler)
		dispatcher.AddItemTextRenderHandler(AddressOf OnRenderItemTextHandler)
		' The menu-item background step goes to PaintItemBackground, even though the two names
		' differ.
		dispatcher.AddMenuItemBackgroundRenderHandler(AddressOf OnRenderItemBackgroundHandler)
		dispatcher.AddArrowRenderHandler(AddressOf OnRenderArrowHandler)
		dispatcher.AddSeparatorRenderHandler(AddressOf OnRenderSeparatorHandler)
		' Assigning Renderer switches the base strip into custom render mode. The shadowed
		' RenderMode property only keeps its own value and never reaches the base, so setting it
		' through this type cannot replace the dispatcher.
		Renderer = dispatcher
	End Sub

	''' <summary>
	''' Get and set the render mode for the control.
	''' </summary>
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<Bindable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property RenderMode() As ToolStripRenderMode

	''' <summary>
	''' Get and set the custom renderer (used when RenderMode is set to Custom).
	''' </summary>
	<Browsable(False)>
	<EditorBrowsable(EditorBrowsableState.Never)>
	<Bindable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property CustomRenderer() As ToolStripRenderer

	''' <summary>
	''' Handle window creation.
	''' </summary>
	''' <param name="e">arguments.</param>
	Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)

		' Let base class work first
		MyBase.OnHandleCreated(e)

		' This call runs after the base handler because Handle must already exist. Passing an
		' empty string as the theme list turns off visual styles for this window, which leaves the
		' drawing to the Paint members.
		NativeMethods.SetWindowTheme(Handle, Nothing, String.Empty)
	End Sub

	''' <summary>
	''' Derived classes must draw the whole strip area in these nine members. No base renderer runs,
	''' so whatever they leave undrawn stays unpainted.
	''' </summary>
	Public MustOverride Sub PaintToolStripBackground(ByVal e As ToolStripRenderEventArgs)

	Public MustOverride Sub PaintToolStripBorder(ByVal e As ToolStripRenderEventArgs)

	Public MustOverride Sub PaintToolStripGrip(ByVal e As ToolStripRenderEventArgs)

	''' <summary>
	''' The check mark and the item image both receive image arguments but arrive through separate
	''' render steps.
	''' </summary>
	Public MustOverride Sub PaintItemCheck(ByVal e As ToolStripItemImageRenderEventArgs)

	Public MustOverride Sub PaintItemImage(ByVal e As ToolStripItemImageRenderEventArgs)

	Public MustOverride Sub PaintItemText(ByVal e As ToolStripItemTextRenderEventArgs)

	Public MustOverride Sub PaintItemBackground(ByVal e As ToolStripItemRenderEventArgs)

	Public MustOverride Sub PaintArrow(ByVal e As ToolStripArrowRenderEventArgs)

	Public MustOverride Sub PaintSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)
#End Region

#Region "Event handler redirection"
	''' <summary>
	''' Each handler ignores sender and forwards the same event arguments instance, so a Paint
	''' member draws on the Graphics and bounds that the renderer supplied.
	''' </summary>
	Private Sub OnRenderToolStripBackgroundHandler(ByVal sender As Object,
	  ByVal e As ToolStripRenderEventArgs)
		PaintToolStripBackground(e)
	End Sub

	Private Sub OnRenderToolStripBorderHandler(ByVal sender As Object,
	  ByVal e As ToolStripRenderEventArgs)
		PaintToolStripBorder(e)
	End Sub

	Private Sub OnRenderGripHandler(ByVal sender As Object,
	  ByVal e As ToolStripRenderEventArgs)
		PaintToolStripGrip(e)
	End Sub

	Private Sub OnRenderItemCheckHandler(ByVal sender As Object,
	  ByVal e As ToolStripItemImageRenderEventArgs)
		PaintItemCheck(e)
	End Sub

	Private Sub OnRenderItemImageHandler(ByVal sender As Object,
	  ByVal e As ToolStripItemImageRenderEventArgs)
		PaintItemImage(e)
	End Sub

	Private Sub OnRenderItemTextHandler(ByVal sender As Object,
	  ByVal e As ToolStripItemTextRenderEventArgs)
		PaintItemText(e)
	End Sub

	Private Sub OnRenderItemBackgroundHandler(ByVal sender As Object,
	  ByVal e As ToolStripItemRenderEventArgs)
		PaintItemBackground(e)
	End Sub

	Private Sub OnRenderArrowHandler(ByVal sender As Object,
	  ByVal e As ToolStripArrowRenderEventArgs)
		PaintArrow(e)
	End Sub

	Private Sub OnRenderSeparatorHandler(ByVal sender As Object,
	  ByVal e As ToolStripSeparatorRenderEventArgs)
		' Separators go through the same forwarding path as every other step.
		PaintSeparator(e)
	End Sub

#End Region
End Class
