' Loads a package manifest that is embedded as a resource in the executing assembly. The resource
' text is read in full, deserialized as JSON with lenient options, then normalized and checked. A
' missing resource raises FileNotFoundException. A null document, an empty name or a missing or
' relative download address raises InvalidDataException. An empty title is replaced by one built
' from the name.
Imports System.IO
Imports System.Reflection
Imports System.Text.Json
Imports System.Threading

Public Module ResourceJsonLoader

    ''' <summary>
    ''' Shared across all calls: property names match regardless of case, comments are skipped and
    ''' trailing commas are accepted.
    ''' </summary>
    Private ReadOnly JsonOptions As New JsonSerializerOptions() With {
        .PropertyNameCaseInsensitive = True,
        .ReadCommentHandling = JsonCommentHandling.Skip,
        .AllowTrailingCommas = True
    }

    Public Async Function LoadAsync(resourceName As String, token As CancellationToken) As Task(Of PackageManifest)
        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' resourceName is the full manifest resource name; Nothing is returned when no resource
        ' has that name.
        Dim stream As Stream = executingAssembly.GetManifestResourceStream(resourceName)
        If stream Is Nothing Then
            Throw New FileNotFoundException(ResourceStrings.GetString(1790375864) & resourceName & ResourceStrings.GetString(1790375848))
        End If

        Using stream
            Using reader As New StreamReader(stream)
                ' Cancellation is checked only here, before reading; the read itself does not
                ' receive the token.
                token.ThrowIfCancellationRequested()
                Dim json As String = Await reader.ReadToEndAsync().ConfigureAwait(False)

                ' Deserialize returns Nothing when the JSON is the literal null, which the next
                ' check turns into an exception.
                Dim manifest As PackageManifest = JsonSerializer.Deserialize(Of PackageManifest)(json, JsonOptions)
                If manifest Is Nothing Then
                    Throw New InvalidDataException(resourceName & ResourceStrings.GetString(1790375754))
                End If

                ' Name and Title become empty strings when absent, but TargetName and EntryExe are
                ' only trimmed and stay Nothing when missing.
                manifest.Name = If(manifest.Name?.Trim(), String.Empty)
                manifest.Title = If(manifest.Title?.Trim(), String.Empty)
                manifest.TargetName = manifest.TargetName?.Trim()
                manifest.EntryExe = manifest.EntryExe?.Trim()

                If String.IsNullOrWhiteSpace(manifest.Name) Then
                    Throw New InvalidDataException(resourceName & ResourceStrings.GetString(1790375781))
                End If

                If String.IsNullOrWhiteSpace(manifest.Title) Then
                    ' The fallback title is the trimmed name followed by a fixed resource string.
                    manifest.Title = manifest.Name & ResourceStrings.GetString(1790375705)
                End If

                ' A relative URI is rejected just like a missing one.
                If manifest.DownloadUrl Is Nothing OrElse Not manifest.DownloadUrl.IsAbsoluteUri Then
                    Throw New InvalidDataException(resourceName & ResourceStrings.GetString(1790375688))
                End If

                Return manifest
            End Using
        End Using
    End Function

End Module
