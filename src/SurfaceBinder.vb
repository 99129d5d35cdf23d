''' <summary>
''' Ties a tab item to a configurable host.
''' </summary>
Friend NotInheritable Class SurfaceBinder
    Inherits TabItemBase

    Private m_host As ConfigurableItem

    Public Function GetHost2() As ConfigurableItem
        Return m_host
    End Function

    Friend Sub SetHost(ByVal host As ConfigurableItem)
        ' Nothing is ignored and the previous host, if any, is kept.
        If host IsNot Nothing Then
            m_host = host
            ' Attaches to the host's own host object, not to the configurable item itself.
            MyBase.Attach(host.GetHost(), False)
        End If
    End Sub
End Class
