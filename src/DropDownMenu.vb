''' <summary>
''' The drop-down menu of a menu strip item. Its renderer paints nothing itself: each step goes to
''' the handler registered for it with AddRenderHandler.
''' </summary>
Friend NotInheritable Class DropDownMenu
    Inherits ContextMenuStrip

    ''' <summary>
    ''' Paints the menu background.
    ''' </summary>
    Public Delegate Sub BackgroundHandler(ByVal e As ToolStripRenderEventArgs)

    ''' <summary>
    ''' Paints the menu border.
    ''' </summary>
    Public Delegate Sub BorderHandler(ByVal e As ToolStripRenderEventArgs)

    ''' <summary>
    ''' Paints a menu item.
    ''' </summary>
    Public Delegate Sub ItemHandler(ByVal e As ToolStripItemRenderEventArgs)

    ''' <summary>
    ''' Paints a separator item.
    ''' </summary>
    Public Delegate Sub SeparatorHandler(ByVal e As ToolStripItemRenderEventArgs)

    Private ReadOnly dispatcher As New CustomToolStripRenderer()

    Public Sub New()
        Renderer = dispatcher
    End Sub

    Public Sub AddRenderHandler(ByVal handler As BackgroundHandler)
        dispatcher.AddBackgroundRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub AddRenderHandler(ByVal handler As BorderHandler)
        dispatcher.AddBorderRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub AddRenderHandler(ByVal handler As ItemHandler)
        dispatcher.AddMenuItemBackgroundRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub AddRenderHandler(ByVal handler As SeparatorHandler)
        dispatcher.AddSeparatorRenderHandler(Sub(sender, e) handler(e))
    End Sub
End Class
