Partial Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbxStatus As System.Windows.Forms.GroupBox
    Friend WithEvents lstEvents As System.Windows.Forms.ListBox
    Friend WithEvents gbxConfig As System.Windows.Forms.GroupBox
    Friend WithEvents btnMonitor As System.Windows.Forms.Button
    Friend WithEvents lblIterationsLabel As System.Windows.Forms.Label
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnPresets As System.Windows.Forms.Button
    Friend WithEvents btnWoWBrowse As System.Windows.Forms.Button
    Friend WithEvents btnPlaylists As System.Windows.Forms.Button
    Friend WithEvents timerMonitor As System.Windows.Forms.Timer
    Friend WithEvents chkStartup As System.Windows.Forms.CheckBox
    Friend WithEvents btnCommitChanges As System.Windows.Forms.Button
    Public WithEvents chkRandom As System.Windows.Forms.CheckBox
    Public WithEvents txtIterations As System.Windows.Forms.TextBox
    Public WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtWoWDir As System.Windows.Forms.TextBox
    Friend WithEvents gbxMonitoring As System.Windows.Forms.GroupBox
    Friend WithEvents txtMonitoring As System.Windows.Forms.TextBox
    Public WithEvents txtWinampDir As System.Windows.Forms.TextBox
    Public WithEvents chkRepeat As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMonitorOptions As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnDeleteEntry As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnDeletePreset As System.Windows.Forms.Button
    Friend WithEvents btnWinampBrowse As System.Windows.Forms.Button
    Friend WithEvents btnSongOptions As System.Windows.Forms.Button
    Public WithEvents chkShowSong As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogSuppress As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dlgPlayFiles As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents chkStartWinamp As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gbxConfig = New System.Windows.Forms.GroupBox()
        Me.gbxMonitoring = New System.Windows.Forms.GroupBox()
        Me.gbxStatus = New System.Windows.Forms.GroupBox()
        Me.btnMonitor = New System.Windows.Forms.Button()
        Me.lstEvents = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMonitoring = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWoWDir = New System.Windows.Forms.TextBox()
        Me.btnWoWBrowse = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtWinampDir = New System.Windows.Forms.TextBox()
        Me.btnWinampBrowse = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDelay = New System.Windows.Forms.TextBox()
        Me.lblIterationsLabel = New System.Windows.Forms.Label()
        Me.txtIterations = New System.Windows.Forms.TextBox()
        Me.lblMonitorOptions = New System.Windows.Forms.Label()
        Me.chkRandom = New System.Windows.Forms.CheckBox()
        Me.chkRepeat = New System.Windows.Forms.CheckBox()
        Me.chkStartup = New System.Windows.Forms.CheckBox()
        Me.chkStartWinamp = New System.Windows.Forms.CheckBox()
        Me.chkLogSuppress = New System.Windows.Forms.CheckBox()
        Me.chkShowSong = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnPlaylists = New System.Windows.Forms.Button()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnPresets = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnDeleteEntry = New System.Windows.Forms.Button()
        Me.btnDeletePreset = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSongOptions = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnCommitChanges = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.timerMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgPlayFiles = New System.Windows.Forms.OpenFileDialog()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.gbxConfig.SuspendLayout()
        Me.gbxMonitoring.SuspendLayout()
        Me.gbxStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxConfig
        '
        Me.gbxConfig.Location = New System.Drawing.Point(8, 8)
        Me.gbxConfig.Name = "gbxConfig"
        Me.gbxConfig.Size = New System.Drawing.Size(624, 290)
        Me.gbxConfig.TabIndex = 0
        Me.gbxConfig.Text = "Settings"
        Me.gbxConfig.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtWoWDir, Me.btnWoWBrowse, Me.Label2, Me.txtWinampDir, Me.btnWinampBrowse, Me.Label7, Me.txtDelay, Me.lblIterationsLabel, Me.txtIterations, Me.lblMonitorOptions, Me.chkRandom, Me.chkRepeat, Me.chkStartup, Me.chkStartWinamp, Me.chkLogSuppress, Me.chkShowSong, Me.Label8, Me.btnPlaylists, Me.btnDefaults, Me.btnPresets, Me.Label3, Me.btnDeleteEntry, Me.btnDeletePreset, Me.Label4, Me.btnSongOptions, Me.Label5, Me.btnCommitChanges, Me.PictureBox1})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "World of Warcraft folder:"
        '
        'txtWoWDir
        '
        Me.txtWoWDir.Location = New System.Drawing.Point(160, 20)
        Me.txtWoWDir.Name = "txtWoWDir"
        Me.txtWoWDir.Size = New System.Drawing.Size(370, 20)
        Me.txtWoWDir.TabIndex = 1
        Me.txtWoWDir.Text = ""
        '
        'btnWoWBrowse
        '
        Me.btnWoWBrowse.Location = New System.Drawing.Point(536, 18)
        Me.btnWoWBrowse.Name = "btnWoWBrowse"
        Me.btnWoWBrowse.Size = New System.Drawing.Size(80, 24)
        Me.btnWoWBrowse.TabIndex = 2
        Me.btnWoWBrowse.Text = "Browse..."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Winamp application:"
        '
        'txtWinampDir
        '
        Me.txtWinampDir.Location = New System.Drawing.Point(160, 48)
        Me.txtWinampDir.Name = "txtWinampDir"
        Me.txtWinampDir.Size = New System.Drawing.Size(370, 20)
        Me.txtWinampDir.TabIndex = 4
        Me.txtWinampDir.Text = ""
        '
        'btnWinampBrowse
        '
        Me.btnWinampBrowse.Location = New System.Drawing.Point(536, 46)
        Me.btnWinampBrowse.Name = "btnWinampBrowse"
        Me.btnWinampBrowse.Size = New System.Drawing.Size(80, 24)
        Me.btnWinampBrowse.TabIndex = 5
        Me.btnWinampBrowse.Text = "Browse..."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 79)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Delay (50-4500 ms):"
        '
        'txtDelay
        '
        Me.txtDelay.Location = New System.Drawing.Point(160, 76)
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(60, 20)
        Me.txtDelay.TabIndex = 7
        Me.txtDelay.Text = ""
        '
        'lblIterationsLabel
        '
        Me.lblIterationsLabel.Location = New System.Drawing.Point(240, 79)
        Me.lblIterationsLabel.Name = "lblIterationsLabel"
        Me.lblIterationsLabel.Size = New System.Drawing.Size(130, 16)
        Me.lblIterationsLabel.TabIndex = 8
        Me.lblIterationsLabel.Text = "Iterations (0-90):"
        '
        'txtIterations
        '
        Me.txtIterations.Location = New System.Drawing.Point(370, 76)
        Me.txtIterations.Name = "txtIterations"
        Me.txtIterations.Size = New System.Drawing.Size(60, 20)
        Me.txtIterations.TabIndex = 9
        Me.txtIterations.Text = ""
        '
        'lblMonitorOptions
        '
        Me.lblMonitorOptions.Location = New System.Drawing.Point(8, 107)
        Me.lblMonitorOptions.Name = "lblMonitorOptions"
        Me.lblMonitorOptions.Size = New System.Drawing.Size(150, 16)
        Me.lblMonitorOptions.TabIndex = 10
        Me.lblMonitorOptions.Text = "Options:"
        '
        'chkRandom
        '
        Me.chkRandom.Location = New System.Drawing.Point(160, 104)
        Me.chkRandom.Name = "chkRandom"
        Me.chkRandom.Size = New System.Drawing.Size(150, 20)
        Me.chkRandom.TabIndex = 11
        Me.chkRandom.Text = "Random (shuffle)"
        '
        'chkRepeat
        '
        Me.chkRepeat.Location = New System.Drawing.Point(310, 104)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(110, 20)
        Me.chkRepeat.TabIndex = 12
        Me.chkRepeat.Text = "Repeat"
        '
        'chkStartup
        '
        Me.chkStartup.Location = New System.Drawing.Point(420, 104)
        Me.chkStartup.Name = "chkStartup"
        Me.chkStartup.Size = New System.Drawing.Size(196, 20)
        Me.chkStartup.TabIndex = 13
        Me.chkStartup.Text = "Start monitoring at startup"
        '
        'chkStartWinamp
        '
        Me.chkStartWinamp.Location = New System.Drawing.Point(160, 126)
        Me.chkStartWinamp.Name = "chkStartWinamp"
        Me.chkStartWinamp.Size = New System.Drawing.Size(150, 20)
        Me.chkStartWinamp.TabIndex = 14
        Me.chkStartWinamp.Text = "Start Winamp"
        '
        'chkLogSuppress
        '
        Me.chkLogSuppress.Location = New System.Drawing.Point(310, 126)
        Me.chkLogSuppress.Name = "chkLogSuppress"
        Me.chkLogSuppress.Size = New System.Drawing.Size(110, 20)
        Me.chkLogSuppress.TabIndex = 15
        Me.chkLogSuppress.Text = "Suppress log"
        '
        'chkShowSong
        '
        Me.chkShowSong.Location = New System.Drawing.Point(420, 126)
        Me.chkShowSong.Name = "chkShowSong"
        Me.chkShowSong.Size = New System.Drawing.Size(196, 20)
        Me.chkShowSong.TabIndex = 16
        Me.chkShowSong.Text = "Show song title"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 161)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Playlists:"
        '
        'btnPlaylists
        '
        Me.btnPlaylists.Location = New System.Drawing.Point(160, 156)
        Me.btnPlaylists.Name = "btnPlaylists"
        Me.btnPlaylists.Size = New System.Drawing.Size(120, 26)
        Me.btnPlaylists.TabIndex = 18
        Me.btnPlaylists.Text = "Add/Edit Entry..."
        '
        'btnDefaults
        '
        Me.btnDefaults.Location = New System.Drawing.Point(286, 156)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(120, 26)
        Me.btnDefaults.TabIndex = 19
        Me.btnDefaults.Text = "Default Music..."
        '
        'btnPresets
        '
        Me.btnPresets.Location = New System.Drawing.Point(412, 156)
        Me.btnPresets.Name = "btnPresets"
        Me.btnPresets.Size = New System.Drawing.Size(100, 26)
        Me.btnPresets.TabIndex = 20
        Me.btnPresets.Text = "Presets..."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 16)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Delete (hold SHIFT):"
        '
        'btnDeleteEntry
        '
        Me.btnDeleteEntry.Location = New System.Drawing.Point(160, 188)
        Me.btnDeleteEntry.Name = "btnDeleteEntry"
        Me.btnDeleteEntry.Size = New System.Drawing.Size(120, 26)
        Me.btnDeleteEntry.TabIndex = 22
        Me.btnDeleteEntry.Text = "Delete Entry"
        '
        'btnDeletePreset
        '
        Me.btnDeletePreset.Location = New System.Drawing.Point(286, 188)
        Me.btnDeletePreset.Name = "btnDeletePreset"
        Me.btnDeletePreset.Size = New System.Drawing.Size(120, 26)
        Me.btnDeletePreset.TabIndex = 23
        Me.btnDeletePreset.Text = "Delete Preset"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 225)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 16)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Song title display:"
        '
        'btnSongOptions
        '
        Me.btnSongOptions.Location = New System.Drawing.Point(160, 220)
        Me.btnSongOptions.Name = "btnSongOptions"
        Me.btnSongOptions.Size = New System.Drawing.Size(120, 26)
        Me.btnSongOptions.TabIndex = 25
        Me.btnSongOptions.Text = "Song Title Options..."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 257)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 16)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Configuration file:"
        '
        'btnCommitChanges
        '
        Me.btnCommitChanges.Location = New System.Drawing.Point(160, 252)
        Me.btnCommitChanges.Name = "btnCommitChanges"
        Me.btnCommitChanges.Size = New System.Drawing.Size(246, 26)
        Me.btnCommitChanges.TabIndex = 27
        Me.btnCommitChanges.Text = "Save or Revert Changes..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(536, 188)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(80, 90)
        Me.PictureBox1.TabIndex = 28
        Me.PictureBox1.TabStop = False
        '
        'gbxMonitoring
        '
        Me.gbxMonitoring.Location = New System.Drawing.Point(8, 8)
        Me.gbxMonitoring.Name = "gbxMonitoring"
        Me.gbxMonitoring.Size = New System.Drawing.Size(624, 290)
        Me.gbxMonitoring.TabIndex = 1
        Me.gbxMonitoring.Text = "Monitoring"
        Me.gbxMonitoring.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label6, Me.txtMonitoring})
        Me.gbxMonitoring.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(300, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Last command read from the WTF file:"
        '
        'txtMonitoring
        '
        Me.txtMonitoring.Location = New System.Drawing.Point(8, 40)
        Me.txtMonitoring.Name = "txtMonitoring"
        Me.txtMonitoring.Size = New System.Drawing.Size(608, 242)
        Me.txtMonitoring.TabIndex = 1
        Me.txtMonitoring.Text = ""
        Me.txtMonitoring.Multiline = True
        Me.txtMonitoring.ReadOnly = True
        Me.txtMonitoring.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'btnMonitor
        '
        Me.btnMonitor.Location = New System.Drawing.Point(8, 306)
        Me.btnMonitor.Name = "btnMonitor"
        Me.btnMonitor.Size = New System.Drawing.Size(624, 32)
        Me.btnMonitor.TabIndex = 2
        Me.btnMonitor.Text = "Start or Stop Monitoring"
        '
        'gbxStatus
        '
        Me.gbxStatus.Location = New System.Drawing.Point(8, 346)
        Me.gbxStatus.Name = "gbxStatus"
        Me.gbxStatus.Size = New System.Drawing.Size(624, 206)
        Me.gbxStatus.TabIndex = 3
        Me.gbxStatus.Text = "Log"
        Me.gbxStatus.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstEvents})
        '
        'lstEvents
        '
        Me.lstEvents.Location = New System.Drawing.Point(8, 20)
        Me.lstEvents.Name = "lstEvents"
        Me.lstEvents.Size = New System.Drawing.Size(608, 178)
        Me.lstEvents.TabIndex = 0
        Me.lstEvents.HorizontalScrollbar = True
        '
        'dlgPlayFiles
        '
        Me.dlgPlayFiles.Filter = "All files (*.*)|*.*"
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.Filter = "All files (*.*)|*.*"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 560)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.gbxConfig, Me.gbxMonitoring, Me.btnMonitor, Me.gbxStatus})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.Text = "WoWAMP"
        Me.gbxConfig.ResumeLayout(False)
        Me.gbxMonitoring.ResumeLayout(False)
        Me.gbxStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
