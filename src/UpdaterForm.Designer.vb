Partial Class UpdaterForm
    Inherits ThemedForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(UpdaterForm))

        HeaderLabel = New ImageTextPainter()
        SubtitleLabel = New ImageTextPainter()
        DividerLabel = New DividedLabel()
        StatusLabel = New ImageTextPainter()
        DownloadProgressBar = New ColoredBackgroundPainter()
        LogTextBox = New RoundedPanel()
        LogScrollBar = New ScrollBarControl()
        UpdateButton = New RoundedBorderPainter()
        LaunchButton = New RoundedBorderPainter()
        AuxiliaryButton = New RoundedBorderPainter()
        CloseButton = New RoundedBorderPainter()
        SuspendLayout()
        ' 
        ' HeaderLabel
        ' 
        HeaderLabel.AutoSize = True
        HeaderLabel.Font = New Font(ResourceStrings.GetString(1790374133), 16.0F, FontStyle.Bold)
        HeaderLabel.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        HeaderLabel.Location = New Point(16, 14)
        HeaderLabel.Name = ResourceStrings.GetString(1790374116)
        HeaderLabel.Size = New Size(214, 45)
        HeaderLabel.TabIndex = 0
        HeaderLabel.Text = ResourceStrings.GetString(1790374039)
        ' 
        ' SubtitleLabel
        ' 
        SubtitleLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        SubtitleLabel.AutoEllipsis = True
        SubtitleLabel.Font = New Font(ResourceStrings.GetString(1790374133), 9.75F)
        SubtitleLabel.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        SubtitleLabel.Location = New Point(18, 52)
        SubtitleLabel.Name = ResourceStrings.GetString(1790374021)
        SubtitleLabel.Size = New Size(712, 26)
        SubtitleLabel.TabIndex = 1
        SubtitleLabel.TextAlign = ContentAlignment.MiddleLeft
        SubtitleLabel.Visible = False
        ' 
        ' DividerLabel
        ' 
        DividerLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        DividerLabel.Location = New Point(18, 86)
        DividerLabel.Name = ResourceStrings.GetString(1790374067)
        DividerLabel.Size = New Size(712, 24)
        DividerLabel.TabIndex = 2
        ' 
        ' StatusLabel
        ' 
        StatusLabel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        StatusLabel.AutoSize = True
        StatusLabel.Font = New Font(ResourceStrings.GetString(1790374133), 9.75F)
        StatusLabel.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        StatusLabel.Location = New Point(18, 310)
        StatusLabel.Name = ResourceStrings.GetString(1790374061)
        StatusLabel.Size = New Size(65, 28)
        StatusLabel.TabIndex = 5
        StatusLabel.Text = ResourceStrings.GetString(1790373981)
        ' 
        ' DownloadProgressBar
        ' 
        DownloadProgressBar.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        DownloadProgressBar.Location = New Point(18, 345)
        DownloadProgressBar.Name = ResourceStrings.GetString(1790373953)
        DownloadProgressBar.Size = New Size(712, 28)
        DownloadProgressBar.TabIndex = 6
        ' 
        ' LogTextBox
        ' 
        LogTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LogTextBox.BackColor = Color.FromArgb(CByte(17), CByte(21), CByte(27))
        LogTextBox.ForeColor = Color.FromArgb(CByte(250), CByte(250), CByte(250))
        LogTextBox.Location = New Point(18, 100)
        LogTextBox.Name = ResourceStrings.GetString(1790374015)
        LogTextBox.InnerPadding = New Padding(4)
        LogTextBox.ReadOnly = True
        LogTextBox.Size = New Size(696, 208)
        LogTextBox.TabIndex = 3
        ' 
        ' LogScrollBar
        ' 
        LogScrollBar.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        LogScrollBar.Location = New Point(718, 100)
        LogScrollBar.Name = ResourceStrings.GetString(1790373984)
        LogScrollBar.Size = New Size(12, 208)
        LogScrollBar.TabIndex = 4
        LogScrollBar.TabStop = False
        LogScrollBar.SetThumbColor(Color.FromArgb(CByte(90), CByte(98), CByte(112)))
        LogScrollBar.SetPressedColor(Color.FromArgb(CByte(132), CByte(140), CByte(156)))
        LogScrollBar.SetHoverColor(Color.FromArgb(CByte(112), CByte(120), CByte(136)))
        LogScrollBar.SetTrackColor(Color.FromArgb(CByte(22), CByte(26), CByte(32)))
        ' 
        ' UpdateButton
        ' 
        UpdateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        UpdateButton.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        UpdateButton.Location = New Point(372, 387)
        UpdateButton.Name = ResourceStrings.GetString(1790373919)
        UpdateButton.Size = New Size(110, 34)
        UpdateButton.TabIndex = 8
        UpdateButton.Text = ResourceStrings.GetString(1790373903)
        UpdateButton.Visible = False
        ' 
        ' LaunchButton
        ' 
        LaunchButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LaunchButton.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        LaunchButton.Location = New Point(488, 387)
        LaunchButton.Name = ResourceStrings.GetString(1790373936)
        LaunchButton.Size = New Size(110, 34)
        LaunchButton.TabIndex = 9
        LaunchButton.Text = ResourceStrings.GetString(1790373920)
        ' 
        ' AuxiliaryButton
        ' 
        AuxiliaryButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        AuxiliaryButton.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        AuxiliaryButton.Location = New Point(226, 387)
        AuxiliaryButton.Name = ResourceStrings.GetString(1790374869)
        AuxiliaryButton.Size = New Size(140, 34)
        AuxiliaryButton.TabIndex = 7
        AuxiliaryButton.Text = ResourceStrings.GetString(1790374849)
        AuxiliaryButton.Visible = False
        ' 
        ' CloseButton
        ' 
        CloseButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CloseButton.ForeColor = Color.FromArgb(CByte(254), CByte(254), CByte(254))
        CloseButton.Location = New Point(604, 387)
        CloseButton.Name = ResourceStrings.GetString(1790374911)
        CloseButton.Size = New Size(126, 34)
        CloseButton.TabIndex = 10
        CloseButton.Text = ResourceStrings.GetString(1790375544)
        ' 
        ' UpdaterForm
        ' 
        AutoScaleDimensions = New SizeF(11.0F, 22.0F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(748, 437)
        Controls.Add(CloseButton)
        Controls.Add(LaunchButton)
        Controls.Add(UpdateButton)
        Controls.Add(AuxiliaryButton)
        Controls.Add(DownloadProgressBar)
        Controls.Add(StatusLabel)
        Controls.Add(LogScrollBar)
        Controls.Add(LogTextBox)
        Controls.Add(DividerLabel)
        Controls.Add(SubtitleLabel)
        Controls.Add(HeaderLabel)
        SetIcon(CType(resources.GetObject(ResourceStrings.GetString(1790374895)), Icon))
        MinimumSize = New Size(620, 380)
        Name = ResourceStrings.GetString(1790374812)
        StartPosition = FormStartPosition.CenterScreen
        Text = ResourceStrings.GetString(1790374799)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Private HeaderLabel As ImageTextPainter
    Private SubtitleLabel As ImageTextPainter
    Private DividerLabel As DividedLabel
    Private StatusLabel As ImageTextPainter
    Private DownloadProgressBar As ColoredBackgroundPainter
    Private LogTextBox As RoundedPanel
    Private LogScrollBar As ScrollBarControl
    Private UpdateButton As RoundedBorderPainter
    Private LaunchButton As RoundedBorderPainter
    Private AuxiliaryButton As RoundedBorderPainter
    Private CloseButton As RoundedBorderPainter
End Class
