''' <summary>
''' Reads a package name from the command-line arguments, falling back to
''' UpdaterForm.GetPackageNameFromProcess when no flag is given. It then runs UpdaterForm for that
''' name, or shows an error and exits when the result is Nothing.
''' </summary>
Module Program

    <STAThread>
    Friend Sub Main(args As String())
        ' Initialization runs before any message box or form is created.
        AppStartup.Initialize()

        Dim name = GetPackageName(args)
        If name Is Nothing Then
            MessageBox.Show(ResourceStrings.GetString(1790374833), ResourceStrings.GetString(1790374708),
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Else
            Application.Run(New UpdaterForm(name))
        End If
    End Sub

    Private Function GetPackageName(
        args As String()) As String

        ' The loop stops one short of the end so each matched flag has a following value, and a
        ' flag given as the last argument is ignored. The first matching flag decides the result.
        For i As Integer = 0 To args.Length - 2
            Dim arg = args(i)
            If Not arg.Equals(ResourceStrings.GetString(1790374702), StringComparison.OrdinalIgnoreCase) Then
                Continue For
            End If
            Dim nextArg = args(i + 1)
            ' A resource suffix is appended when absent. The value must then equal one of two
            ' resource names, ignoring case, and a match is returned lowercased.
            If Not nextArg.EndsWith(ResourceStrings.GetString(1790374609), StringComparison.OrdinalIgnoreCase) Then
                nextArg += ResourceStrings.GetString(1790374609)
            End If
            If nextArg.Equals(ResourceStrings.GetString(1790374194), StringComparison.OrdinalIgnoreCase) OrElse
               nextArg.Equals(ResourceStrings.GetString(1790374164), StringComparison.OrdinalIgnoreCase) Then

                Return nextArg.ToLowerInvariant()
            End If
            ' A rejected value shows this box and returns Nothing, so Main then shows its own
            ' error box as well.
            MessageBox.Show(ResourceStrings.GetString(1790374597) & nextArg & ResourceStrings.GetString(1790374649),
                ResourceStrings.GetString(1790374587), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Next
        Return UpdaterForm.GetPackageNameFromProcess()
    End Function
End Module
