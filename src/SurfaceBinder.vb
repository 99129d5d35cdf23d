''' <summary>
''' Tab item that remembers its ConfigurableItem parent; SetParentItem ignores Nothing, otherwise it
''' stores the parent and attaches to the parent's host.
''' </summary>
Friend NotInheritable Class SurfaceBinder
    Inherits TabItemBase

    Private m_parentItem As ConfigurableItem

    Public Function GetParentItem() As ConfigurableItem
        Return m_parentItem
    End Function

    Friend Sub SetParentItem(ByVal host As ConfigurableItem)
        If host IsNot Nothing Then
            m_parentItem = host
            MyBase.Attach(host.GetHost(), False)
        End If
    End Sub
End Class
