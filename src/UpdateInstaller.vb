Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Text.Json
Imports System.Threading

''' <summary>
''' Downloads a zip package, stops the processes it names, replaces the install directory with the
''' archive's contents and writes a JSON install record there; it can also probe a package URL's
''' ETag and start the installed program.
''' </summary>
Public NotInheritable Class UpdateInstaller
    ''' <summary>
    ''' One client serves the ETag probe and the download, so any headers or timeout set here apply
    ''' to both.
    ''' </summary>
    Private ReadOnly _client As HttpClient

    Public Sub New(Optional client As HttpClient = Nothing)
        ' A client passed in is kept as it is, with its own timeout; only the client created here
        ' gets the 30-minute limit, sized for large downloads rather than quick requests.
        _client = If(client, New HttpClient() With {.Timeout = TimeSpan.FromMinutes(30)})
        ' The User-Agent is added only when none is set, so a caller's client keeps its own header
        ' and it is never duplicated.
        If _client.DefaultRequestHeaders.UserAgent.Count = 0 Then
            _client.DefaultRequestHeaders.UserAgent.ParseAdd(ResourceStrings.GetString(1790377255))
        End If
    End Sub

    ''' <summary>
    ''' The same options write the record and read it back, and case-insensitive matching lets a
    ''' record whose property names differ only in case still load.
    ''' </summary>
    Private Shared ReadOnly JsonOptions As New JsonSerializerOptions() With {.WriteIndented = True, .PropertyNameCaseInsensitive = True}

    ''' <summary>
    ''' The record sits inside the install directory itself, so RunUpdateAsync must write it again
    ''' after wiping and refilling that directory.
    ''' </summary>
    Public Shared Function GetInstallRecordPath(installDir As String) As String
        Return Path.Combine(installDir, ResourceStrings.GetString(1790377173))
    End Function

    ''' <summary>
    ''' Every failure, including a missing file, malformed JSON, an I/O error or a cancellation
    ''' caught by the bare Catch, gives an empty ArtifactInfo instead of an exception.
    ''' </summary>
    Public Async Function LoadInstallRecordAsync(installDir As String, cancellationToken As CancellationToken) As Task(Of ArtifactInfo)
        Try
            Dim recordPath As String = GetInstallRecordPath(installDir)
            If Not File.Exists(recordPath) Then
                Return New ArtifactInfo()
            End If
            Dim json As String = Await File.ReadAllTextAsync(recordPath, cancellationToken).ConfigureAwait(False)
            ' Deserialize returns Nothing for a JSON literal null, which also falls back to an
            ' empty record.
            Return If(JsonSerializer.Deserialize(Of ArtifactInfo)(json, JsonOptions), New ArtifactInfo())
        Catch
            Return New ArtifactInfo()
        End Try
    End Function

    ''' <summary>
    ''' The download finishes before anything in the install directory is touched, so a failed or
    ''' cancelled download leaves the current install in place. After that the order is stop
    ''' processes, wipe, extract, delete the archive, flatten, then write the record.
    ''' </summary>
    Public Async Function RunUpdateAsync(info As PackageManifest, installDir As String, progress As IProgress(Of LookupKey), cancellationToken As CancellationToken) As Task
        progress?.Report(New LookupKey(UpdatePhase.Checking, ResourceStrings.GetString(1790377449), Nothing, Nothing, Nothing))
        ' SanitizeFileName replaces the directory separator and other characters invalid in file
        ' names, so the package name adds exactly one folder level under the temp subfolder.
        Dim tempDir As String = Path.Combine(Path.GetTempPath(), ResourceStrings.GetString(1790374799), SanitizeFileName(info.Name))
        Directory.CreateDirectory(tempDir)
        Dim downloaded As DownloadedFile = Await DownloadAsync(info.DownloadUrl, tempDir, info.Name, progress, cancellationToken).ConfigureAwait(False)

        progress?.Report(New LookupKey(UpdatePhase.Applying, ResourceStrings.GetString(1790377359), Nothing, Nothing, Nothing))
        ' Running copies are stopped first so their open files do not block the directory delete
        ' below.
        StopRunningProcesses(info, progress)

        progress?.Report(New LookupKey(UpdatePhase.Applying, ResourceStrings.GetString(1790377384), Nothing, Nothing, Nothing))
        ' Any exception from DeleteDirectory propagates, so extraction never starts on a directory
        ' that could not be cleared.
        DeleteDirectory(installDir)
        Directory.CreateDirectory(installDir)

        Await ExtractArchiveAsync(downloaded.GetPath(), installDir, progress, cancellationToken).ConfigureAwait(False)
        ' Only the archive is deleted; the per-package temp folder stays.
        File.Delete(downloaded.GetPath())
        ' Flattening runs before the record is written, so the record lands at the top level and
        ' cannot be the lone entry that triggers flattening.
        FlattenSingleSubdirectory(installDir)

        ' The stored ETag is the raw header value, in the same form ProbeETagAsync returns, not
        ' the sanitized form used in the temp file name.
        Dim artifact As New ArtifactInfo() With {
            .ArtifactUrl = info.DownloadUrl.ToString(),
            .ArtifactEtag = downloaded.ETag,
            .InstalledAtUtc = DateTimeOffset.UtcNow,
            .LastError = Nothing
        }
        Await File.WriteAllTextAsync(GetInstallRecordPath(installDir), JsonSerializer.Serialize(artifact, JsonOptions), cancellationToken).ConfigureAwait(False)

        ' Only this final report carries 100 for the overall run.
        progress?.Report(New LookupKey(UpdatePhase.Completed, ResourceStrings.GetString(1790377292), 100, Nothing, Nothing))
    End Function

    ''' <summary>
    ''' Tries HEAD, then GET, and returns the ETag of the first response with a status from 200 to
    ''' 399; errors, timeouts and cancellation are swallowed and end in Nothing.
    ''' </summary>
    Public Async Function ProbeETagAsync(url As Uri, cancellationToken As CancellationToken) As Task(Of String)
        ' The cache buster is built once, so both attempts request the identical URL.
        Dim requestUrl As String = AppendCacheBuster(url.ToString())
        Using timeoutSource As CancellationTokenSource = CancellationTokenSource.CreateLinkedTokenSource(cancellationToken)
            ' The 10-second limit covers both attempts together, not each one.
            timeoutSource.CancelAfter(TimeSpan.FromSeconds(10))

            Try
                Dim headRequest As New HttpRequestMessage(HttpMethod.Head, requestUrl)
                ' ResponseHeadersRead returns as soon as headers arrive, and disposing the
                ' response drops any body, so the GET fallback never downloads the package.
                Using response As HttpResponseMessage = Await _client.SendAsync(headRequest, HttpCompletionOption.ResponseHeadersRead, timeoutSource.Token).ConfigureAwait(False)
                    Dim status As Integer = CInt(response.StatusCode)
                    If status >= 200 AndAlso status < 400 Then
                        ' A successful HEAD without an ETag returns Nothing here and does not fall
                        ' through to the GET.
                        Return response.Headers.ETag?.ToString()
                    End If
                End Using
            Catch
            End Try

            Try
                Dim getRequest As New HttpRequestMessage(HttpMethod.Get, requestUrl)
                Using response As HttpResponseMessage = Await _client.SendAsync(getRequest, HttpCompletionOption.ResponseHeadersRead, timeoutSource.Token).ConfigureAwait(False)
                    Dim status As Integer = CInt(response.StatusCode)
                    If status >= 200 AndAlso status < 400 Then
                        Return response.Headers.ETag?.ToString()
                    End If
                End Using
            Catch
            End Try

            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' Prefers the manifest's launch path and searches the install tree only when that file is
    ''' missing; FileNotFoundException reports the expected path, not the searched ones.
    ''' </summary>
    Public Sub LaunchInstalledProgram(info As PackageManifest, installDir As String)
        Dim launchPath As String = GetLaunchPath(info, installDir)
        If Not File.Exists(launchPath) Then
            Dim found As String = FindExecutable(installDir, info.ResolveLaunchTarget(), info.Name)
            If found Is Nothing Then
                Throw New FileNotFoundException(ResourceStrings.GetString(1790377163) & launchPath)
            End If
            launchPath = found
        End If
        ' The working directory is the executable's own folder, so the program resolves relative
        ' paths against it rather than against this process's current directory.
        Dim startInfo As New ProcessStartInfo() With {
            .FileName = launchPath,
            .WorkingDirectory = Path.GetDirectoryName(launchPath),
            .UseShellExecute = True
        }
        ' Arguments are set only when the manifest supplies a non-blank string.
        If Not String.IsNullOrWhiteSpace(info.LaunchArgs) Then
            startInfo.Arguments = info.LaunchArgs
        End If
        Process.Start(startInfo)
    End Sub

    Private Shared Function GetLaunchPath(info As PackageManifest, installDir As String) As String
        Return Path.Combine(installDir, info.ResolveLaunchTarget())
    End Function

    ''' <summary>
    ''' Trims, swaps each invalid character for an underscore and returns the resource fallback when
    ''' nothing usable remains; for example "a/b" becomes "a_b". The value must not be Nothing,
    ''' since Trim is called on it.
    ''' </summary>
    Private Shared Function SanitizeFileName(value As String) As String
        Dim invalidChars As Char() = Path.GetInvalidFileNameChars()
        Dim chars As Char() = value.Trim().ToCharArray()
        For i As Integer = 0 To chars.Length - 1
            If invalidChars.Contains(chars(i)) Then
                chars(i) = "_"c
            End If
        Next
        Dim result As String = New String(chars).Trim()
        If Not String.IsNullOrWhiteSpace(result) Then
            Return result
        End If
        Return ResourceStrings.GetString(1790377107)
    End Function

    ''' <summary>
    ''' The millisecond timestamp makes every request URL distinct so caches cannot answer with a
    ''' stale copy; a different separator string is chosen depending on whether the URL already has
    ''' a query.
    ''' </summary>
    Private Shared Function AppendCacheBuster(url As String) As String
        Dim stamp As String = $"{ResourceStrings.GetString(1790377113)}{DateTimeOffset.UtcNow.ToUnixTimeMilliseconds()}"
        If Not url.Contains("?"c) Then
            Return url & ResourceStrings.GetString(1790377103) & stamp
        End If
        Return url & ResourceStrings.GetString(1790377143) & stamp
    End Function

    ''' <summary>
    ''' Turns a raw ETag into a file-name fragment: trim, drop a two-character prefix matched
    ''' case-insensitively, strip enclosing quotes, sanitize and cap the length. For example
    ''' "\"abc\"" becomes abc; a blank or emptied tag yields the resource fallback.
    ''' </summary>
    Private Shared Function SanitizeETag(eTag As String) As String
        If String.IsNullOrWhiteSpace(eTag) Then
            Return ResourceStrings.GetString(1790377151)
        End If
        Dim value As String = eTag.Trim()
        If value.StartsWith(ResourceStrings.GetString(1790374092), StringComparison.OrdinalIgnoreCase) Then
            value = value.Substring(2).Trim()
        End If
        ' Quotes are removed only as a matching pair, so a lone quote is left for SanitizeFileName
        ' to handle.
        If value.Length >= 2 AndAlso value(0) = """"c AndAlso value(value.Length - 1) = """"c Then
            value = value.Substring(1, value.Length - 2)
        End If
        value = SanitizeFileName(value)
        ' The cap keeps the temp file name bounded however long the server's ETag is.
        If value.Length > 96 Then
            value = value.Substring(0, 96)
        End If
        If Not String.IsNullOrWhiteSpace(value) Then
            Return value
        End If
        Return ResourceStrings.GetString(1790377151)
    End Function

    Private Async Function DownloadAsync(url As Uri, destinationDir As String, fileName As String, progress As IProgress(Of LookupKey), cancellationToken As CancellationToken) As Task(Of DownloadedFile)
        progress?.Report(New LookupKey(UpdatePhase.Downloading, ResourceStrings.GetString(1790374515), Nothing, Nothing, Nothing))
        Dim requestUrl As String = AppendCacheBuster(url.ToString())
        ' Headers are read first so the body streams to disk instead of being buffered;
        ' EnsureSuccessStatusCode throws before any file is created.
        Using response As HttpResponseMessage = Await _client.GetAsync(requestUrl, HttpCompletionOption.ResponseHeadersRead, cancellationToken).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Dim eTag As String = response.Headers.ETag?.ToString()
            ' Putting the sanitized ETag in the name gives each server version of the package its
            ' own file in the shared temp folder.
            Dim targetName As String = SanitizeFileName(fileName) & ResourceStrings.GetString(1790374508) & SanitizeETag(eTag) & ResourceStrings.GetString(1790374420)
            Dim targetPath As String = Path.Combine(destinationDir, targetName)
            Dim partialPath As String = targetPath & ResourceStrings.GetString(1790374427)
            ' ContentLength is Nothing when the server sends no length, which leads to progress
            ' reports without a percentage.
            Dim totalBytes As Long? = response.Content.Headers.ContentLength

            Using source As Stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                ' completed becomes True only after the loop and final report, so any exception,
                ' cancellation included, makes the Finally remove the partial file and then
                ' propagate before the rename.
                Dim completed As Boolean = False
                Try
                    ' FileMode.Create truncates any partial file left over from an earlier
                    ' attempt.
                    Using output As New FileStream(partialPath, FileMode.Create, FileAccess.Write, FileShare.None, 65536, True)
                        Dim buffer As Byte() = New Byte(65535) {}
                        Dim totalRead As Long = 0
                        Dim reportTimer As Stopwatch = Stopwatch.StartNew()
                        Do
                            cancellationToken.ThrowIfCancellationRequested()
                            Dim read As Integer = Await source.ReadAsync(buffer, 0, buffer.Length, cancellationToken).ConfigureAwait(False)
                            If read <= 0 Then
                                Exit Do
                            End If
                            Await output.WriteAsync(buffer, 0, read, cancellationToken).ConfigureAwait(False)
                            totalRead += read
                            ' Reports are limited to one per 125 ms, so a fast download of many 64
                            ' KB chunks sends only a few updates.
                            If reportTimer.ElapsedMilliseconds >= 125 Then
                                reportTimer.Restart()
                                progress?.Report(CreateDownloadProgress(totalRead, totalBytes, False))
                            End If
                        Loop
                        ' The final report is always sent with completed set, so listeners see the
                        ' finished state even when the last throttled report was skipped.
                        progress?.Report(CreateDownloadProgress(totalRead, totalBytes, True))
                        completed = True
                    End Using
                Finally
                    If Not completed Then
                        Try
                            If File.Exists(partialPath) Then
                                File.Delete(partialPath)
                            End If
                        Catch
                        End Try
                    End If
                End Try

                ' The rename happens only after the output stream is closed. File.Delete ignores a
                ' missing file, and removing an existing target is needed because File.Move will
                ' not overwrite it.
                File.Delete(targetPath)
                File.Move(partialPath, targetPath)
                Return New DownloadedFile(eTag, targetPath)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Unknown length with completion reports 100; unknown or non-positive length reports no
    ''' percent; otherwise the percent is computed. For example 512 of 2048 bytes gives 25. A
    ''' finished download with a Content-Length of 0 falls into the no-percent case.
    ''' </summary>
    Private Shared Function CreateDownloadProgress(bytesRead As Long, totalBytes As Long?, completed As Boolean) As LookupKey
        If completed AndAlso Not totalBytes.HasValue Then
            Return New LookupKey(UpdatePhase.Downloading, ResourceStrings.GetString(1790377120) & FormatBytes(bytesRead), 100, bytesRead, totalBytes)
        End If
        If Not totalBytes.HasValue OrElse totalBytes.Value <= 0 Then
            Return New LookupKey(UpdatePhase.Downloading, ResourceStrings.GetString(1790377054) & FormatBytes(bytesRead), Nothing, bytesRead, totalBytes)
        End If
        ' Clamping keeps the value within 0 to 100 if more bytes arrive than were announced.
        Dim percent As Integer = CInt(Math.Clamp(Math.Round(bytesRead * 100.0 / totalBytes.Value), 0.0, 100.0))
        If completed Then
            ' Completion forces 100 even when fewer bytes arrived than announced.
            percent = 100
        End If
        Return New LookupKey(UpdatePhase.Downloading, $"{ResourceStrings.GetString(1790377054)}{percent}{ResourceStrings.GetString(1790377441)}", percent, bytesRead, totalBytes)
    End Function

    ''' <summary>
    ''' Divides by 1024 until the value is below 1024 or the last unit is reached; for example 1536
    ''' becomes 1.5 with units(1), and 1048576 becomes 1 with units(2).
    ''' </summary>
    Private Shared Function FormatBytes(bytes As Long) As String
        Dim units As String() = {
            ResourceStrings.GetString(1790377032),
            ResourceStrings.GetString(1790377072),
            ResourceStrings.GetString(1790377081),
            ResourceStrings.GetString(1790377070),
            ResourceStrings.GetString(1790376983)
        }
        Dim size As Double = bytes
        Dim unitIndex As Integer = 0
        Do While size >= 1024 AndAlso unitIndex < units.Length - 1
            size /= 1024
            unitIndex += 1
        Loop
        Return size.ToString(ResourceStrings.GetString(1790376988)) & ResourceStrings.GetString(1790376963) & units(unitIndex)
    End Function

    Private Shared Async Function ExtractArchiveAsync(archivePath As String, destination As String, progress As IProgress(Of LookupKey), cancellationToken As CancellationToken) As Task
        progress?.Report(New LookupKey(UpdatePhase.Extracting, ResourceStrings.GetString(1790374415), Nothing, Nothing, Nothing))
        Dim root As String = Path.GetFullPath(destination)
        ' The trailing separator stops a sibling such as "C:\app2\x" from passing the prefix test
        ' for the root "C:\app".
        Dim rootPrefix As String = If(root.EndsWith(Path.DirectorySeparatorChar), root, root & Path.DirectorySeparatorChar)
        Using archive As ZipArchive = ZipFile.OpenRead(archivePath)
            ' Math.Max keeps the percentage divisor above zero even for an archive with no usable
            ' entries.
            Dim entries As ZipArchiveEntry() = archive.Entries.Where(Function(item) Not String.IsNullOrEmpty(item.FullName)).ToArray()
            Dim total As Integer = Math.Max(entries.Length, 1)
            For index As Integer = 0 To entries.Length - 1
                cancellationToken.ThrowIfCancellationRequested()
                Dim entry As ZipArchiveEntry = entries(index)
                Dim targetPath As String = Path.GetFullPath(Path.Combine(root, entry.FullName))
                ' Each entry's fully resolved path must stay under the destination; otherwise
                ' extraction stops with InvalidDataException, leaving the files already written.
                If Not targetPath.StartsWith(rootPrefix, StringComparison.OrdinalIgnoreCase) Then
                    Throw New InvalidDataException(ResourceStrings.GetString(1790374459) & entry.FullName)
                End If

                ' An empty Name marks a directory entry, whose FullName ends with a separator.
                If String.IsNullOrEmpty(entry.Name) Then
                    Directory.CreateDirectory(targetPath)
                Else
                    ' Parent folders are created here because archives may list files without
                    ' separate directory entries.
                    Directory.CreateDirectory(Path.GetDirectoryName(targetPath))
                    Using source As Stream = entry.Open()
                        ' FileMode.Create overwrites, so when two entries share a path the later
                        ' one wins.
                        Using target As New FileStream(targetPath, FileMode.Create, FileAccess.Write, FileShare.None, 65536, True)
                            Await source.CopyToAsync(target, cancellationToken).ConfigureAwait(False)
                        End Using
                    End Using
                End If

                ' Progress counts entries, not bytes: with 3 entries the reports are 33, 67 and
                ' 100. Math.Round rounds halves to even, so with 8 entries the first report is 12,
                ' not 13.
                Dim percent As Integer = CInt(Math.Clamp(Math.Round((index + 1) * 100.0 / total), 0.0, 100.0))
                progress?.Report(New LookupKey(UpdatePhase.Extracting, $"{ResourceStrings.GetString(1790377460)}{percent}{ResourceStrings.GetString(1790377441)}", percent, Nothing, Nothing))
            Next
        End Using
    End Function

    ''' <summary>
    ''' Clearing attributes such as ReadOnly first lets the recursive Directory.Delete remove files
    ''' it would otherwise refuse. Failures on single items and during enumeration are ignored; only
    ''' the final delete can throw.
    ''' </summary>
    Private Shared Sub DeleteDirectory(directoryPath As String)
        If Not Directory.Exists(directoryPath) Then
            Return
        End If
        Try
            For Each filePath As String In Directory.GetFiles(directoryPath, ResourceStrings.GetString(1790376971), SearchOption.AllDirectories)
                Try
                    File.SetAttributes(filePath, FileAttributes.Normal)
                Catch
                End Try
            Next
            For Each subDirectory As String In Directory.GetDirectories(directoryPath, ResourceStrings.GetString(1790376971), SearchOption.AllDirectories)
                Try
                    File.SetAttributes(subDirectory, FileAttributes.Normal)
                Catch
                End Try
            Next
            Try
                File.SetAttributes(directoryPath, FileAttributes.Normal)
            Catch
            End Try
        Catch
        End Try
        Directory.Delete(directoryPath, True)
    End Sub

    ''' <summary>
    ''' Applies when an archive wraps everything in one top-level folder: the folder's contents move
    ''' up one level and the folder is removed, so installDir\pkg\app.exe becomes
    ''' installDir\app.exe. Only one level is flattened, and any error stops the work silently.
    ''' </summary>
    Private Shared Sub FlattenSingleSubdirectory(directoryPath As String)
        Try
            Dim subDirectories As String() = Directory.GetDirectories(directoryPath, ResourceStrings.GetString(1790376971), SearchOption.TopDirectoryOnly)
            Dim files As String() = Directory.GetFiles(directoryPath, ResourceStrings.GetString(1790376971), SearchOption.TopDirectoryOnly)
            If subDirectories.Length <> 1 OrElse files.Length <> 0 Then
                Return
            End If
            Dim innerDirectory As String = subDirectories(0)
            For Each entryPath As String In Directory.GetFileSystemEntries(innerDirectory, ResourceStrings.GetString(1790376971), SearchOption.TopDirectoryOnly)
                Dim entryName As String = Path.GetFileName(entryPath)
                If Not String.IsNullOrWhiteSpace(entryName) Then
                    Dim targetPath As String = Path.Combine(directoryPath, entryName)
                    If Directory.Exists(entryPath) Then
                        Directory.Move(entryPath, targetPath)
                    Else
                        ' The delete clears the target name because File.Move will not overwrite
                        ' an existing file.
                        File.Delete(targetPath)
                        File.Move(entryPath, targetPath)
                    End If
                End If
            Next
            Directory.Delete(innerDirectory, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Collects process names from the manifest and the launch target, without extensions as
    ''' GetProcessesByName expects, and lets the case-insensitive set remove duplicates. Each match
    ''' gets CloseMainWindow, up to 3 seconds to exit, then Kill and up to 5 more seconds.
    ''' </summary>
    Private Shared Sub StopRunningProcesses(info As PackageManifest, progress As IProgress(Of LookupKey))
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If info.ProcessNames IsNot Nothing Then
            If info.ProcessNames.Length > 0 Then
                For Each processName As String In info.ProcessNames
                    Dim trimmed As String = processName?.Trim()
                    If Not String.IsNullOrWhiteSpace(trimmed) Then
                        names.Add(Path.GetFileNameWithoutExtension(trimmed))
                    End If
                Next
            End If
        End If
        ' The launch target is always added; a Nothing or blank result is dropped by the filter
        ' below.
        names.Add(Path.GetFileNameWithoutExtension(info.ResolveLaunchTarget()))

        For Each name As String In names.Where(Function(item) Not String.IsNullOrWhiteSpace(item))
            Dim running As Process()
            Try
                running = Process.GetProcessesByName(name)
            Catch
                Continue For
            End Try
            For Each runningProcess As Process In running
                ' Anything that throws for one process, such as HasExited on a process this
                ' account cannot inspect, skips it, and the Finally still disposes the handle.
                Try
                    If runningProcess.HasExited Then
                        Continue For
                    End If
                    Try
                        runningProcess.CloseMainWindow()
                    Catch
                    End Try
                    If Not runningProcess.WaitForExit(3000) Then
                        Try
                            runningProcess.Kill()
                        Catch
                        End Try
                        Try
                            runningProcess.WaitForExit(5000)
                        Catch
                        End Try
                    End If
                    ' The report goes out whether the process closed, was killed or outlived both
                    ' waits.
                    progress?.Report(New LookupKey(UpdatePhase.Applying, ResourceStrings.GetString(1790377011) & runningProcess.ProcessName, Nothing, Nothing, Nothing))
                Catch
                Finally
                    runningProcess.Dispose()
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Three searches run in order, each over the whole tree: the launch target's file name, the
    ''' package name plus a resource suffix, then a resource pattern. The helper's result is the
    ''' match, and Nothing moves on to the next search. Any I/O error, such as an unreadable
    ''' subfolder, returns Nothing, which makes LaunchInstalledProgram throw.
    ''' </summary>
    Private Shared Function FindExecutable(rootDir As String, launchTarget As String, name As String) As String
        Try
            Dim targetFileName As String = Path.GetFileName(launchTarget)
            If Not String.IsNullOrWhiteSpace(targetFileName) Then
                Dim match As String = ArrayHelper.FirstElementOrDefault(Directory.GetFiles(rootDir, targetFileName, SearchOption.AllDirectories))
                If match IsNot Nothing Then
                    Return match
                End If
            End If
            Dim byName As String = ArrayHelper.FirstElementOrDefault(Directory.GetFiles(rootDir, name & ResourceStrings.GetString(1790376994), SearchOption.AllDirectories))
            If byName IsNot Nothing Then
                Return byName
            End If
            Return ArrayHelper.FirstElementOrDefault(Directory.GetFiles(rootDir, ResourceStrings.GetString(1790377001), SearchOption.AllDirectories))
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pairs the raw ETag from the download response with the final path of the downloaded archive.
    ''' </summary>
    Private Structure DownloadedFile
        Private ReadOnly _eTag As String
        Private _path As String

        Public Sub New(tag As String, filePath As String)
            _eTag = tag
            _path = filePath
        End Sub

        Public ReadOnly Property ETag As String
            Get
                Return _eTag
            End Get
        End Property

        Public Function GetPath() As String
            Return _path
        End Function

        Public Sub SetPath(value As String)
            _path = value
        End Sub
    End Structure
End Class
