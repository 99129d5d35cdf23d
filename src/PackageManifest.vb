Imports System.IO
Imports System.Text.Json.Serialization

Public NotInheritable Class PackageManifest

    ''' <summary>
    ''' A public parameterless constructor lets System.Text.Json create instances and then fill the
    ''' annotated properties.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Defaults are read from resource strings on every construction. JSON values replace them only
    ''' when they are present.
    ''' </summary>
    <JsonPropertyName("name")>
    Public Property Name As String = ResourceStrings.GetString(1790377808)

    <JsonPropertyName("title")>
    Public Property Title As String = ResourceStrings.GetString(1790374799)

    ''' <summary>
    ''' New Uri throws for a string that is not an absolute URI, and that would make every
    ''' construction fail, deserialization included.
    ''' </summary>
    <JsonPropertyName("download_url")>
    Public Property DownloadUrl As Uri = New Uri(ResourceStrings.GetString(1790377798))

    <JsonPropertyName("install_dir")>
    Public Property InstallDir As String
    <JsonPropertyName("target_name")>
    Public Property TargetName As String
    <JsonPropertyName("entry_exe")>
    Public Property EntryExe As String
    <JsonPropertyName("launch_args")>
    Public Property LaunchArgs As String
    <JsonPropertyName("auto_launch")>
    Public Property AutoLaunch As Boolean
    <JsonPropertyName("process_names")>
    Public Property ProcessNames As String()

    Public Function ResolveInstallPath(ByVal baseDirectory As String) As String

        ' InstallDir wins and may use environment variables; for example, %TEMP%\pkg expands to
        ' the temp path. Otherwise the folder is Name under baseDirectory, and a rooted Name makes
        ' Path.Combine ignore baseDirectory.
        If Not String.IsNullOrWhiteSpace(Me.InstallDir) Then
            Return Path.GetFullPath(Environment.ExpandEnvironmentVariables(Me.InstallDir))
        End If
        Return Path.GetFullPath(Path.Combine(baseDirectory, Me.Name))

    End Function

    Public Function ResolveLaunchTarget() As String
        ' Blank or whitespace values count as unset. The order is TargetName, then EntryExe, then
        ' Name with a resource suffix.
        If Not String.IsNullOrWhiteSpace(Me.TargetName) Then
            Return Me.TargetName
        End If
        If Not String.IsNullOrWhiteSpace(Me.EntryExe) Then
            Return Me.EntryExe
        End If
        Return Me.Name & ResourceStrings.GetString(1790376994)
    End Function
End Class
