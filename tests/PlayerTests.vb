''' <summary>
''' Runs WADoCommand against a real player process started in the test folder, then reads the
''' player's state back through the WAC_ calls, GetWinampSong and what the process printed.
''' WriteZones writes two playlists and a settings file that maps two zones to them, then reloads
''' the settings. Each test that needs the player calls NewAppDir, then WriteZones, then
''' StartWinamp, and stops the process in a Finally block. Tests that check the printed output read
''' it from StopWinamp, which waits for the process to exit first. The cases covered are playing a
''' mapped zone, control commands, resuming from the cache, rejecting a changed playlist, showing
''' the title window, and running with no player at all.
''' </summary>
Public Class PlayerTests

    ''' <summary>Settings with two zones, each mapped to a playlist of three tracks.</summary>
    Private Sub WriteZones()
        ' The #EXTM3U header line is not a track, so the player reports three.
        WriteLines("ZONE1.M3U", "#EXTM3U", "ONE.MP3", "TWO.MP3", "THREE.MP3")
        WriteLines("ZONE2.M3U", "FOUR.MP3", "FIVE.MP3")
        ' LoadConfigFile must follow the write, because lookups search the loaded array rather
        ' than the file.
        WriteLines(WAAppDir & WAFileConfig, "[DEFAULT]", "", "[PLAYLIST]", "", "[ELWYNN FOREST]", "DEFAULTMUSIC > ZONE1.M3U", "", "[DUSKWOOD]", "DEFAULTMUSIC > ZONE2.M3U")
        LoadConfigFile()
    End Sub

    <Fact>
    Public Sub NormalForAMappedZonePlaysItsPlaylist()
        NewAppDir()
        WriteZones()
        Dim winamp As Process = StartWinamp()
        Dim result, song, printed As String
        Dim status As Integer
        Try
            result = WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            ' As the control test below confirms through PLAY, PAUSE and STOP, status 1 is
            ' playing, 3 is paused and 0 is stopped.
            status = WAC_GetStatus(FindWinampWindow())
            song = GetWinampSong()
        Finally
            printed = StopWinamp(winamp)
        End Try
        Assert.Contains("Entry Found!  Attempting to play ZONE1.M3U", result)
        Assert.Contains("loaded ZONE1.M3U: 3 track(s)", printed)
        Assert.Equal(1, status)
        Assert.Equal("ONE", song)
        Assert.Equal("ZONE1.M3U", WALastPlayFile)
    End Sub

    <Fact>
    Public Sub ControlCommandsDriveWinamp()
        NewAppDir()
        WriteZones()
        Dim winamp As Process = StartWinamp()
        Dim hwnd As IntPtr = FindWinampWindow()
        Dim printed As String
        Try
            WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            ' Track positions count from 1, so NEXT from the first track gives 2 and PREV returns
            ' to 1.
            Assert.Contains("Issuing NEXT Command to Winamp", WADoCommand("CONTROL", "NEXT", ""))
            Assert.Equal(2, WAC_GetTrackPos(hwnd))
            WADoCommand("CONTROL", "PREV", "")
            Assert.Equal(1, WAC_GetTrackPos(hwnd))
            WADoCommand("CONTROL", "PAUSE", "")
            Assert.Equal(3, WAC_GetStatus(hwnd))
            WADoCommand("CONTROL", "STOP", "")
            Assert.Equal(0, WAC_GetStatus(hwnd))
            WADoCommand("CONTROL", "PLAY", "")
            Assert.Equal(1, WAC_GetStatus(hwnd))
            WADoCommand("CONTROL", "VOLUP", "")
            WADoCommand("CONTROL", "VOLDN", "")
            Assert.Contains("Issuing DANCE Command to Winamp", WADoCommand("CONTROL", "DANCE", ""))
        Finally
            printed = StopWinamp(winamp)
        End Try
        ' Volume changes leave nothing to read back, so the printed output is checked instead.
        Assert.Contains("(volume up)", printed)
        Assert.Contains("(volume down)", printed)
    End Sub

    <Fact>
    Public Sub ReturningToAPlaylistResumesWhereItStopped()
        NewAppDir()
        WriteZones()
        Dim winamp As Process = StartWinamp()
        Dim leaving, returning, song As String
        Dim track, position As Integer
        Try
            Dim hwnd As IntPtr = FindWinampWindow()
            WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            ' Two NEXT calls reach track 3, and the position is set to 42000 ms. Switching zones
            ' caches that point (42 s, track 3) for ZONE1.M3U. Returning finds the entry and
            ' resumes on the same track near the same position.
            WAC_Next(hwnd)
            WAC_Next(hwnd)
            WAC_SetSongPosMS(hwnd, 42000)
            leaving = WADoCommand("NORMAL", "GOLDSHIRE", "DUSKWOOD")
            returning = WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            track = WAC_GetTrackPos(hwnd)
            position = WAC_GetSongPosMS(hwnd)
            song = GetWinampSong()
        Finally
            StopWinamp(winamp)
        End Try
        Assert.Contains("Cache Entry Added:  42 seconds into track  3", leaving)
        Assert.Contains("Found valid playlist cache:  42 seconds into track # 3", returning)
        Assert.Equal(3, track)
        ' The upper bound allows for play time passing between the resume and the read.
        Assert.InRange(position, 42000, 45000)
        Assert.Equal("THREE", song)
    End Sub

    <Fact>
    Public Sub AChangedPlaylistIsNotResumed()
        NewAppDir()
        WriteZones()
        Dim winamp As Process = StartWinamp()
        Dim returning As String
        Dim track As Integer
        Try
            Dim hwnd As IntPtr = FindWinampWindow()
            WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            WAC_Next(hwnd)
            WADoCommand("NORMAL", "GOLDSHIRE", "DUSKWOOD")
            ' Moving the playlist's write time an hour ahead makes it newer than the cached entry,
            ' so the cache is rejected and play starts from track 1.
            File.SetLastWriteTime("ZONE1.M3U", Date.Now.AddHours(1))
            returning = WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            track = WAC_GetTrackPos(hwnd)
        Finally
            StopWinamp(winamp)
        End Try
        Assert.Contains("Found cache data for this playlist, but playlist is newer than entry.", returning)
        Assert.Equal(1, track)
    End Sub

    <Fact>
    Public Sub ANewSongTitleShowsTheTitleWindowWhileMonitoring()
        NewAppDir()
        WriteZones()
        Dim winamp As Process = StartWinamp()
        Dim form As MainForm = ShowMainForm()
        Try
            WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST")
            WAShowSong = True
            ' With WAShowSong on, one tick sees a song title that differs from WALastWinAMPSong.
            ' It shows the title window with the song and the playlist on two lines, and stores
            ' the title.
            form.timerMonitor_Tick(Nothing, EventArgs.Empty)
            Assert.True(osdwindow.Visible)
            Assert.Equal("ONE" & vbCrLf & "(ZONE1.M3U)", osdwindow.lblText.Text)
            Assert.Equal(1, osdwindow.Controls.Count)
            Assert.Equal("ONE", WALastWinAMPSong)
        Finally
            StopWinamp(winamp)
            osdwindow.Close()
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWinampTheCommandsSaySo()
        NewAppDir()
        WriteZones()
        ' With no player window, GetWinampSong reports "Not running", and both control and play
        ' commands report the player unreachable.
        Assert.Equal("Not running", GetWinampSong())
        Assert.Contains("Winamp application unreachable.", WADoCommand("CONTROL", "PLAY", ""))
        Assert.Contains("Winamp application unreachable.", WADoCommand("NORMAL", "GOLDSHIRE", "ELWYNN FOREST"))
    End Sub

End Class
