Imports System.Runtime.CompilerServices

''' <summary>
''' Does no painting of its own for background, border, item text or menu-item background. Each step
''' runs only the handlers the host added, and does nothing when none are registered.
''' </summary>
Friend NotInheritable Class CustomToolStripRenderer
    Inherits ToolStripRenderer

    Private backgroundRender As BackgroundRenderHandler
    Private borderRender As BorderRenderHandler
    Private itemTextRender As ItemTextRenderHandler
    Private menuItemBackgroundRender As MenuItemBackgroundRenderHandler

    Public Delegate Sub MenuItemBackgroundRenderHandler(sender As Object, e As ToolStripItemRenderEventArgs)
    Public Delegate Sub BorderRenderHandler(sender As Object, e As ToolStripRenderEventArgs)
    Public Delegate Sub ItemTextRenderHandler(sender As Object, e As ToolStripItemTextRenderEventArgs)
    Public Delegate Sub BackgroundRenderHandler(sender As Object, e As ToolStripRenderEventArgs)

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

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddBorderRenderHandler(ByVal handler As BorderRenderHandler)
        borderRender = DirectCast([Delegate].Combine(borderRender, handler), BorderRenderHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveBorderRenderHandler(ByVal handler As BorderRenderHandler)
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

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        ' Reading the field once keeps the null check and the call on the same list if another
        ' thread removes handlers in between.
        Dim handler = backgroundRender
        If handler IsNot Nothing Then
            ' The renderer, not the ToolStrip, is passed as the sender.
            handler.Invoke(Me, e)
        End If
    End Sub
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        Dim handler = borderRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        Dim handler = itemTextRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        Dim handler = menuItemBackgroundRender
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub
End Class
