Module AppStartup
    ''' <summary>
    ''' Both calls must run before the first window is created.
    ''' SetCompatibleTextRenderingDefault throws InvalidOperationException after that point.
    ''' System-aware DPI is declared in app.manifest, since .NET Framework has no call for it.
    ''' </summary>
    Public Sub Initialize()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
    End Sub
End Module
