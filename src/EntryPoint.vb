''' <summary>
''' Marks the process STA and forwards the arguments unchanged to Program.Main.
''' </summary>
Friend Module EntryPoint

    <STAThread>
    Friend Sub Main(args As String())
        Program.Main(args)

    End Sub

End Module
