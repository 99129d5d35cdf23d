' Runs a Windows Forms updater window: it loads a package manifest, decides whether the installed
' program is current, downloads through UpdateInstaller when it is not, and launches the installed
' program. Control starts at Shown, which runs InitializeUpdaterAsync, then CheckForUpdateAsync
' and possibly DownloadUpdateAsync; installer progress returns through OnProgress, which writes to
' the log via AppendLog. _cancellation is set only while a download runs, and the Close button
' checks it to choose between cancelling and closing. The log box's own scroll bars are replaced
' by LogScrollBar, and the two are kept in step in both directions under the _syncingScroll guard.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Public NotInheritable Class UpdaterForm

    <DllImport("user32.dll", EntryPoint:="HideCaret")>
    Private Shared Function HideCaret( _
        ByVal hWnd As IntPtr) As Boolean
    End Function

    Private ReadOnly _installer As New UpdateInstaller(Nothing)
    Private ReadOnly _manifestSource As String
    Private _manifest As PackageManifest
    Private _installPath As String
    ''' <summary>
    ''' Not Nothing only while DownloadUpdateAsync is running, so it doubles as the "download in
    ''' progress" flag.
    ''' </summary>
    Private _cancellation As CancellationTokenSource
    ''' <summary>
    ''' _lastPhase and _lastStatus hold the phase and message of the last progress report that was
    ''' logged, so OnProgress can skip repeats.
    ''' </summary>
    Private _lastPhase As UpdatePhase
    Private _lastStatus As String = String.Empty
    ''' <summary>
    ''' Only the first result of CheckForUpdateAsync is written to the log; later checks only update
    ''' the status label.
    ''' </summary>
    Private _statusLogged As Boolean
    Private _autoUpdateStarted As Boolean
    ''' <summary>
    ''' Re-entry guard: scrolling the log raises VScroll, which would sync the bar, and setting the
    ''' bar could scroll the log again.
    ''' </summary>
    Private _syncingScroll As Boolean
    Private _wheelFilter As MouseWheelFilter

    Public Sub New(ByVal manifestSource As String)
        _manifestSource = manifestSource
        InitializeComponent()
        ' LogScrollBar replaces the native bars and stays hidden until SyncLogScrollBar finds more
        ' lines than fit.
        LogTextBox.ScrollBars = RichTextBoxScrollBars.None
        LogScrollBar.Visible = False

        DownloadProgressBar.Visible = False

        AddHandler LaunchButton.Click, AddressOf LaunchButton_Click
        AddHandler CloseButton.Click, AddressOf CloseButton_Click
        AddHandler LogTextBox.HandleCreated, AddressOf LogTextBox_HandleCreated
        ' A second HandleCreated handler runs the first scroll sync, because SyncLogScrollBar does
        ' nothing until the handle exists.
        AddHandler LogTextBox.HandleCreated, AddressOf LogTextBox_HandleCreatedForLayout
        AddHandler LogTextBox.GotFocus, AddressOf LogTextBox_GotFocus
        AddHandler LogTextBox.Enter, AddressOf LogTextBox_Enter
        AddHandler LogTextBox.VScroll, AddressOf LogTextBox_VScroll
        AddHandler LogTextBox.TextChanged, AddressOf LogTextBox_TextChanged
        AddHandler LogTextBox.Resize, AddressOf LogTextBox_Resize
        AddHandler LogScrollBar.Scroll, AddressOf LogScrollBar_Scroll
        AddHandler Shown, AddressOf UpdaterForm_Shown
    End Sub

    ''' <summary>
    ''' The filter is created once and reused, but it is added on every handle creation and removed
    ''' in OnHandleDestroyed, so it is registered only while the form has a handle.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        If _wheelFilter Is Nothing Then
            _wheelFilter = New MouseWheelFilter(LogTextBox, LogScrollBar)
        End If
        Application.AddMessageFilter(_wheelFilter)
    End Sub

    Protected Overrides Sub OnHandleDestroyed(ByVal e As System.EventArgs)
        If _wheelFilter IsNot Nothing Then
            Application.RemoveMessageFilter(_wheelFilter)
        End If
        MyBase.OnHandleDestroyed(e)
    End Sub

    ''' <summary>
    ''' Checks the current process name case-insensitively against two resource strings in order;
    ''' the first match picks the package name, and Nothing is returned if neither matches.
    ''' </summary>
    Public Shared Function GetPackageNameFromProcess() As String
        Dim processName As String = System.Diagnostics.Process.GetCurrentProcess.ProcessName

        If processName.Contains(ResourceStrings.GetString(1790374243), StringComparison.OrdinalIgnoreCase) Then
            Return ResourceStrings.GetString(1790374164)
        End If
        If processName.Contains(ResourceStrings.GetString(1790374158), StringComparison.OrdinalIgnoreCase) Then
            Return ResourceStrings.GetString(1790374194)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns without doing anything if the manifest or install path has not loaded, or if a
    ''' download is already running.
    ''' </summary>
    Private Async Function DownloadUpdateAsync() As Task
        If _manifest Is Nothing OrElse _installPath Is Nothing OrElse _cancellation IsNot Nothing Then
            Return
        End If

        DownloadProgressBar.Value = 0
        DownloadProgressBar.Visible = True
        LaunchButton.Enabled = False
        CloseButton.Enabled = True
        CloseButton.Text = ResourceStrings.GetString(1790374274)

        _cancellation = New CancellationTokenSource()
        ' Progress(Of T) is created on the UI thread and posts each report back to it, so
        ' OnProgress can update controls directly.
        Dim progress As Progress(Of LookupKey) = New Progress(Of LookupKey)(AddressOf OnProgress)

        Try
            Await _installer.RunUpdateAsync(_manifest, _installPath, progress, _cancellation.Token)
            ' Re-runs the check after installing to refresh the status label and the Launch
            ' button.
            Await CheckForUpdateAsync()
            If _manifest.AutoLaunch Then
                AppendLog(ResourceStrings.GetString(1790374327))
                LaunchAndClose()
            End If
        Catch ex As OperationCanceledException
            StatusLabel.Text = ResourceStrings.GetString(1790374319)
            AppendLog(ResourceStrings.GetString(1790374239))
        Catch ex As Exception
            StatusLabel.Text = ResourceStrings.GetString(1790374262)
            AppendLog(ResourceStrings.GetString(1790375482) & ex.ToString())
        Finally
            _cancellation.Dispose()
            _cancellation = Nothing
            CloseButton.Enabled = True
            CloseButton.Text = ResourceStrings.GetString(1790375544)
            DownloadProgressBar.Value = 0
            DownloadProgressBar.Visible = False
        End Try
        ' This check runs after the cleanup, so its result decides the final state of the Launch
        ' button.
        If Await CheckForUpdateAsync() Then
            LaunchButton.Enabled = False
        End If
    End Function

    ''' <summary>
    ''' If the launch target file is missing, an update is available. Otherwise the normalized ETags
    ''' are compared, but only when both are non-blank and the install record's URL matches the
    ''' manifest URL ignoring case; in every other case no update is reported. Launch is enabled
    ''' only for an installed target with no update pending.
    ''' </summary>
    Private Async Function CheckForUpdateAsync() As Task(Of Boolean)
        If _manifest Is Nothing OrElse _installPath Is Nothing Then
            Return False
        End If

        ' Creates the install folder if it is missing, so loading the install record works on a
        ' first run.
        Directory.CreateDirectory(_installPath)
        Dim artifact As ArtifactInfo = Await _installer.LoadInstallRecordAsync(_installPath, CancellationToken.None)
        Dim targetPath As String = Path.Combine(_installPath, _manifest.ResolveLaunchTarget())
        Dim installed As Boolean = File.Exists(targetPath)
        Dim updateAvailable As Boolean

        If Not installed Then
            updateAvailable = True
        Else
            Dim remoteETag As String = Await _installer.ProbeETagAsync(_manifest.DownloadUrl, CancellationToken.None)
            Dim localETag As String = artifact.ArtifactEtag
            Dim sameUrl As Boolean = String.Equals(artifact.ArtifactUrl, _manifest.DownloadUrl.ToString(), StringComparison.OrdinalIgnoreCase)
            ' Example: remote "abc" with quotes and local abc without quotes both normalize to the
            ' same hash, so no update is reported.
            If (Not String.IsNullOrWhiteSpace(remoteETag) AndAlso Not String.IsNullOrWhiteSpace(localETag)) And sameUrl Then
                Dim remoteHash As String = NormalizeETag(remoteETag)
                Dim localHash As String = NormalizeETag(localETag)
                updateAvailable = Not String.Equals(remoteHash, localHash, StringComparison.OrdinalIgnoreCase)
            Else
                updateAvailable = False
            End If
        End If

        StatusLabel.Text = If(updateAvailable, ResourceStrings.GetString(1790374378), ResourceStrings.GetString(1790374396))

        If Not _statusLogged Then
            AppendLog(If(updateAvailable, ResourceStrings.GetString(1790374378), ResourceStrings.GetString(1790374396)))
            _statusLogged = True
        End If

        LaunchButton.Enabled = installed AndAlso Not updateAvailable
        CloseButton.Enabled = True
        CloseButton.Text = ResourceStrings.GetString(1790375544)
        Return updateAvailable
    End Function

    ''' <summary>
    ''' Both buttons stay disabled while the manifest loads. An exception from loading, from the
    ''' checks or from the automatic download lands in the Catch, which leaves only Close enabled.
    ''' </summary>
    Private Async Function InitializeUpdaterAsync() As Task
        LaunchButton.Enabled = False
        CloseButton.Enabled = False

        Try
            _manifest = Await ResourceJsonLoader.LoadAsync(_manifestSource, CancellationToken.None)
            _installPath = _manifest.ResolveInstallPath(AppContext.BaseDirectory)
            Text = _manifest.Title
            HeaderLabel.Text = _manifest.Title

            Dim recordPath As String = UpdateInstaller.GetInstallRecordPath(_installPath)
            Dim targetPath As String = Path.Combine(_installPath, _manifest.ResolveLaunchTarget())
            Dim hasRecord = File.Exists(recordPath)

            ' A launch target without the install record is left alone. No update check is
            ' made and launching stays disabled.
            If File.Exists(targetPath) AndAlso Not hasRecord Then
                StatusLabel.Text = ResourceStrings.GetString(1790375640)
                AppendLog(ResourceStrings.GetString(1790375678) & Path.GetFileName(_installPath) & ResourceStrings.GetString(1790375608))
                AppendLog(ResourceStrings.GetString(1790375584))
                LaunchButton.Enabled = False
                CloseButton.Enabled = True
                CloseButton.Text = ResourceStrings.GetString(1790375544)
            Else
                ' Reached when the target is missing, or when an install record exists next to it.
                AppendLog(_manifest.Name & ResourceStrings.GetString(1790375535))
                ' AndAlso ensures the check always runs first, and the flag limits the automatic
                ' download to one start.
                If Await CheckForUpdateAsync() AndAlso Not _autoUpdateStarted Then
                    _autoUpdateStarted = True
                    Await DownloadUpdateAsync()
                End If
            End If
        Catch ex As Exception
            StatusLabel.Text = ResourceStrings.GetString(1790375449)
            AppendLog(ResourceStrings.GetString(1790375482) & ex.Message)
            LaunchButton.Enabled = False
            CloseButton.Enabled = True
            CloseButton.Text = ResourceStrings.GetString(1790375544)
        End Try

    End Function

    ''' <summary>
    ''' Async Sub, so callers do not wait for it. After a successful launch the form stays open for
    ''' two seconds with the log line shown, then closes. If the launch fails, the form stays open
    ''' and the error is logged.
    ''' </summary>
    Private Async Sub LaunchAndClose()
        If _manifest Is Nothing OrElse _installPath Is Nothing Then
            Return
        End If

        Try
            _installer.LaunchInstalledProgram(_manifest, _installPath)
            AppendLog(ResourceStrings.GetString(1790375468))
            Await Task.Delay(2000)
            Close()
        Catch ex As Exception
            AppendLog(ResourceStrings.GetString(1790374364) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blank messages are dropped. Each line is built from a resource prefix, the current time in a
    ''' resource format and a separator. The first line replaces the empty text so the log does not
    ''' begin with a newline.
    ''' </summary>
    Private Sub AppendLog(ByVal message As String)
        If String.IsNullOrWhiteSpace(message) Then
            Return
        End If

        Dim line As String = ResourceStrings.GetString(1790374188) & DateTime.Now.ToString(ResourceStrings.GetString(1790374100)) & ResourceStrings.GetString(1790374087) & message
        If LogTextBox.TextLength = 0 Then
            LogTextBox.Text = line
        Else
            LogTextBox.AppendText(Environment.NewLine & line)
        End If
        ' Moving the caret to the end and scrolling to it shows the newest line; the caret is
        ' hidden again afterwards because selecting moves it.
        LogTextBox.SelectionStart = LogTextBox.TextLength
        LogTextBox.ScrollToCaret()
        If LogTextBox.IsHandleCreated Then
            HideCaret(LogTextBox.Handle)
        End If
        SyncLogScrollBar()
        ' After the resync, the bar is pinned to its maximum so it matches the log scrolled to the
        ' bottom.
        If LogScrollBar.Visible AndAlso LogScrollBar.RangeMaximum > 0 Then
            LogScrollBar.Value = LogScrollBar.RangeMaximum
        End If
    End Sub

    ''' <summary>
    ''' Maps the log's line positions onto the bar. Example: Font.Height 15 and client height 100
    ''' give 6 visible lines; 20 lines give a maximum of 14 and a visible bar, while 4 lines give a
    ''' maximum of 0 and a hidden bar.
    ''' </summary>
    Private Sub SyncLogScrollBar()
        If _syncingScroll Then
            Return
        End If
        If Not LogTextBox.IsHandleCreated Then
            Return
        End If
        Try
            _syncingScroll = True
            Dim firstLine As Integer = Math.Max(0, NativeWindowMessages.GetFirstVisibleLine(LogTextBox.Handle))
            ' GetLineFromCharIndex returns the zero-based index of the last line, so adding 1
            ' gives the line count, with a minimum of 1 for empty text.
            Dim lineCount As Integer = Math.Max(1, LogTextBox.GetLineFromCharIndex(LogTextBox.TextLength) + 1)
            Dim lineHeight As Integer = LogTextBox.Font.Height
            ' A zero or negative font height is treated as one visible line, which avoids dividing
            ' by zero.
            Dim visibleLines As Integer = If(lineHeight <= 0, 1, Math.Max(1, LogTextBox.ClientSize.Height \ lineHeight))
            Dim needsScroll = lineCount > visibleLines
            Dim maxValue As Integer = Math.Max(0, lineCount - visibleLines)

            LogScrollBar.Minimum = 0
            LogScrollBar.RangeMaximum = maxValue
            LogScrollBar.PageStep = Math.Max(1, visibleLines)
            LogScrollBar.SmallChange = 1
            ' Clamped because after a resize or text change the first visible line can be past the
            ' new maximum.
            LogScrollBar.Value = Math.Clamp(firstLine, 0, maxValue)
            LogScrollBar.Visible = needsScroll
        Finally
            _syncingScroll = False
        End Try
    End Sub

    Private Sub ApplyScrollBarToLog()
        If _syncingScroll Then
            Return
        End If
        If Not LogTextBox.IsHandleCreated Then
            Return
        End If
        Try
            _syncingScroll = True
            Dim firstLine As Integer = Math.Max(0, NativeWindowMessages.GetFirstVisibleLine(LogTextBox.Handle))
            Dim delta As Integer = LogScrollBar.Value - firstLine
            NativeWindowMessages.ScrollLines(LogTextBox.Handle, delta)
        Finally
            _syncingScroll = False
        End Try
        ' This runs after the guard is released, or the sync would return at once. ScrollLines
        ' sends the scroll, so the sync reads the new first line.
        SyncLogScrollBar()
    End Sub

    ''' <summary>
    ''' Trims the tag, removes a two-character prefix matched by a resource string ignoring case,
    ''' then removes one pair of surrounding double quotes. Both ETags go through the same steps, so
    ''' matching results mean matching stripped values.
    ''' </summary>
    Private Shared Function NormalizeETag(ByVal etag As String) As String
        Dim value As String = etag.Trim()

        If value.StartsWith(ResourceStrings.GetString(1790374092), StringComparison.OrdinalIgnoreCase) Then
            value = value.Substring(2)
        End If

        If value.Length >= 2 AndAlso value(0) = """"c AndAlso value(value.Length - 1) = """"c Then
            value = value.Substring(1, value.Length - 2)
        End If

        ' BitConverter gives uppercase hex pairs joined by dashes. With the dashes removed, a
        ' SHA-256 hash is 64 characters; the first 16 are kept in lowercase.
        Return BitConverter.ToString(SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(value))).Replace("-", String.Empty).Substring(0, 16).ToLowerInvariant()
    End Function

    Private Sub LaunchButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        LaunchAndClose()
    End Sub

    ''' <summary>
    ''' During a download this only cancels, and the download's Finally block puts Close back;
    ''' otherwise it closes the form.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _cancellation IsNot Nothing Then
            _cancellation.Cancel()
        Else
            Close()
        End If
    End Sub

    Private Sub LogTextBox_HandleCreated(ByVal sender As Object, ByVal e As EventArgs)
        WindowThemeHelper.ApplyImmersiveDarkMode(LogTextBox.Handle)
    End Sub

    Private Sub LogTextBox_HandleCreatedForLayout(ByVal sender As Object, ByVal e As EventArgs)
        SyncLogScrollBar()
    End Sub

    Private Sub LogTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        HideCaret(LogTextBox.Handle)
    End Sub

    Private Sub LogTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        HideCaret(LogTextBox.Handle)
    End Sub

    Private Sub LogTextBox_VScroll(ByVal sender As Object, ByVal e As EventArgs)
        SyncLogScrollBar()
    End Sub

    Private Sub LogTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        SyncLogScrollBar()
    End Sub

    Private Sub LogTextBox_Resize(ByVal sender As Object, ByVal e As EventArgs)
        SyncLogScrollBar()
    End Sub

    Private Sub LogScrollBar_Scroll(ByVal sender As Object, ByVal e As EventArgs)
        ApplyScrollBarToLog()
    End Sub

    ''' <summary>
    ''' InitializeUpdaterAsync catches its own exceptions, so awaiting it inside an Async Sub event
    ''' handler leaves no unhandled fault from that code.
    ''' </summary>
    Private Async Sub UpdaterForm_Shown(ByVal sender As Object, ByVal e As EventArgs)
        Await InitializeUpdaterAsync()
    End Sub

    ''' <summary>
    ''' The label shows every non-blank message, and the bar takes only percentages from 0 to 100. A
    ''' message is logged when its phase differs from the last logged phase, or when it is in the
    ''' same phase with no percent or with 0 or 100, and only if it differs from the last logged
    ''' message. Example: same phase at 50 is not logged; the same phase at 100 with new text is
    ''' logged.
    ''' </summary>
    Private Sub OnProgress(ByVal progress As LookupKey)
        If Not String.IsNullOrWhiteSpace(progress.Message()) Then
            StatusLabel.Text = progress.Message()
        End If

        Dim percent As Integer? = progress.Percent()
        If percent.HasValue AndAlso percent.Value >= 0 AndAlso percent.Value <= 100 Then
            DownloadProgressBar.Value = progress.Percent().Value
        End If

        Dim phaseChanged As Boolean = progress.Phase() <> _lastPhase
        Dim atBoundary As Boolean = Not phaseChanged
        If atBoundary Then
            percent = progress.Percent()
            atBoundary = Not percent.HasValue OrElse percent.Value = 0 OrElse percent.Value = 100
        End If
        If atBoundary Then
            phaseChanged = True
        End If

        If phaseChanged AndAlso Not String.Equals(progress.Message(), _lastStatus, StringComparison.Ordinal) Then
            AppendLog(progress.Message())
            _lastStatus = progress.Message()
            ' The phase is recorded only when something is logged, so a phase change with an
            ' unchanged message still counts as a change next time.
            _lastPhase = progress.Phase()
        End If
    End Sub
End Class
