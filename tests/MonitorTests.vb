''' <summary>Starting and stopping monitoring, and the monitoring tick that reads CONFIG.WTF.</summary>
Public Class MonitorTests

    <Fact>
    Public Sub MonitoringAsksAboutChangesStartsWinampWhenAskedAndStops()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' With changes pending, the monitor button asks first. Cancel leaves the timer off and
            ' logs the cancellation.
            WAChangesMade = True
            Using New DialogAnswers(DialogResult.Cancel)
                form.btnMonitor.PerformClick()
            End Using
            Assert.False(form.timerMonitor.Enabled)
            Assert.Contains("User cancelled change of WoWAMP Monitoring Mode.", LogText(form))
            WAChangesMade = False
            ' With no changes pending and WAStartWinamp set, starting monitoring launches the file
            ' at WAFileWinamp, so a player window appears. The settings group box stays hidden
            ' while the timer runs.
            WAStartWinamp = True
            WAFileWinamp = WinampPath()
            form.btnMonitor.PerformClick()
            Assert.True(form.timerMonitor.Enabled)
            Assert.NotEqual(0L, FindWinampWindow().ToInt64())
            Assert.False(form.gbxConfig.Visible)
            ' A second click stops monitoring and shows the settings again.
            form.btnMonitor.PerformClick()
            Assert.False(form.timerMonitor.Enabled)
            Assert.True(form.gbxConfig.Visible)
            Assert.Contains("Monitoring of CONFIG.WTF Stopped.", LogText(form))
        Finally
            WAStartWinamp = False
            For Each winamp As Process In Process.GetProcessesByName("WINAMP.EXE")
                StopWinamp(winamp)
            Next
            Quietly(form)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one SET WOWAMP line carrying the command, then runs the timer handler directly.
    ''' Passing Nothing runs a tick without touching the file. The relative path works because
    ''' NewAppDir makes the app folder current.
    ''' </summary>
    Private Sub Tick(ByVal form As MainForm, ByVal command As String)
        If command IsNot Nothing Then File.WriteAllText("WTF/CONFIG.WTF", "SET WOWAMP """ & command & """" & vbCrLf)
        form.timerMonitor_Tick(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Creates a WTF folder whose file holds only an unrelated SET line, and types that folder so
    ''' the form finds it. Typing raises WAChangesMade, so it is cleared afterwards.
    ''' </summary>
    Private Function ShowWithWTF() As MainForm
        Dim dir As String = NewAppDir()
        Directory.CreateDirectory(Path.Combine(dir, "WTF"))
        WriteLines(Path.Combine(dir, "WTF", "CONFIG.WTF"), "SET gxWindow ""1""")
        Dim form As MainForm = ShowMainForm()
        TypeInto(form, form.txtWoWDir, dir & "/")
        WAChangesMade = False
        Return form
    End Function

    <Fact>
    Public Sub InteractiveCommandsWaitTheirTicksAndRunOnce()
        Dim form As MainForm = ShowWithWTF()
        Try
            ' With WAIterations at 2, an interactive command waits. The first tick logs the wait,
            ' the second still does nothing, and the third runs the command, so WALastZone becomes
            ' ZONE.
            WAIterations = 2
            Tick(form, "5-normal|area|zone")
            Assert.Contains("Waiting  1 iterations before performing interactive command.", LogText(form))
            Tick(form, Nothing)
            Assert.Equal("", WALastZone)
            Tick(form, Nothing)
            Assert.Equal("ZONE", WALastZone)
            Assert.Contains("Last Known Zone: ZONE", form.txtMonitoring.Text)
            ' Clearing WALastZone shows that a further tick does not run the same command again.
            WALastZone = ""
            Tick(form, Nothing)
            Assert.Equal("", WALastZone)
            ' A newer command arriving while another waits restarts the count at 1.
            Tick(form, "6-COMBAT|AREA|ZONE2")
            Tick(form, "7-COMBAT|AREA|ZONE3")
            Assert.Contains("Restarting iteration count.", LogText(form))
            Assert.Equal(1, intCurrentIteration)
            ' A CONTROL command runs on its first tick and resets the count to 0.
            Tick(form, "8-CONTROL|PLAY")
            Assert.Contains("Attempting to issue command to WINAMP: PLAY", LogText(form))
            Assert.Equal(0, intCurrentIteration)
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub TheTickReportsWhatItCannotRead()
        Dim form As MainForm = ShowWithWTF()
        Try
            ' A file with only an unrelated SET line is reported as no command yet. An empty file
            ' is reported as unreadable. A WOWAMP value without quotes counts as no command.
            Tick(form, Nothing)
            Assert.Contains("has not yet sent a command", form.txtMonitoring.Text)
            File.WriteAllText("WTF/CONFIG.WTF", "")
            Tick(form, Nothing)
            Assert.Contains("WTF File was unreadable", form.txtMonitoring.Text)
            File.WriteAllText("WTF/CONFIG.WTF", "SET WOWAMP 5-NORMAL" & vbCrLf)
            Tick(form, Nothing)
            Assert.Contains("has not yet sent a command", form.txtMonitoring.Text)
            ' Pointing the folder elsewhere makes the tick report the missing file.
            TypeInto(form, form.txtWoWDir, "/NOWHERE/")
            Tick(form, Nothing)
            Assert.Contains("Monitoring failed because CONFIG.WTF was not found.", form.txtMonitoring.Text)
            ' ParseWTF finds the SET WOWAMP line on any line regardless of case, takes the quoted
            ' value and upper-cases it. Another variable, or a value that is only a number, gives
            ' constNOTHING.
            Assert.Equal("1-NORMAL|A|B", ParseWTF("x" & vbCrLf & "SET WoWAMP ""1-normal|a|b"""))
            Assert.Equal(constNOTHING, ParseWTF("SET OTHER ""1-NORMAL"""))
            Assert.Equal(constNOTHING, ParseWTF("SET WOWAMP ""1"""))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub AMissingWinampPathLeavesTheWTFFileReadable()
        Dim dir As String = NewAppDir()
        Directory.CreateDirectory(Path.Combine(dir, "WTF"))
        WriteLines(Path.Combine(dir, "WTF", "CONFIG.WTF"), "SET WOWAMP ""1-CONTROL|STOP""")
        ' These settings name an application that does not exist. Loading logs that failure, but a
        ' tick still reads CONFIG.WTF and reports the new command.
        WriteLines(Path.Combine(dir, "WoWAMP.CFG"), "[DEFAULT]", "WOWDIR > ./", "WINAMPAPP > /NOWHERE/WINAMP.EXE", "", "[PLAYLIST]")
        Dim form As MainForm = ShowMainForm()
        Try
            Assert.Contains("Could not find Winamp application.", LogText(form))
            form.timerMonitor_Tick(Nothing, EventArgs.Empty)
            Assert.Contains("New command detected while monitoring CONFIG.WTF.", form.txtMonitoring.Text)
        Finally
            Quietly(form)
        End Try
    End Sub

End Class
