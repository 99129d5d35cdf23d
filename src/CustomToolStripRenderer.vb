Imports System.Runtime.CompilerServices

''' <summary>
''' Does no painting of its own for background, border, item text or menu-item background. Each step
''' runs only the handlers the host added, and does nothing when none are registered.
''' </summary>
Friend NotInheritable Class CustomToolStripRenderer
    Inherits ToolStripRenderer

    ''' <summary>
    ''' Each field holds a multicast delegate that stays Nothing until a handler is added. The
    ''' matching OnRender override reads and invokes it, so these fields are the whole per-step
    ''' state of the renderer.
    ''' </summary>
    Private backgroundRender As BackgroundRenderHandler
    Private borderRender As BorderRenderHandler
    Private itemTextRender As ItemTextRenderHandler
    Private menuItemBackgroundRender As MenuItemBackgroundRenderHandler
    Private gripRender As GripRenderHandler
    ''' <summary>
    ''' Item-check and item-image share the ItemImageRenderHandler type but live in separate fields,
    ''' so a handler added for one step never runs for the other.
    ''' </summary>
    Private itemCheckRender As ItemImageRenderHandler
    Private itemImageRender As ItemImageRenderHandler
    Private arrowRender As ArrowRenderHandler
    Private separatorRender As SeparatorRenderHandler

    Public Delegate Sub MenuItemBackgroundRenderHandler(sender As Object, e As ToolStripItemRenderEventArgs)
    Public Delegate Sub BorderRenderHandler(sender As Object, e As ToolStripRenderEventArgs)
    Public Delegate Sub ItemTextRenderHandler(sender As Object, e As ToolStripItemTextRenderEventArgs)
    Public Delegate Sub BackgroundRenderHandler(sender As Object, e As ToolStripRenderEventArgs)
    ''' <summary>
    ''' The grip delegate takes the base ToolStripRenderEventArgs, but OnRenderGrip passes a
    ''' ToolStripGripRenderEventArgs, so a handler that needs grip details must cast e.
    ''' </summary>
    Public Delegate Sub GripRenderHandler(sender As Object, e As ToolStripRenderEventArgs)
    Public Delegate Sub ItemImageRenderHandler(sender As Object, e As ToolStripItemImageRenderEventArgs)
    Public Delegate Sub ArrowRenderHandler(sender As Object, e As ToolStripArrowRenderEventArgs)
    Public Delegate Sub SeparatorRenderHandler(sender As Object, e As ToolStripSeparatorRenderEventArgs)

    ''' <summary>
    ''' Synchronized locks on this instance, so concurrent add and remove calls cannot drop each
    ''' other's delegates. Combine with Nothing yields the other operand.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddBackgroundRenderHandler(ByVal handler As BackgroundRenderHandler)
        backgroundRender = DirectCast([Delegate].Combine(backgroundRender, handler), BackgroundRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveBackgroundRenderHandler(ByVal handler As BackgroundRenderHandler)
        ' Removing a handler that is not in the list leaves the list unchanged. Removing the last
        ' one sets the field to Nothing.
        backgroundRender = DirectCast([Delegate].Remove(backgroundRender, handler), BackgroundRenderHandler)
    End Sub

    ''' <summary>
    ''' Combine appends to the end of the list, so handlers run in the order they were added. Adding
    ''' the same handler twice makes it run twice per paint.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddBorderRenderHandler(ByVal handler As BorderRenderHandler)
        borderRender = DirectCast([Delegate].Combine(borderRender, handler), BorderRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveBorderRenderHandler(ByVal handler As BorderRenderHandler)
        ' Delegate.Remove takes out the last matching occurrence. For example, after adding h, g,
        ' h, removing h leaves h, g.
        borderRender = DirectCast([Delegate].Remove(borderRender, handler), BorderRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddItemTextRenderHandler(ByVal handler As ItemTextRenderHandler)
        itemTextRender = DirectCast([Delegate].Combine(itemTextRender, handler), ItemTextRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveItemTextRenderHandler(ByVal handler As ItemTextRenderHandler)
        itemTextRender = DirectCast([Delegate].Remove(itemTextRender, handler), ItemTextRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddMenuItemBackgroundRenderHandler(ByVal handler As MenuItemBackgroundRenderHandler)
        menuItemBackgroundRender = DirectCast([Delegate].Combine(menuItemBackgroundRender, handler), MenuItemBackgroundRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveMenuItemBackgroundRenderHandler(ByVal handler As MenuItemBackgroundRenderHandler)
        menuItemBackgroundRender = DirectCast([Delegate].Remove(menuItemBackgroundRender, handler), MenuItemBackgroundRenderHandler)
    End Sub

    ''' <summary>
    ''' The remaining add methods follow the same Combine pattern. Passing Nothing as the handler
    ''' leaves the existing list unchanged.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddGripRenderHandler(ByVal handler As GripRenderHandler)
        gripRender = DirectCast([Delegate].Combine(gripRender, handler), GripRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddItemCheckRenderHandler(ByVal handler As ItemImageRenderHandler)
        itemCheckRender = DirectCast([Delegate].Combine(itemCheckRender, handler), ItemImageRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddItemImageRenderHandler(ByVal handler As ItemImageRenderHandler)
        itemImageRender = DirectCast([Delegate].Combine(itemImageRender, handler), ItemImageRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddArrowRenderHandler(ByVal handler As ArrowRenderHandler)
        arrowRender = DirectCast([Delegate].Combine(arrowRender, handler), ArrowRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddSeparatorRenderHandler(ByVal handler As SeparatorRenderHandler)
        separatorRender = DirectCast([Delegate].Combine(separatorRender, handler), SeparatorRenderHandler)
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        ' Reading the field once keeps the null check and the call on the same list if another
        ' thread removes handlers in between.
        Dim handler = backgroundRender
        ' Invoking the multicast list runs each handler in turn on the same e. If one throws, the
        ' later handlers do not run and the exception propagates to the paint code.
        If handler IsNot Nothing Then
            ' The renderer, not the ToolStrip, is passed as the sender.
            handler.Invoke(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' This uses the same snapshot-then-invoke pattern as the background step, applied to the
    ''' border list.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        Dim handler = borderRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' Text handlers get the text, font, color and target rectangle through e, and must draw the
    ''' text themselves for it to appear.
    ''' </summary>
    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        Dim handler = itemTextRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' Handlers reach the item through e.Item and can read its Selected or Pressed state to pick a
    ''' look.
    ''' </summary>
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        Dim handler = menuItemBackgroundRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the four steps above, this step and the four after it fall back to the base renderer
    ''' when no handler is registered. Adding the first handler therefore replaces the default
    ''' drawing rather than adding to it.
    ''' </summary>
    Protected Overrides Sub OnRenderGrip(ByVal e As ToolStripGripRenderEventArgs)
        Dim handler = gripRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        Else
            ' This branch is reached only while the list is empty, so the base renderer's default
            ' grip drawing applies until a handler is added.
            MyBase.OnRenderGrip(e)
        End If
    End Sub
    ''' <summary>
    ''' Check handlers receive the same event-args type as image handlers; e.ImageRectangle gives
    ''' the area where the check mark is drawn.
    ''' </summary>
    Protected Overrides Sub OnRenderItemCheck(ByVal e As ToolStripItemImageRenderEventArgs)
        Dim handler = itemCheckRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        Else
            MyBase.OnRenderItemCheck(e)
        End If
    End Sub
    ''' <summary>
    ''' As with the check mark, one registered image handler suppresses the base image drawing
    ''' entirely.
    ''' </summary>
    Protected Overrides Sub OnRenderItemImage(ByVal e As ToolStripItemImageRenderEventArgs)
        Dim handler = itemImageRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        Else
            MyBase.OnRenderItemImage(e)
        End If
    End Sub
    ''' <summary>
    ''' Arrow handlers get the direction and target rectangle through e.Direction and
    ''' e.ArrowRectangle.
    ''' </summary>
    Protected Overrides Sub OnRenderArrow(ByVal e As ToolStripArrowRenderEventArgs)
        Dim handler = arrowRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        Else
            MyBase.OnRenderArrow(e)
        End If
    End Sub
    ''' <summary>
    ''' Separator handlers can read e.Vertical to tell a vertical separator from a horizontal one.
    ''' </summary>
    Protected Overrides Sub OnRenderSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)
        Dim handler = separatorRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        Else
            MyBase.OnRenderSeparator(e)
        End If
    End Sub
End Class
