''' <summary>
''' The drop-down menu of a menu strip item. Its renderer paints nothing itself: each step goes to
''' the handler registered for it with M.
''' </summary>
Friend NotInheritable Class DropDownMenu
    Inherits ContextMenuStrip

    ''' <summary>
    ''' Paints the menu background.
    ''' </summary>
    Public Delegate Sub r(ByVal e As ToolStripRenderEventArgs)

    ''' <summary>
    ''' Paints the menu border.
    ''' </summary>
    Public Delegate Sub Z(ByVal e As ToolStripRenderEventArgs)

    ''' <summary>
    ''' Paints a menu item.
    ''' </summary>
    Public Delegate Sub ax(ByVal e As ToolStripItemRenderEventArgs)

    ''' <summary>
    ''' Paints a separator item.
    ''' </summary>
    Public Delegate Sub aw(ByVal e As ToolStripItemRenderEventArgs)

    Private ReadOnly dispatcher As New CustomToolStripRenderer()

    Public Sub New()
        Renderer = dispatcher
    End Sub

    Public Sub M(ByVal handler As r)
        dispatcher.AddBackgroundRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub M(ByVal handler As Z)
        dispatcher.AddBorderRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub M(ByVal handler As ax)
        dispatcher.AddMenuItemBackgroundRenderHandler(Sub(sender, e) handler(e))
    End Sub

    Public Sub M(ByVal handler As aw)
        dispatcher.AddSeparatorRenderHandler(Sub(sender, e) handler(e))
    End Sub
End Class
