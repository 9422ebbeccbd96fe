' Runs the main window, which edits a shared configuration and, while monitoring, repeatedly reads
' a text file under WADirWoW, turns the command found there into a WADoCommand call, and reports
' progress in txtMonitoring and the lstEvents log. Settings live in module-level WA* variables.
' The check boxes, text boxes and dialogs write those variables and set WAChangesMade.
' ASaveConfigurationFile writes them out through AddConfig and SaveConfigFile, and
' AReadConfigurationFile restores both them and the controls from LoadConfigFile. Closing the
' form, committing changes and starting monitoring each check WAChangesMade first and ask whether
' to save or reload. Each timerMonitor tick parses the file, may hold a command back for a number
' of ticks, and repaints the status only when it changed.
Imports System.IO, System.Runtime.InteropServices.Marshal, System.Runtime.InteropServices, System.Threading
Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' STAThread is required by Windows Forms for the common file dialogs and message boxes that
    ''' this form opens.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm)
    End Sub

    ''' <summary>
    ''' Runs on Closing, before the form is gone, so setting e.Cancel can still keep the window
    ''' open.
    ''' </summary>
    Private Sub mainform_exit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SaveCacheFile()
        ' The focused text box may never raise Leave before the form closes, so the iteration and
        ' delay boxes are validated here. This can still set WAChangesMade in time for the prompt
        ' below.
        AUpdateDelayIter()

        'See if user wants to save changes 
        If WAChangesMade = True Then
            Dim intMsgBoxReply = MsgBox("You have made changes to your configuration.  To overwrite the old configuration file, press ""Yes"".  If you wish to exit anyway, press ""No"".  If you wish to cancel, press ""Cancel"".", MsgBoxStyle.YesNoCancel, "Overwrite Changes?")
            ' bCloseApp is assigned to e.Cancel. It is True only for Cancel, so Yes and No both
            ' let the close go ahead, and Yes writes the configuration file first.
            Dim bCloseApp As Boolean
            If intMsgBoxReply = MsgBoxResult.Yes Or intMsgBoxReply = MsgBoxResult.No Then
                If intMsgBoxReply = MsgBoxResult.Yes Then ASaveConfigurationFile()
                bCloseApp = False
            ElseIf intMsgBoxReply = MsgBoxResult.Cancel Then
                bCloseApp = True
            End If
            e.Cancel = bCloseApp
        End If
    End Sub
    Private Sub btnWoWBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWoWBrowse.Click
        ' Seeds the dialog with the directory of the current text so browsing starts where the
        ' user last pointed. FileName is cleared so an old selection is not reused.
        Dim strPath = GetPath(txtWoWDir.Text)
        ALog("User Browsing for New WoW Directory")
        If Not strPath = "" Then
            dlgOpenFile.InitialDirectory = strPath
            dlgOpenFile.FileName = ""
        End If
        dlgOpenFile.Title = "Browse for WoW Application (wow.exe)"
        Dim dlgResult = dlgOpenFile.ShowDialog
        ' Only the directory part of the chosen file is kept. WADirWoW therefore holds a
        ' directory, which ACheckforWTF then combines with WADirWTF and WAFileWTF.
        strPath = Trim(GetPath(dlgOpenFile.FileName))
        If Not dlgResult = DialogResult.Cancel Then
            txtWoWDir.Text = strPath
            WADirWoW = txtWoWDir.Text
            ACheckforWTF()
        Else
            ALog("User cancelled change to WoW Directory pointer.", 3)
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent is called here rather than in New. The form is shown and refreshed
    ''' before configuration is read, so the log list is visible while loading messages are added.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeComponent()
        Show()
        Refresh()
        AReadConfigurationFile()
        ' An indent of -1 gives a timestamped line that ALog writes even when WASuppressLog is on.
        ALog("Loading Cache File...", -1)
        Dim intCacheResults As Integer = LoadCacheFile()
        ' LoadCacheFile returns -1 when no cache file exists and otherwise the number of entries.
        ' The branches only choose between "entries" and "entry", so 0 and 2 read as plural and 1
        ' as singular.
        If intCacheResults = -1 Then
            ALog("No Cache File Found.", 3)
        ElseIf intCacheResults > 1 Or intCacheResults = 0 Then
            ALog("Loaded " & intCacheResults & " cached entries.", 3)
        Else
            ALog("Loaded " & intCacheResults & " cached entry.", 3)
        End If

        Refresh()

        ' chkStartup was set by AReadConfigurationFile above. When it is checked, monitoring
        ' starts at once and the window opens minimized with a taskbar button.
        If chkStartup.Checked = True Then
            ATimerStart()
            ShowInTaskbar = True
            WindowState = FormWindowState.Minimized
        End If


    End Sub
    ''' <summary>
    ''' Sets the module flag WAValidWTF that timerMonitor_Tick reads before opening the file. The
    ''' path is plain concatenation with no separator added, so WADirWoW and WADirWTF must already
    ''' end in one.
    ''' </summary>
    Private Sub ACheckforWTF()
        Dim strFileContents As String = ""
        Dim checkFile As Boolean = File.Exists(WADirWoW & WADirWTF & WAFileWTF)
        If checkFile = False Then
            WAValidWTF = False
            ALog("Could not find " & WAFileWTF & " in " & WADirWoW & WADirWTF & CrLf, 3)
        Else
            WAValidWTF = True
            ALog("Found " & WAFileWTF & " in  " & WADirWoW & WADirWTF & CrLf, 3)
        End If

    End Sub
    ''' <summary>
    ''' Validates both text boxes into WAIterations and WADelay and writes the cleaned values back
    ''' into the boxes. It sets WAChangesMade only when a stored value actually changes.
    ''' </summary>
    Private Sub AUpdateDelayIter()
        Dim intTempInput As Integer
        Dim intTempOriginal As Integer
        Dim bChangeWarning As Boolean = False

        'start iterations code
        intTempOriginal = WAIterations
        ' Val reads only a leading number, so "abc" becomes 0 and is then raised to
        ' WAMinIterations. "12x" becomes 12.
        intTempInput = CInt(Val(txtIterations.Text))
        If intTempInput > WAMaxIterations Then
            intTempInput = WAMaxIterations
        End If
        If intTempInput < WAMinIterations Then
            intTempInput = WAMinIterations
        End If
        WAIterations = intTempInput
        ' Str puts a leading space before non-negative numbers, so Trim is needed to keep the box
        ' text clean.
        txtIterations.Text = Trim(Str(intTempInput))
        If WAIterations <> intTempOriginal Then
            WAChangesMade = True
            bChangeWarning = True
        End If

        'start delay code
        intTempOriginal = WADelay
        intTempInput = CInt(Val(txtDelay.Text))
        If intTempInput > WAMaxDelay Then
            intTempInput = WAMaxDelay
        End If
        If intTempInput < WAMinDelay Then
            intTempInput = WAMinDelay
        End If
        WADelay = intTempInput
        txtDelay.Text = Trim(Str(intTempInput))

        If WADelay <> intTempOriginal Then
            WAChangesMade = True
            bChangeWarning = True
        End If

        If bChangeWarning = True Then
            ALog("Delay set to " & WAIterations & " iteration(s) of " & WADelay & " milliseconds each.")
            ' Worked example: with 3 iterations of 500 ms, the log reads "0-500 ms (direct
            ' command); 1500-2000 ms (interactive command)". A direct command waits at most one
            ' timer interval, while an interactive one waits WAIterations intervals plus up to one
            ' more.
            ALog("Responsiveness: 0-" & WADelay & " ms (direct command); " & WAIterations * WADelay & "-" & (WAIterations * WADelay) + WADelay & " ms (interactive command)", 4)
        End If


    End Sub
    Private Sub txtIterations_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIterations.Leave
        AUpdateDelayIter()
    End Sub
    Private Sub txtDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.Leave
        AUpdateDelayIter()
    End Sub
    ''' <summary>
    ''' The timer interval equals WADelay, so one iteration counted in timerMonitor_Tick lasts one
    ''' tick.
    ''' </summary>
    Private Sub ATimerStart()
        timerMonitor.Interval = WADelay
        timerMonitor.Start()
        ' Only when WAStartWinamp is on does this look for a window of class WINAMP_CLASSNAME,
        ' launching WAFileWinamp if none is found.
        If timerMonitor.Enabled = True And WAStartWinamp = True Then
            Const ClassName As String = WINAMP_CLASSNAME
            Dim ApplicationHandle As New IntPtr
            Dim intVar As Object
            Dim objWinampProc As Object
            ApplicationHandle = MediaPlayer.FindWindow(ClassName, Nothing)
            If ApplicationHandle.ToInt32 = 0 Then
                If WAStartWinamp = True Then
                    ' The quoted executable path is given the same class name on its command line
                    ' that FindWindow searches for below. The program is started minimized without
                    ' focus and without waiting for it.
                    objWinampProc = Shell("""" & WAFileWinamp & """" & " /class=""" & ClassName & """", AppWinStyle.MinimizedNoFocus, False)
                End If
                ' Polls up to 10 times with Sleep(500) between tries. The loop exits early once
                ' the handle is non-zero and never runs a body for intVar = 10. A final Sleep
                ' follows. All of this blocks the UI thread while it waits.
                For intVar = 0 To 10
                    If intVar = 10 Or Not (ApplicationHandle.ToInt32 = 0) Then
                        Exit For
                    End If
                    ApplicationHandle = MediaPlayer.FindWindow(ClassName, Nothing)
                    Sleep(500)

                Next intVar
                Sleep(500)

            End If
        End If
        gbxConfig.Hide()
        gbxMonitoring.Show()
        ' Clearing the last zone and minimap makes the first status report of this session start
        ' from blank values rather than those of a previous run.
        WALastZone = ""
        WALastMinimap = ""


        ALog("Monitoring of " & WAFileWTF & " Started.")
    End Sub
    Private Sub ATimerStop()
        timerMonitor.Stop()
        ' Clearing the cached status text ensures the first tick after a restart always repaints
        ' txtMonitoring, even if the new message equals the old one.
        strLastTickMessage = ""
        gbxConfig.Show()
        gbxMonitoring.Hide()
        ALog("Monitoring of " & WAFileWTF & " Stopped.")
    End Sub
    ''' <summary>
    ''' Adds one line to lstEvents. An Indent below 1 prefixes a timestamp, and a positive Indent
    ''' prefixes that many spaces. When WASuppressLog is on, only calls with a negative Indent are
    ''' written, so -1 is used for messages that must always appear.
    ''' </summary>
    Private Sub ALog(ByVal Message As String, Optional ByVal Indent As Integer = 0)

        If WASuppressLog = True And Indent > -1 Then
            Return
        End If

        'timestamp if indent < 1, otherwise indent n spaces
        Dim iIndentCounter As Integer
        If Indent < 1 Then
            ' The "hh:mmt" format gives a 12-hour time with a one-letter AM/PM designator, for
            ' example "[03:45P] Message".
            Message = "[" & Format(TimeOfDay, "hh:mmt") & "] " & Message
        Else
            For iIndentCounter = 1 To Indent
                Message = " " & Message
            Next
        End If

        'add message
        Dim boolAutoScroll As Object
        Dim objScrollTo As Object = lstEvents.TopIndex
        ' Auto-scroll happens only if the last item is visible before the add. Example: TopIndex
        ' 10, height 200 and item height 13 give 15 visible rows (Int of 15.38). With 25 items, 10
        ' + 15 >= 25, so the list follows. After the add, TopIndex becomes 26 - 15 = 11.
        Dim objVisible As Object = Int(lstEvents.Height / lstEvents.ItemHeight)
        Dim objListLength As Object = lstEvents.Items.Count - 1
        boolAutoScroll = False
        If objScrollTo + objVisible >= objListLength + 1 Then
            boolAutoScroll = True
        Else
            boolAutoScroll = False
        End If
        lstEvents.Items.Add(Message)

        'remove oldest message
        If lstEvents.Items.Count > 1000 Then lstEvents.Items.RemoveAt(0)

        'top index
        If boolAutoScroll = True Then
            lstEvents.TopIndex = CInt(lstEvents.Items.Count - objVisible)
        End If


    End Sub
    ''' <summary>
    ''' Writes every setting under WADefaultKey through AddConfig and then persists it all with
    ''' SaveConfigFile. Booleans are stored as "YES" or "NO", which AReadConfigurationFile reads
    ''' back by their first letter.
    ''' </summary>
    Private Sub ASaveConfigurationFile()
        Dim bAddCfgResult As Boolean = True

        ' Str leaves a leading space on these two numbers, while H and V below are trimmed.
        ' AReadConfigurationFile reads all of them with Val, which skips leading spaces.
        bAddCfgResult = AddConfig(WADefaultKey, cfgIterations, Str(WAIterations))
        bAddCfgResult = AddConfig(WADefaultKey, cfgDelay, Str(WADelay))
        bAddCfgResult = AddConfig(WADefaultKey, cfgWoWDir, WADirWoW)
        bAddCfgResult = AddConfig(WADefaultKey, cfgFileWinamp, WAFileWinamp)
        bAddCfgResult = AddConfig(WADefaultKey, cfgWoWDir, WADirWoW)
        bAddCfgResult = AddConfig(WADefaultKey, cfgShowSongIn, WAShowSongIn)
        bAddCfgResult = AddConfig(WADefaultKey, cfgShowSongOut, WAShowSongOut)
        bAddCfgResult = AddConfig(WADefaultKey, cfgShowSongAlpha, WAShowSongAlpha)
        Select Case WASuppressLog
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgSuppressLog, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgSuppressLog, "YES")
        End Select
        Select Case WARandom
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgRandom, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgRandom, "YES")
        End Select
        Select Case WAStartup
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgStartup, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgStartup, "YES")
        End Select
        Select Case WAStartWinamp
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgStartWinamp, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgStartWinamp, "YES")
        End Select
        Select Case WARepeat
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgRepeat, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgRepeat, "YES")
        End Select
        Select Case WAShowSong
            Case False
                bAddCfgResult = AddConfig(WADefaultKey, cfgShowSong, "NO")
            Case True
                bAddCfgResult = AddConfig(WADefaultKey, cfgShowSong, "YES")
        End Select

        AddConfig(WADefaultKey, cfgShowSongH, Trim(Str(WAShowSongH)))
        AddConfig(WADefaultKey, cfgShowSongV, Trim(Str(WAShowSongV)))


        ' SaveConfigFile returns a possibly multi-line report, which ALogReturnValues splits into
        ' indented log lines. WAChangesMade is cleared whatever the report says.
        Dim strReturnMessage As String = SaveConfigFile()
        ALogReturnValues(strReturnMessage)
        WAChangesMade = False
    End Sub
    ''' <summary>
    ''' Loads the file, then pushes each setting into both its WA* variable and its control, falling
    ''' back to the WADefault* value when GetSetting finds nothing stored.
    ''' </summary>
    Private Sub AReadConfigurationFile()
        ALog("Reading Configuration Data", -1)
        Dim strReturnMessage As String = ""

        strReturnMessage = LoadConfigFile()
        ALogReturnValues(strReturnMessage)

        txtIterations.Text = GetSetting(cfgIterations, WADefaultIterations)
        txtDelay.Text = GetSetting(cfgDelay, WADefaultDelay)

        ' Runs the same clamping as a manual edit, so values from the file outside the allowed
        ' range are corrected before use.
        AUpdateDelayIter()

        WADirWoW = GetSetting(cfgWoWDir, WADefaultDirWoW)
        txtWoWDir.Text = WADirWoW
        ACheckforWTF()

        WAFileWinamp = GetSetting(cfgFileWinamp, WADefaultFileWinamp)
        txtWinampDir.Text = WAFileWinamp
        ACheckForWinamp()

        ' Only the first character is tested, and the test is case-sensitive, so "YES" and "Y"
        ' mean true and anything else false. Substring(0, 1) needs GetSetting to return at least
        ' one character.
        If GetSetting(cfgRandom, WADefaultRandom).Substring(0, 1) = "Y" Then
            ' Assigning Checked raises CheckedChanged when the state changes, and those handlers
            ' set WAChangesMade. The reset at the end of this method undoes that.
            chkRandom.Checked = True
            WARandom = True
        Else
            chkRandom.Checked = False
            WARandom = False
        End If

        If GetSetting(cfgStartup, WADefaultStartup).Substring(0, 1) = "Y" Then
            chkStartup.Checked = True
            WAStartup = True
        Else
            chkStartup.Checked = False
            WAStartup = False
        End If

        If GetSetting(cfgStartWinamp, WADefaultStartWinamp).Substring(0, 1) = "Y" Then
            chkStartWinamp.Checked = True
            WAStartWinamp = True
        Else
            chkStartWinamp.Checked = False
            WAStartWinamp = False
        End If


        If GetSetting(cfgRepeat, WADefaultRepeat).Substring(0, 1) = "Y" Then
            chkRepeat.Checked = True
            WARepeat = True
        Else
            chkRepeat.Checked = False
            WARepeat = False
        End If

        If GetSetting(cfgSuppressLog, WADefaultSuppressLog).Substring(0, 1) = "Y" Then
            chkLogSuppress.Checked = True
            WASuppressLog = True
        Else
            chkLogSuppress.Checked = False
            WASuppressLog = False
        End If

        If GetSetting(cfgShowSong, WADefaultShowSong).Substring(0, 1) = "Y" Then
            chkShowSong.Checked = True
            WAShowSong = True
        Else
            chkShowSong.Checked = False
            WAShowSong = False
        End If

        WAShowSongH = CInt(Val(GetSetting(cfgShowSongH, WADefaultShowSongH)))
        WAShowSongV = CInt(Val(GetSetting(cfgShowSongV, WADefaultShowSongV)))
        WAShowSongAlpha = CInt(Val(GetSetting(cfgShowSongAlpha, WADefaultShowSongAlpha)))
        WAShowSongIn = GetSetting(cfgShowSongIn, WADefaultShowSongIn)
        WAShowSongOut = GetSetting(cfgShowSongOut, WADefaultShowSongOut)

        ALog("Finished Reading Configuration Data.", -1)
        ' A missing configuration file leaves WAChangesMade True, so closing or starting
        ' monitoring offers to write one. Otherwise freshly loaded values count as unchanged.
        If File.Exists(WAAppDir + WAFileConfig) = False Then
            WAChangesMade = True
        Else
            WAChangesMade = False
        End If


    End Sub

    ''' <summary>
    ''' Toggles monitoring. Stopping is immediate. Starting with unsaved changes first asks whether
    ''' to save them (Yes), reload the saved file and discard them (No), or abort (Cancel).
    ''' </summary>
    Private Sub btnMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonitor.Click
        Dim intMsgBoxReply As Object
        Dim comReturnMsg

        ALog("User changed WoWAMP Monitoring Mode.")

        If timerMonitor.Enabled = True Then
            ATimerStop()
        ElseIf WAChangesMade = False Then
            ATimerStart()
            If WAStartWinamp = True Then
                comReturnMsg = MediaPlayer.FindWinampWindow()
            End If
        Else
            intMsgBoxReply = MsgBox("Changes may have been made to your configuration file.  If you would like to keep those charges, select 'Yes'.  If you would like to discard those changes, select 'No'.  If you would like to cancel this operation, select 'Cancel'.", MsgBoxStyle.YesNoCancel, "Keep Changes?")
            If intMsgBoxReply = MsgBoxResult.Yes Then
                ASaveConfigurationFile()
                ATimerStart()
            ElseIf intMsgBoxReply = MsgBoxResult.No Then
                ' Reloading before starting ensures the monitor runs with the values on disk, not
                ' with the discarded edits.
                AReadConfigurationFile()
                ATimerStart()
            Else
                ALog("User cancelled change of WoWAMP Monitoring Mode.", 3)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Each check box handler mirrors its state into the matching WA* variable and marks the
    ''' configuration as changed. These also fire during AReadConfigurationFile.
    ''' </summary>
    Private Sub chkRandom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRandom.CheckedChanged
        WAChangesMade = True
        WARandom = chkRandom.Checked
    End Sub

    Private Sub chkStartup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartup.CheckedChanged
        WAChangesMade = True
        WAStartup = chkStartup.Checked

    End Sub

    Private Sub txtWoWDir_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWoWDir.Enter
        ' tempWoWDirEnter is shared with the txtWinampDir Enter and Leave pair. That works because
        ' only one text box holds focus at a time, so every Leave compares against the value
        ' stored by its own Enter.
        tempWoWDirEnter = Trim(UCase(txtWoWDir.Text))
    End Sub
    Private Sub txtWoWDir_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWoWDir.Leave
        ' Comparison is upper-cased and trimmed, so changes in case or surrounding spaces alone
        ' are not treated as a new directory.
        If Not tempWoWDirEnter = Trim(UCase(txtWoWDir.Text)) Then
            ALog("User Manually Entered New WoW Directory")
            WAChangesMade = True
            WADirWoW = txtWoWDir.Text
            ACheckforWTF()
        End If

    End Sub

    Private Sub txtWinampDir_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWinampDir.Enter
        tempWoWDirEnter = Trim(UCase(txtWinampDir.Text))
    End Sub
    ''' <summary>
    ''' Only logs findings; it changes no state. InStr returns 0 when the expected executable name
    ''' is absent from the path, which triggers the warning even if the file exists.
    ''' </summary>
    Public Sub ACheckForWinamp()
        Dim strFileContents As String = ""
        If InStr(Trim(UCase(WAFileWinamp)), "WINAMP.EXE") < 1 Then
            ALog("Warning!!! Winamp application seems irregular.  Should be WINAMP.EXE", 3)
        End If
        Dim checkFile As Boolean = File.Exists(WAFileWinamp)
        If checkFile = False Then
            ALog("Could not find Winamp application.", 3)
        Else
            ALog("Found Winamp Application", 3)
        End If

    End Sub
    Private Sub txtWinampDir_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWinampDir.Leave
        If Not tempWoWDirEnter = Trim(UCase(txtWinampDir.Text)) Then
            ALog("User Manually Entered New Winamp Application")
            WAChangesMade = True
            WAFileWinamp = txtWinampDir.Text
            ACheckForWinamp()
        End If
    End Sub

    ''' <summary>
    ''' Runs once per WADelay milliseconds while monitoring. boolInTick makes the handler
    ''' non-reentrant, so a tick arriving while another is still inside returns at once.
    ''' </summary>
    Public Sub timerMonitor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerMonitor.Tick
        If boolInTick = True Then
            Return
        End If
        boolInTick = True
        Dim strMessage As String = ""
        Dim strFileContents As String = ""
        Dim intParseResult As Integer = -100
        Dim bDoCommand As Object = False
        ' The title is shown through osd only when it differs from WALastWinAMPSong, so an
        ' unchanged song is not redisplayed every tick. The "Not running" reply is skipped.
        If WAShowSong = True Then
            Dim strWinampsong As String = GetWinampSong()
            If Not strWinampsong = "Not running" Then
                If Not WALastWinAMPSong = strWinampsong Then
                    osd(strWinampsong & CrLf & "(" & WALastPlayFile & ")")
                    WALastWinAMPSong = strWinampsong
                End If
            End If
        End If

        'do actual monitoring of file
        If WAValidWTF = True Then
            ' If the file cannot be opened or read, execution jumps to ReadDone with the contents
            ' still empty. That case is reported below as unreadable.
            On Error GoTo ReadDone
            Dim checkFile As New FileStream(WADirWoW & WADirWTF & WAFileWTF, FileMode.Open)
            If checkFile.CanRead Then
                Dim checkStreamReader As New StreamReader(checkFile)
                strFileContents = checkStreamReader.ReadToEnd
                checkStreamReader.Close()
            End If
            On Error GoTo 0
            checkFile.Close()
ReadDone:

            'see if anything was actually in the wow'wamp file
            If strFileContents.Length > 1 Then
                ' ParseWTF returns constNOTHING when the file holds no command yet. Otherwise the
                ' result has the form "order-command|major zone|minor zone". Example: "7-X|A|B"
                ' gives intParseResult 7, command "X", major "A" and minor "B". Missing zone parts
                ' stay empty, and text without "-" gives order -1.
                Dim strThisParse As String = ParseWTF(strFileContents)
                If Not strThisParse = constNOTHING Then
                    Dim arrParse() As String
                    arrParse = Split(strThisParse, "|")
                    If UBound(arrParse) >= 0 Then
                        Dim strMajorZone As String = ""
                        Dim strMinorZone As String = ""


                        Dim strParsedCommand As String = Trim(arrParse(0))
                        If UBound(arrParse) > 0 Then
                            strMajorZone = Trim(arrParse(1))
                        End If
                        If UBound(arrParse) > 1 Then
                            strMinorZone = Trim(arrParse(2))
                        End If

                        arrParse = Split(strParsedCommand, "-")
                        If UBound(arrParse) > 0 Then
                            intParseResult = CInt(Val((arrParse(0))))
                            strParsedCommand = Trim(arrParse(1))
                        Else
                            intParseResult = -1
                        End If

                        Dim intDoInteractive As Integer = 0
                        ' The three listed commands are interactive: they are held back for
                        ' WAIterations ticks before being executed. Every other command executes
                        ' on the first tick that sees it.
                        Select Case strParsedCommand
                            Case WACommandCombat
                                'see if this is interactive
                                intDoInteractive = -1
                            Case WACommandNormal
                                'see if this is interactive
                                intDoInteractive = -1
                            Case WACommandDeath
                                intDoInteractive = -1
                            Case Else
                                'do not do an interactive process
                                intDoInteractive = 0
                        End Select

                        ' A tick does work only if the order number is new or an interactive
                        ' countdown is running. An order equal to IntLastCommandOrder with no
                        ' countdown means the command was already handled.
                        If Not (intParseResult = IntLastCommandOrder) Or intCurrentIteration > 0 Then
                            If intDoInteractive = -1 Then
                                'start interactive process, yay

                                'oh boy let's restart the count
                                If Not intParseResult = IntLastCommandOrder And intCurrentIteration > 0 Then
                                    intCurrentIteration = 0
                                    ALog("Restarting iteration count.", 7)
                                End If

                                intCurrentIteration = intCurrentIteration + 1
                                ' Example with WAIterations = 3: ticks one to three raise the
                                ' counter to 1, 2 and 3 and only wait. On the fourth tick the
                                ' counter reaches 4, and the command is switched to direct and
                                ' executed with the counter back at 0.
                                If intCurrentIteration > WAIterations Then
                                    'oh boy let's stop checking
                                    intDoInteractive = 0
                                    intCurrentIteration = 0
                                End If
                            Else
                                'do not do an interactive process,  we can go ahead and reset the counter
                                intCurrentIteration = 0
                            End If

                            ' The counter is 0 for a direct execution and 1 on the first waiting
                            ' tick, so the detection lines are written then and not on the
                            ' intermediate waiting ticks.
                            If intCurrentIteration < 2 Then
                                ALog("New Command Detected in " & WAFileWTF & ".")
                                strMessage = strMessage & "New command detected while monitoring " & WAFileWTF & "." & CrLf

                                If intCurrentIteration = 1 Then
                                    ALog("Waiting " & Str(WAIterations - 1) & " iterations before performing interactive command.", 3)
                                End If
                            End If


                            bDoCommand = True
                            Dim strWinampCommandReturn As String

                            ' Only the direct path calls WADoCommand, which is why interactive
                            ' commands run only once their countdown has ended.
                            If intDoInteractive = 0 Then
                                'this is a direct execute
                                strWinampCommandReturn = WADoCommand(strParsedCommand, strMajorZone, strMinorZone)
                                'execute command...
                                ALogReturnValues(strWinampCommandReturn)

                            End If

                            strMessage = strMessage & "Command: " & strThisParse.Replace("|", "     ").Replace("-", "     ") & CrLf
                            strMessage = strMessage & "Last Known Zone: " & WALastZone & CrLf
                            strMessage = strMessage & "Last Known Minimap Area: " & WALastMinimap & CrLf


                            strMessage = strMessage & "Last File Played: " & WALastPlayFile & CrLf


                            ' Recording the order here is what lets later ticks skip the same
                            ' command. During a countdown it stays equal to the order being
                            ' counted.
                            IntLastCommandOrder = intParseResult
                        Else
                            'its already executed....
                            strMessage = strLastTickMessage
                        End If
                    Else
                        strMessage = strMessage & "The Interpreter did not know how to handle the last command passsed to it from the WoWAMP Script.  The command is: " & strThisParse & CrLf
                    End If
                Else
                    strMessage = strMessage & "The WoWAMP Script (inside WoW) has not yet sent a command to the Interpreter.  If you have not yet launched WoW and the WoWAMP Script, please run WoW now with the script enabled.  (Check under ""Addons"" at the Character Select Screen)" & CrLf
                End If
            Else
                strMessage = strMessage & "WTF File was unreadable, may have been in the process of updating" & CrLf
            End If

        Else
            strMessage = strMessage & "Monitoring failed because " & WAFileWTF & " was not found." & CrLf
            strMessage = strMessage & "WoWAMP Interpreter searched the following directory: " & CrLf
            strMessage = strMessage & "  " & WADirWoW & WADirWTF & CrLf
        End If


        'only print a new message IF there is one
        If Not strMessage = strLastTickMessage Then
            strLastTickMessage = strMessage
            strMessage = "[" & Format(TimeOfDay, "hh:mm:ss tt") & "]" & CrLf & strMessage
            txtMonitoring.Text = strMessage
        End If
        boolInTick = False

    End Sub
    ''' <summary>
    ''' Splits a multi-line report on CrLf and logs each non-empty line. The line's own leading
    ''' spaces are added to a base indent of 3, so "  foo" (5 characters, 3 when trimmed) is logged
    ''' with indent 5.
    ''' </summary>
    Public Sub ALogReturnValues(ByVal strReturnMessage As String)
        If Len(strReturnMessage) > 0 Then
            Dim strArrRet() As String
            strArrRet = Split(strReturnMessage, CrLf)
            Dim intRetCounter As Integer
            For intRetCounter = 0 To UBound(strArrRet)
                If Len(strArrRet(intRetCounter)) > 0 Then
                    ALog(strArrRet(intRetCounter), 3 + Len(strArrRet(intRetCounter)) - Len(Trim(strArrRet(intRetCounter))))
                End If
            Next intRetCounter
        End If
    End Sub
    ''' <summary>
    ''' Yes writes the configuration. No reloads the saved file, returning both the WA* variables
    ''' and the controls to the saved values. Cancel, or having no changes, does nothing.
    ''' </summary>
    Private Sub btnCommitChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommitChanges.Click

        'See if user wants to save changes 
        If WAChangesMade = True Then
            Dim intMsgBoxReply = MsgBox("You have made changes to your configuration.  To overwrite the old configuration file, press ""Yes"".  If you wish to revert to the old values, press ""No"".  If you wish to cancel, press ""Cancel"".", MsgBoxStyle.YesNoCancel, "Overwrite Changes?")
            If intMsgBoxReply = MsgBoxResult.Yes Then
                ASaveConfigurationFile()
            ElseIf intMsgBoxReply = MsgBoxResult.No Then
                AReadConfigurationFile()
            End If
        End If

    End Sub
    Private Sub chkRepeat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeat.CheckedChanged
        WAChangesMade = True
        WARepeat = chkRepeat.Checked
    End Sub
    Private Sub btnWinampBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWinampBrowse.Click
        Dim strPath = GetPath(txtWinampDir.Text)
        ALog("User browsing for new Winamp application")
        If Not strPath = "" Then
            dlgOpenFile.InitialDirectory = strPath
            dlgOpenFile.FileName = ""
        End If
        dlgOpenFile.Title = "Browse for Winamp Application (winamp.exe)"
        Dim dlgResult = dlgOpenFile.ShowDialog
        ' Unlike the directory browse, the full file name is kept, because WAFileWinamp names the
        ' executable that ATimerStart launches.
        strPath = dlgOpenFile.FileName
        If Not dlgResult = DialogResult.Cancel Then
            txtWinampDir.Text = strPath
            WAFileWinamp = txtWinampDir.Text
            ACheckForWinamp()
            WAChangesMade = True
        Else
            ALog("User cancelled change to Winamp application pointer.", 3)
        End If
    End Sub
    Private Sub chkStartWinamp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartWinamp.CheckedChanged
        WAChangesMade = True
        WAStartWinamp = chkStartWinamp.Checked
    End Sub

    Private Sub btnPlaylists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlaylists.Click
        Dim dlgResult
        Dim strFileName As String

        ' The start directory is taken from the stored WAEntryNormal only before the dialog has
        ' ever returned a file. Later it reopens wherever the user last picked.
        If dlgPlayFiles.FileName = "" Then
            strFileName = CStr(SearchConfig(WADefaultKey, WAEntryNormal))
            If Not strFileName = constNOTHING Then
                dlgPlayFiles.InitialDirectory = GetPath(strFileName)
            End If
        End If

        ALog("User is adding or editing a playlist/zone entry.", 0)
        dlgPlayFiles.Title = "Browse for the music you are adding."
        dlgResult = dlgPlayFiles.ShowDialog
        If Not dlgResult = DialogResult.Cancel Then
            Dim objResponse
            objResponse = InputBox("A key does not store values, but is a category used to organize entries.  Examples of keys:" & CrLf & "   ELWYNN FOREST" & CrLf & "   PLAYLIST", "Name the Key you are Adding/Editing", "PLAYLIST")
            ' Keys of one character or less, including a cancelled InputBox, are rejected.
            ' Accepted keys are upper-cased, and "[", "]" and constDIV are stripped because keys
            ' are matched in WAConfigArray as "[KEY]".
            If Len(objResponse) > 1 Then


                objResponse = UCase(Trim(CStr(objResponse)))
                objResponse = stringReplace(CStr(objResponse), "[", "")
                objResponse = stringReplace(CStr(objResponse), "]", "")
                objResponse = stringReplace(CStr(objResponse), constDIV, "")
                'if key found
                Dim intCheckConfigVars As Integer
                Dim booPreviousKeyFound As Boolean = False
                Dim bCanAdd As Boolean
                For intCheckConfigVars = 0 To UBound(WAConfigArray)
                    ' Only the existence of the key is tested. Setting the counter past UBound
                    ' ends the For loop after the first match.
                    If InStr(WAConfigArray(intCheckConfigVars), "[" + objResponse + "]") > 0 Then
                        booPreviousKeyFound = True
                        intCheckConfigVars = UBound(WAConfigArray) + 1
                    End If
                Next

                bCanAdd = True
                If booPreviousKeyFound = False Then
                    Dim objMsgBoxReply = MsgBox("The key you entered, [" & objResponse & "], could not be found.  Would you like to add it?", MsgBoxStyle.YesNo, "Add New Key?")
                    Select Case objMsgBoxReply
                        Case MsgBoxResult.Yes
                            bCanAdd = True
                        Case MsgBoxResult.No
                            bCanAdd = False
                    End Select

                End If

                If bCanAdd = True Then
                    Dim strFileNameShort As String
                    ' Builds a suggested entry name from the file name without its directory and
                    ' last extension. Example: "song.live.mp3" has its last dot at 10 and becomes
                    ' "song.live". A name with no dot, or whose only dot is first, is left as is.
                    strFileNameShort = Strings.Right(dlgPlayFiles.FileName, Len(dlgPlayFiles.FileName) - Len(GetPath(dlgPlayFiles.FileName)))
                    Dim intShortFileName As Integer = InStr(strFileNameShort, ".")

                    Do While InStr(intShortFileName + 1, strFileNameShort, ".") >= 1
                        intShortFileName = InStr(intShortFileName + 1, strFileNameShort, ".")
                    Loop

                    If intShortFileName > 1 Then
                        strFileNameShort = Strings.Left(strFileNameShort, intShortFileName - 1)
                    End If

                    'create value...
                    Dim Value
                    Value = InputBox("Entries store values, like a variable or alias: in this case, it will store a file to play.  Examples of entries:" & CrLf & "   DEFAULTMUSIC" & CrLf & "   MY NEW PLAYLIST" & CrLf & "   SCARY MUSIC", "Name the Entry you are Adding/Editing", strFileNameShort)

                    If Len(Value) > 1 Then


                        Value = UCase(Trim(CStr(Value)))
                        Value = stringReplace(CStr(Value), "[", "")
                        Value = stringReplace(CStr(Value), "]", "")
                        Value = stringReplace(CStr(Value), constDIV, "")

                        Dim strPrevious As Object
                        ' Looks up the exact key and entry pair. constNOTHING means no current
                        ' value, which chooses between the add prompt and the overwrite prompt.
                        strPrevious = SearchConfig(CStr(objResponse), CStr(Value))

                        bCanAdd = True
                        If strPrevious = constNOTHING Then

                            Dim ObjMsgReply
                            ObjMsgReply = MsgBox("The entry you typed, [" & objResponse & "]\" & Value & """, could not be found.  Would you like to add it?" & CrLf & "The following key will be added:" & CrLf & "   [" & objResponse & "]\" & Value & " > " & dlgPlayFiles.FileName, MsgBoxStyle.YesNo, "Add New entry?")
                            bCanAdd = True
                            Select Case ObjMsgReply
                                Case MsgBoxResult.Yes
                                    bCanAdd = True
                                Case MsgBoxResult.No
                                    bCanAdd = False
                            End Select
                        Else
                            Dim ObjMsgReply
                            ObjMsgReply = MsgBox("The entry you typed, [" & objResponse & "]\" & Value & ", was found with a value of:" & CrLf & "   " & strPrevious & CrLf & "  Would you like to overwrite it with:" & CrLf & "   [" & objResponse & "]\" & Value & " > " & dlgPlayFiles.FileName, MsgBoxStyle.YesNo, "Overwrite Previous entry?")
                            bCanAdd = True
                            Select Case ObjMsgReply
                                Case MsgBoxResult.Yes
                                    bCanAdd = True
                                Case MsgBoxResult.No
                                    bCanAdd = False
                            End Select
                        End If

                        If bCanAdd = True Then
                            ' The stored file path is upper-cased and trimmed, matching how keys
                            ' and entries are normalized above.
                            AddConfig(objResponse, Value, UCase(Trim(dlgPlayFiles.FileName)))
                            ALog("Config Value Added: [" & objResponse & "]\" & Value & " > " & dlgPlayFiles.FileName, 3)
                        Else
                            ALog("User cancelled add/edit.", 3)
                        End If
                    Else
                        ALog("Invalid entry or user cancelled.", 3)
                    End If
                Else
                    ALog("User cancelled add/edit.", 3)
                End If

            Else
                ALog("Invalid key entered or user cancelled.", 3)
            End If
        Else
            ALog("User cancelled add/edit.", 3)
        End If

    End Sub

    Private Sub chkLogSuppress_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogSuppress.CheckedChanged
        WASuppressLog = chkLogSuppress.Checked
        WAChangesMade = True
    End Sub
    Private Sub chkShowSong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowSong.CheckedChanged
        WAShowSong = chkShowSong.Checked
        WAChangesMade = True
    End Sub
    Private Sub btnSongOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSongOptions.Click
        ' Every option is padded with spaces on both sides so the InStr test below matches whole
        ' words only. "FADELEFT" is found as " FADELEFT ", while "FADE" alone is not.
        Const constAppear As String = " APPEAR | FADELEFT | FADERIGHT | FADEUP | FADEDOWN | SLIDELEFT | SLIDERIGHT | SLIDEUP | SLIDEDOWN | FADEIN "
        Const constDisappear As String = " DISAPPEAR | FADELEFT | FADERIGHT | FADEUP | FADEDOWN | SLIDELEFT | SLIDERIGHT | SLIDEUP | SLIDEDOWN | FADEOUT "
        Dim arrIn = Split(constAppear, "|")
        Dim arrOut = Split(constDisappear, "|")
        Dim intCount As Integer = 0
        Dim intCount2 As Integer = 0
        Dim strTempInput As String
        Dim intTempH As Integer
        Dim intTempV As Integer
        Dim intTempAlpha As Integer
        Dim strTempIn As String
        Dim strTempOut As String
        Dim strIn As String
        Dim strV As String
        Dim strOut As String
        Dim strText As String = ""
        strTempInput = InputBox("Type the horizontal positioning of the song title display, expressed as a percentage (but with no % sign!)  For middle, type '50'.  For right, '100'.  For left, '0'", "HORIZONTAL Positioning of Song Title Display", Trim(Str(WAShowSongH)))
        strV = InputBox("Type the vertical positioning of the song title display, expressed as a percentage (but with no % sign!)  For middle, type '50'.  For bottom, '100'.  For top, '0'", "VERTICAL Positioning of Song Title", Trim(Str(WAShowSongV)))
        For intCount = 0 To UBound(arrIn)
            strText = strText & arrIn(intCount) & " "
        Next
        strTempIn = InputBox("Type the entry transition.  Valid transitions are:" & CrLf & strText, "Select Entry Transition", WAShowSongIn)

        strText = ""
        For intCount = 0 To UBound(arrOut)
            strText = strText & arrOut(intCount) & " "
        Next

        strOut = InputBox("Type the exit transition.  Valid transitions are:" & CrLf & strText, "Select Entry Transition", WAShowSongOut)



        ' For each prompt, an empty reply keeps the current value. Numbers go through Val and are
        ' clamped: opacity to 10-100, position to 0-100. Non-numeric text becomes 0 and so the
        ' lower bound.
        Dim strAlpha As String = InputBox("Type in the opacity value.  This defines how transparent the display will be.  Valid opacity values range from 10 to 100, 10 being the most transparent and 100 being totally opaque.", "Select opacity", Trim(Str(WAShowSongAlpha)))
        If Not Trim(strAlpha) = "" Then
            intTempAlpha = CInt(Val(strAlpha))
        Else
            intTempAlpha = WAShowSongAlpha
        End If
        If intTempAlpha < 10 Then
            intTempAlpha = 10
        End If
        If intTempAlpha > 100 Then
            intTempAlpha = 100
        End If

        If Not Trim(strTempInput) = "" Then
            intTempH = CInt(Val(strTempInput))
        Else
            intTempH = WAShowSongH
        End If

        If intTempH < 0 Then
            intTempH = 0
        End If

        If intTempH > 100 Then
            intTempH = 100
        End If

        If Not Trim(strV) = "" Then
            intTempV = CInt(Val(strV))
        Else
            intTempV = WAShowSongV
        End If

        If intTempV < 0 Then
            intTempV = 0
        End If
        If intTempV > 100 Then
            intTempV = 100
        End If

        strTempIn = UCase(Trim(strTempIn))
        ' An unknown or misspelled transition falls back to the current WAShowSongIn rather than
        ' storing an invalid name. The exit transition below works the same way.
        If InStr(constAppear, " " & strTempIn & " ") > 0 Then
            strIn = strTempIn
        Else
            strIn = WAShowSongIn
        End If
        strTempOut = UCase(Trim(strOut))
        If InStr(constDisappear, " " & strTempOut & " ") > 0 Then
            strOut = strTempOut
        Else
            strOut = WAShowSongOut
        End If

        ' Values are committed only after all prompts are validated. The osd call gives immediate
        ' feedback using the new settings.
        WAShowSongH = intTempH
        WAShowSongV = intTempV
        WAShowSongIn = strIn
        WAShowSongOut = strOut
        WAShowSongAlpha = intTempAlpha


        WAChangesMade = True
        osd("Song title positioning saved.  H: " & intTempH & "% V: " & intTempV & "%")
    End Sub

    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
        Dim bTemp As Boolean
        ' Each current value is looked up under WAPlayListKey first and under WADefaultKey only
        ' when that lookup yields constNOTHING. The prompts can then show what is actually in
        ' effect.
        Dim strNormal As String = SearchConfig(WAPlayListKey, WAEntryNormal)
        If strNormal = constNOTHING Then
            strNormal = SearchConfig(WADefaultKey, WAEntryNormal)
        End If
        Dim strCombat As String = SearchConfig(WAPlayListKey, WAEntryCombat)
        If strCombat = constNOTHING Then
            strCombat = SearchConfig(WADefaultKey, WAEntryCombat)
        End If
        Dim strDeath As String = SearchConfig(WAPlayListKey, WAEntryDeath)
        If strDeath = constNOTHING Then
            strDeath = SearchConfig(WADefaultKey, WAEntryDeath)
        End If
        Dim strConfMessage As String
        ' The three prompts for normal, combat and death music are independent. Answering No or
        ' cancelling one dialog does not skip the others.
        strConfMessage = "Would you like to select new Default Music?  This music will play if there is" & CrLf & "no other playlist to be found (such as zone-specific music or combat-related music) or if" & CrLf & "the player is neither dead or in combat."
        If strNormal = constNOTHING Then
            strConfMessage = strConfMessage & CrLf & "Currently, no Default Music is selected."
        Else
            strConfMessage = strConfMessage & CrLf & "Currently, the Default Music is set to:"
            strConfMessage = strConfMessage & CrLf & strNormal
        End If
        Dim objConfirm = MsgBox(strConfMessage, MsgBoxStyle.YesNo, "Select Default Music?")
        If objConfirm = MsgBoxResult.Yes Then
            If Not strNormal = constNOTHING Then
                dlgPlayFiles.InitialDirectory = GetPath(strNormal)
            End If
            dlgPlayFiles.Title = "Browse for Winamp-Playable Files (Normal Music)"
            Dim objDialog = dlgPlayFiles.ShowDialog
            If Not objDialog = DialogResult.Cancel Then
                Dim strFileName As String = dlgPlayFiles.FileName
                bTemp = AddConfig(WAPlayListKey, WAEntryNormal, strFileName)
                ' The new file is stored under WAPlayListKey, and the WADefaultKey entry is set to
                ' constNOTHING. The fallback lookup above will then no longer return the older
                ' value.
                bTemp = AddConfig(WADefaultKey, WAEntryNormal, constNOTHING)
                ALog("Added: [" & WAPlayListKey & "]\" & WAEntryNormal & " > " & strFileName)
                WAChangesMade = True
            End If
        End If

        strConfMessage = "Would you like to select new Default Combat Music?  This music will play if there is" & CrLf & "no combat music found for the particular zone the player is in and the player enters combat."
        If strCombat = constNOTHING Then
            strConfMessage = strConfMessage & CrLf & "Currently, no Default Combat Music is selected."
        Else
            strConfMessage = strConfMessage & CrLf & "Currently, the Default Combat Music is set to:"
            strConfMessage = strConfMessage & CrLf & strCombat
        End If
        objConfirm = MsgBox(strConfMessage, MsgBoxStyle.YesNo, "Select Default Combat Music?")
        If objConfirm = MsgBoxResult.Yes Then
            If Not strCombat = constNOTHING Then
                dlgPlayFiles.InitialDirectory = GetPath(strCombat)
            End If
            dlgPlayFiles.Title = "Browse for Winamp-Playable Files (Combat Music)"
            Dim objDialog = dlgPlayFiles.ShowDialog
            If Not objDialog = DialogResult.Cancel Then
                Dim strFileName As String = dlgPlayFiles.FileName
                bTemp = AddConfig(WAPlayListKey, WAEntryCombat, strFileName)
                bTemp = AddConfig(WADefaultKey, WAEntryCombat, constNOTHING)
                ALog("Added: [" & WAPlayListKey & "]\" & WAEntryCombat & " > " & strFileName)
                WAChangesMade = True
            End If
        End If

        strConfMessage = "Would you like to select new Default Death Music?  This music will play if there is no death" & CrLf & "music found for the particular zone the player is in and the player dies."
        If strDeath = constNOTHING Then
            strConfMessage = strConfMessage & CrLf & "Currently, no Default Death Music is selected."
        Else
            strConfMessage = strConfMessage & CrLf & "Currently, the Default Death Music is set to:"
            strConfMessage = strConfMessage & CrLf & strDeath
        End If
        objConfirm = MsgBox(strConfMessage, MsgBoxStyle.YesNo, "Select Default Death Music?")
        If objConfirm = MsgBoxResult.Yes Then
            If Not strDeath = constNOTHING Then
                dlgPlayFiles.InitialDirectory = GetPath(strDeath)
            End If
            dlgPlayFiles.Title = "Browse for Winamp-Playable Files(Death Music)"
            Dim objDialog = dlgPlayFiles.ShowDialog
            If Not objDialog = DialogResult.Cancel Then
                Dim strFileName As String = dlgPlayFiles.FileName
                bTemp = AddConfig(WAPlayListKey, WAEntryDeath, strFileName)
                bTemp = AddConfig(WADefaultKey, WAEntryDeath, constNOTHING)
                ALog("Added: [" & WAPlayListKey & "]\" & WAEntryDeath & " > " & strFileName)
                WAChangesMade = True
            End If
        End If
    End Sub
    Private Sub btnPresets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresets.Click
        ' Val maps non-numeric replies to 0, so any such text selects PRESET0. Numbers outside 0
        ' to 4 are ignored silently. Trim removes the space Str puts before the digit, giving
        ' names such as "PRESET3".
        Dim strPresetReply As String = InputBox("Type the number of the preset you would like to edit.  Values range between 0 and 4.", "Select Preset", "0")
        If Not strPresetReply = "" Then
            Dim intReply As Integer = CInt(Val(strPresetReply))
            If intReply >= 0 And intReply <= 4 Then
                strPresetReply = "PRESET" & Trim(Str(intReply))
                Dim strPreviousSetting As Object = SearchConfig(WAPresetKey, strPresetReply)
                Dim strConfirm As String
                If Not strPreviousSetting = constNOTHING Then
                    strConfirm = "Currently, " & strPresetReply & " is set to: " & CrLf & "  " & strPreviousSetting & CrLf & "Would you like to overwrite this value?"
                Else
                    strConfirm = "Currently, " & strPresetReply & " is not set.  Would you like to set it?"
                End If
                Dim objReply As MsgBoxResult = MsgBox(strConfirm, MsgBoxStyle.YesNo, "Set " & strPresetReply & "?")
                If objReply = MsgBoxResult.Yes Then
                    dlgPlayFiles.Title = "Browse for Winamp-Playable Files(Death Music)"
                    If Not strPreviousSetting = constNOTHING Then
                        dlgPlayFiles.InitialDirectory = GetPath(strPreviousSetting)
                    End If
                    Dim objDialog = dlgPlayFiles.ShowDialog
                    If Not objDialog = DialogResult.Cancel Then
                        Dim bTemp = AddConfig(WAPresetKey, strPresetReply, dlgPlayFiles.FileName)
                        ALog("Added: [" & WAPresetKey & "]\" & strPresetReply & " > " & dlgPlayFiles.FileName)
                        WAChangesMade = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnDeleteEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteEntry.Click
        ' Control.ModifierKeys is read at click time, so Shift must be held while clicking for the
        ' delete to proceed.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            Dim objResponse
            objResponse = InputBox("A key does not store values, but is a category used to organize entries.  Examples of keys:" & CrLf & "   ELWYNN FOREST" & CrLf & "   PLAYLIST" & CrLf & "   DEFAULT", "Name the Key of the Entry you are deleting", "PLAYLIST")
            ' A cancelled InputBox returns an empty string, which reaches the cancellation
            ' message. An empty entry name ends without any message.
            If Not objResponse = "" Then

                objResponse = UCase(Trim(CStr(objResponse)))
                objResponse = stringReplace(CStr(objResponse), "[", "")
                objResponse = stringReplace(CStr(objResponse), "]", "")
                objResponse = stringReplace(CStr(objResponse), constDIV, "")

                'create value...
                Dim Value
                Value = InputBox("Entries store values, like a variable or alias: in this case, it will store a file to play.  Examples of entries:" & CrLf & "   DEFAULTMUSIC" & CrLf & "   MY NEW PLAYLIST" & CrLf & "   SCARY MUSIC", "Name the Entry you are Adding/Editing", "DEFAULTMUSIC")

                If Not Value = "" Then


                    Value = UCase(Trim(CStr(Value)))
                    Value = stringReplace(CStr(Value), "[", "")
                    Value = stringReplace(CStr(Value), "]", "")
                    Value = stringReplace(CStr(Value), constDIV, "")

                    Dim strPrevious As Object
                    strPrevious = SearchConfig(CStr(objResponse), CStr(Value))
                    If Not strPrevious = constNOTHING Then
                        'confirm
                        Dim ObjMsgReply As MsgBoxResult
                        ObjMsgReply = MsgBox("Are you sure you want to delete: " & CrLf & "[" & objResponse & "]\" & Value & CrLf & "with a value of:" & CrLf & """" & strPrevious & """?", MsgBoxStyle.YesNo, "Confirm deletion")

                        If ObjMsgReply = MsgBoxResult.Yes Then
                            Dim bBool
                            ' Deletion writes constNOTHING as the entry's value. This is the same
                            ' marker that SearchConfig lookups here treat as not set.
                            bBool = AddConfig(CStr(objResponse), CStr(Value), constNOTHING)
                            ALog("Deleted: [" & objResponse & "]\" & Value & " > " & strPrevious, 0)
                            WAChangesMade = True
                        Else
                            MsgBox("Delete entry cancelled.", MsgBoxStyle.OkCancel, "Cancelled.")
                        End If
                    Else
                        MsgBox("No value found for " & CrLf & "[" & objResponse & "]\" & Value, MsgBoxStyle.OkOnly, "No entry to delete.")
                    End If
                End If
            Else
                MsgBox("Delete entry cancelled.", MsgBoxStyle.OkCancel, "Cancelled.")
            End If

        Else
            MsgBox("To use this button, you need to press the SHIFT key.")
        End If
    End Sub

    Private Sub btnDeletePreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeletePreset.Click
        ' Shift must be held at click time. Without it the handler returns right after the
        ' message, before any prompt.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            Dim bReply As Boolean = True
        Else
            MsgBox("To use this button, you need to press the SHIFT key.")
            Return
        End If

        Dim strPresetReply As String = InputBox("Type the number of the preset you would like to delete.  Values range between 0 and 4.", "Select Preset", "0")
        If Not strPresetReply = "" Then
            Dim intReply As Integer = CInt(Val(strPresetReply))
            ' Accepts the same preset numbers as btnPresets_Click, 0 to 4. Only a preset that
            ' currently has a value is offered for deletion, which writes constNOTHING in its
            ' place.
            If intReply >= 0 And intReply <= 4 Then
                strPresetReply = "PRESET" & Trim(Str(intReply))
                Dim strPreviousSetting As Object = SearchConfig(WAPresetKey, strPresetReply)
                Dim strConfirm As String
                If Not strPreviousSetting = constNOTHING Then
                    strConfirm = "Currently, " & strPresetReply & " is set to: " & CrLf & "  " & strPreviousSetting & CrLf & "Are you sure you would like to delete this value?"
                    Dim objReply As MsgBoxResult = MsgBox(strConfirm, MsgBoxStyle.YesNo, "Delete " & strPresetReply & "?")
                    If objReply = MsgBoxResult.Yes Then
                        Dim bTemp = AddConfig(WAPresetKey, strPresetReply, constNOTHING)
                        ALog("Deleted: [" & WAPresetKey & "]\" & strPresetReply & " > " & strPreviousSetting)

                        WAChangesMade = True
                    End If
                Else
                    MsgBox("Currently, " & strPresetReply & " is not set.")

                End If
            End If
        End If
    End Sub
End Class
