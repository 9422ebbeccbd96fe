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
#End Region
End Class
