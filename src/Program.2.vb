Module AppStartup
    ''' <summary>
    ''' All three calls must run before the first window is created.
    ''' SetCompatibleTextRenderingDefault throws InvalidOperationException after that point.
    ''' </summary>
    Public Sub Initialize()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.SetHighDpiMode(HighDpiMode.SystemAware)
    End Sub
End Module
