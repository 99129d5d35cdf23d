Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' xUnit creates a new instance for each test, so every test gets its own random temporary
''' directory, which the constructor creates and Dispose deletes with its contents.
''' </summary>
Public Class UpdateInstallerTests
    Implements IDisposable

    Private ReadOnly _installDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _installer As New UpdateInstaller(New HttpClient(New HttpClientHandler() With {.UseProxy = False}))

    Public Sub New()
        Directory.CreateDirectory(_installDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_installDir, True)
    End Sub

    <Fact>
    Public Async Function InstallRecordIsReadBack() As Task
        File.WriteAllText(UpdateInstaller.GetInstallRecordPath(_installDir),
            "{""artifact_url"": ""http://127.0.0.1/pkg.zip"", ""artifact_etag"": ""\""v2\"""", " &
            """installed_at_utc"": ""2026-12-16T10:00:00+00:00"", ""last_error"": ""disk full""}")

        ' The JSON escapes keep the ETag's quotes, so the record must hold "v2" in quotes, and the
        ' +00:00 timestamp must read back as that UTC instant.
        Dim record As ArtifactInfo = Await _installer.LoadInstallRecordAsync(_installDir, CancellationToken.None)

        Assert.Equal("http://127.0.0.1/pkg.zip", record.ArtifactUrl)
        Assert.Equal("""v2""", record.ArtifactEtag)
        Assert.Equal(New DateTimeOffset(2026, 12, 16, 10, 0, 0, TimeSpan.Zero), record.InstalledAtUtc)
        Assert.Equal("disk full", record.LastError)
    End Function

    <Fact>
    Public Async Function MissingOrDamagedRecordGivesAnEmptyOne() As Task
        ' Both a missing file and a record cut off mid-value must give a record with empty fields
        ' instead of an exception.
        Dim missing As ArtifactInfo = Await _installer.LoadInstallRecordAsync(_installDir, CancellationToken.None)
        File.WriteAllText(UpdateInstaller.GetInstallRecordPath(_installDir), "{""artifact_url"": ")
        Dim damaged As ArtifactInfo = Await _installer.LoadInstallRecordAsync(_installDir, CancellationToken.None)

        For Each record As ArtifactInfo In {missing, damaged}
            Assert.Null(record.ArtifactUrl)
            Assert.Null(record.ArtifactEtag)
            Assert.Null(record.InstalledAtUtc)
        Next
    End Function

    ''' <summary>
    ''' The server tags each answer with the method it answers, so the result shows which request
    ''' the tag came from.
    ''' </summary>
    <Theory>
    <InlineData(200, 200, """HEAD""")>
    <InlineData(405, 200, """GET""")>
    <InlineData(500, 503, Nothing)>
    Public Async Function ProbeTakesTheTagOfTheFirstRequestThatSucceeds(headStatus As Integer, getStatus As Integer, expected As String) As Task
        Using server As New LoopbackServer(
            Sub(context)
                context.Response.StatusCode = If(context.Request.HttpMethod = "HEAD", headStatus, getStatus)
                context.Response.AddHeader("ETag", """" & context.Request.HttpMethod & """")
            End Sub)

            ' A HEAD at 200 gives the HEAD tag; a 405 on HEAD falls back to GET and gives its tag;
            ' when HEAD gets 500 and GET gets 503 the probe returns Nothing.
            Assert.Equal(expected, Await _installer.ProbeETagAsync(server.Url, CancellationToken.None))
        End Using
    End Function

    <Fact>
    Public Async Function ManifestThatIsNotAResourceIsNotFound() As Task
        ' A name that is not an embedded resource makes LoadAsync fail with FileNotFoundException,
        ' which the test awaits.
        Await Assert.ThrowsAsync(Of FileNotFoundException)(
            Function() ResourceJsonLoader.LoadAsync("missing.json", CancellationToken.None))
    End Function
End Class

''' <summary>
''' An HTTP server on 127.0.0.1 at a free port that answers every request with the handler.
''' </summary>
Friend NotInheritable Class LoopbackServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()

    Public ReadOnly Property Url As Uri

    Public Sub New(handler As Action(Of HttpListenerContext))
        ' Binding to port 0 lets the system pick a free port, which is then released so that
        ' HttpListener can take it for its prefix.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Url = New Uri($"http://127.0.0.1:{port}/pkg.zip")
        _listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        _listener.Start()
        ' The loop handles one request at a time and ends when Close makes GetContext throw; the
        ' filter catches only exceptions raised after listening has stopped, and any other leaves
        ' the task faulted.
        Task.Run(
            Sub()
                Try
                    Do
                        Dim context As HttpListenerContext = _listener.GetContext()
                        handler(context)
                        ' Closing the response sends the status and headers that the handler set.
                        context.Response.Close()
                    Loop
                Catch ex As Exception When Not _listener.IsListening
                End Try
            End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener here is what ends the background loop.
        _listener.Close()
    End Sub
End Class
