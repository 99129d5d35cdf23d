' Event data that carries a ConfigurableItem host and a SurfaceBinder source. Both are fixed by
' the constructor and read back through two getters, and neither is checked for Nothing.
Imports System.ComponentModel

<EditorBrowsable(EditorBrowsableState.Advanced)>
Friend NotInheritable Class DesignerEventArgs
    Inherits EventArgs

    Private m_host As ConfigurableItem
    Private m_source As SurfaceBinder

    Public Sub New(ByVal host As ConfigurableItem, ByVal source As SurfaceBinder)
        m_host = host
        Me.m_source = source
    End Sub

    Public Function GetHost() As ConfigurableItem
        Return m_host
    End Function

    Public Function GetSource() As SurfaceBinder
        Return m_source
    End Function
End Class
