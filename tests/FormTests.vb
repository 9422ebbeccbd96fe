''' <summary>The jobs of the main window, through its own handlers.</summary>
Public Class FormTests

    <Fact>
    Public Sub LeavingTheBoxesClampsDelayAndIterations()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' The iterations box gets no Leave call here, yet both values are expected to be
            ' clamped after the delay box is left. 500 iterations becomes 90 and 10 ms becomes 50,
            ' both boxes are rewritten, and the log shows the clamped pair.
            form.txtIterations.Text = "500"
            TypeInto(form, form.txtDelay, "10")
            Assert.Equal(90, WAIterations)
            Assert.Equal(50, WADelay)
            Assert.Equal("90", form.txtIterations.Text)
            Assert.Equal("50", form.txtDelay.Text)
            Assert.Contains("Delay set to 90 iteration(s) of 50 milliseconds each.", LogText(form))
        Finally
            ' Quietly clears WAChangesMade before disposing, so closing raises no save question
            ' that would block the test.
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub TheWoWFolderIsTypedOrPickedAndItsWTFFileLookedFor()
        Dim dir As String = NewAppDir()
        ' A WTF folder holding CONFIG.WTF makes the typed folder valid. The folder is typed with a
        ' trailing slash, and the log joins it with "WTF\" exactly as typed, double space
        ' included.
        Directory.CreateDirectory(Path.Combine(dir, "WTF"))
        WriteLines(Path.Combine(dir, "WTF", "CONFIG.WTF"), "SET WOWAMP ""1-CONTROL|PLAY""")
        Dim form As MainForm = ShowMainForm()
        Try
            TypeInto(form, form.txtWoWDir, dir & "/")
            Assert.Equal(dir & "/", WADirWoW)
            Assert.True(WAValidWTF)
            Assert.Contains("Found CONFIG.WTF in  " & dir & "/WTF\", LogText(form))
            ' A folder without WTF\CONFIG.WTF clears WAValidWTF.
            TypeInto(form, form.txtWoWDir, "/NOWHERE/")
            Assert.False(WAValidWTF)
            ' The browse dialog is answered with a full file name, whose folder is then taken
            ' through GetPath.
            Using New DialogAnswers(Path.Combine(dir, "WTF", "CONFIG.WTF"))
                form.btnWoWBrowse.PerformClick()
            End Using
            ' GetPath keeps only paths with a drive letter, so a picked Unix path leaves the folder empty.
            Assert.Equal("", form.txtWoWDir.Text)
            Assert.Contains("User Browsing for New WoW Directory", LogText(form))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub TheWinampApplicationIsTypedOrPickedAndChecked()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' A path that does not lead to the application logs a warning, then logs as its last
            ' line that the application could not be found.
            TypeInto(form, form.txtWinampDir, "/NOWHERE/PLAYER")
            Assert.Contains("Winamp application seems irregular", LogText(form))
            Assert.EndsWith("Could not find Winamp application.", LogText(form))
            ' Picking the application file through the browse button stores the full path in both
            ' WAFileWinamp and the box, and the last log line confirms it.
            Using New DialogAnswers(WinampPath())
                form.btnWinampBrowse.PerformClick()
            End Using
            Assert.Equal(WinampPath(), WAFileWinamp)
            Assert.Equal(WinampPath(), form.txtWinampDir.Text)
            Assert.EndsWith("Found Winamp Application", LogText(form))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub CheckBoxesSetTheirOptions()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' Each check box writes straight into its global setting and marks WAChangesMade, so
            ' no Leave or commit step is needed.
            form.chkRandom.Checked = False
            form.chkRepeat.Checked = False
            form.chkStartup.Checked = True
            form.chkStartWinamp.Checked = True
            form.chkLogSuppress.Checked = True
            form.chkShowSong.Checked = True
            Assert.False(WARandom)
            Assert.False(WARepeat)
            Assert.True(WAStartup And WAStartWinamp And WASuppressLog And WAShowSong)
            Assert.True(WAChangesMade)
        Finally
            ' NewAppDir does not reset WASuppressLog, so it is cleared here to keep logging on for
            ' later tests.
            WASuppressLog = False
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub CommitSavesOnYesAndRevertsOnNo()
        Dim dir As String = NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' Answering Yes to the commit question writes RANDOM > NO into WoWAMP.CFG in the app
            ' folder and clears WAChangesMade.
            form.chkRandom.Checked = False
            Using New DialogAnswers(DialogResult.Yes)
                form.btnCommitChanges.PerformClick()
            End Using
            Assert.Contains("RANDOM > NO", File.ReadAllText(Path.Combine(dir, "WoWAMP.CFG")))
            Assert.False(WAChangesMade)
            form.chkRandom.Checked = True
            ' Answering No reverts the unsaved change, so the box and WARandom return to the saved
            ' false.
            Using New DialogAnswers(DialogResult.No)
                form.btnCommitChanges.PerformClick()
            End Using
            Assert.False(form.chkRandom.Checked)
            Assert.False(WARandom)
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub APlaylistEntryIsAskedForConfirmedAndStored()
        Dim dir As String = NewAppDir()
        Dim music As String = Path.Combine(dir, "BATTLE.M3U")
        WriteLines(music, "ONE.MP3")
        Dim form As MainForm = ShowMainForm()
        Try
            ' The answers follow the dialog order: playlist file, zone name, Yes, entry name, Yes.
            ' Key, entry and path are stored upper-cased, but the log shows the path as picked.
            Using New DialogAnswers(music, "Elwynn Forest", DialogResult.Yes, "Battle Music", DialogResult.Yes)
                form.btnPlaylists.PerformClick()
            End Using
            Assert.Equal(music.ToUpper(), SearchConfig("ELWYNN FOREST", "BATTLE MUSIC"))
            Assert.Contains("Config Value Added: [ELWYNN FOREST]\BATTLE MUSIC > " & music, LogText(form))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub DefaultNormalMusicGoesUnderThePlaylistKey()
        Dim dir As String = NewAppDir()
        Dim music As String = Path.Combine(dir, "CALM.M3U")
        WriteLines(music, "ONE.MP3")
        Dim form As MainForm = ShowMainForm()
        Try
            ' An older normal entry exists under the default key, and the dialogs are answered
            ' Yes, the file, No, No.
            AddConfig(WADefaultKey, WAEntryNormal, "OLD.M3U")
            Using New DialogAnswers(DialogResult.Yes, music, DialogResult.No, DialogResult.No)
                form.btnDefaults.PerformClick()
            End Using
            ' Default normal music goes under the playlist key, and the old entry under the
            ' default key is removed. No combat entry is set.
            Assert.Equal(music.ToUpper(), SearchConfig(WAPlayListKey, WAEntryNormal))
            Assert.Equal(constNOTHING, SearchConfig(WADefaultKey, WAEntryNormal))
            Assert.Equal(constNOTHING, SearchConfig(WAPlayListKey, WAEntryCombat))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub APresetIsStoredInItsSlot()
        Dim dir As String = NewAppDir()
        Dim music As String = Path.Combine(dir, "PRESET.M3U")
        WriteLines(music, "ONE.MP3")
        Dim form As MainForm = ShowMainForm()
        Try
            ' The slot number is typed as "2" and confirmed, then the file is picked, so the value
            ' lands under PRESET2.
            Using New DialogAnswers("2", DialogResult.Yes, music)
                form.btnPresets.PerformClick()
            End Using
            Assert.Equal(music.ToUpper(), SearchConfig(WAPresetKey, "PRESET2"))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingWithoutShiftOnlySaysSo()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            AddConfig(WAPlayListKey, WAEntryNormal, "CALM.M3U")
            AddConfig(WAPresetKey, "PRESET1", "ONE.M3U")
            ' Each button shows one message, answered with OK. Two recorded titles show that each
            ' click opened exactly one dialog, and neither entry is deleted.
            Dim answers As New DialogAnswers(DialogResult.OK, DialogResult.OK)
            Using answers
                form.btnDeleteEntry.PerformClick()
                form.btnDeletePreset.PerformClick()
            End Using
            Assert.Equal(2, answers.Titles.Count)
            Assert.Equal("CALM.M3U", SearchConfig(WAPlayListKey, WAEntryNormal))
            Assert.Equal("ONE.M3U", SearchConfig(WAPresetKey, "PRESET1"))
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub SongOptionsAreAskedClampedAndShown()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            ' Five input boxes are answered in turn. Horizontal is 10%. Vertical 150 is clamped to
            ' 100. The entrance effect is upper-cased. An unknown exit effect becomes DISAPPEAR.
            ' Alpha 5 is raised to 10.
            Using New DialogAnswers("10", "150", "fadein", "sideways", "5")
                form.btnSongOptions.PerformClick()
            End Using
            Assert.Equal(10, WAShowSongH)
            Assert.Equal(100, WAShowSongV)
            Assert.Equal("FADEIN", WAShowSongIn)
            Assert.Equal("DISAPPEAR", WAShowSongOut)
            Assert.Equal(10, WAShowSongAlpha)
            ' The title window is shown with the saved position as its text.
            Assert.True(osdwindow.Visible)
            Assert.Equal("Song title positioning saved.  H: 10% V: 100%", osdwindow.lblText.Text)
        Finally
            ' osdwindow is shared across tests, so it is closed here as well as the form.
            osdwindow.Close()
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub SongOptionsSurviveASaveAndAReload()
        NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            WAShowSongIn = "SLIDEUP"
            WAShowSongOut = "FADEOUT"
            WAShowSongH = 20
            ' ASaveConfigurationFile and AReadConfigurationFile are private, so they are run by
            ' reflection. Values set before the save and blanked in between must come back from
            ' the file.
            CallPrivate(form, "ASaveConfigurationFile")
            WAShowSongIn = ""
            WAShowSongOut = ""
            WAShowSongH = 0
            CallPrivate(form, "AReadConfigurationFile")
            Assert.Equal("SLIDEUP", WAShowSongIn)
            Assert.Equal("FADEOUT", WAShowSongOut)
            Assert.Equal(20, WAShowSongH)
        Finally
            Quietly(form)
        End Try
    End Sub

    <Fact>
    Public Sub CloseSavesOnYesLeavesOnNoAndStaysOnCancel()
        Dim dir As String = NewAppDir()
        Dim config As String = Path.Combine(dir, "WoWAMP.CFG")
        Dim form As MainForm = ShowMainForm()
        ' The delay box is set without a Leave call. Closing with Yes must still save DELAY > 300
        ' and also write WoWCACHE.CFG.
        form.txtDelay.Text = "300"
        Using New DialogAnswers(DialogResult.Yes)
            form.Close()
        End Using
        Assert.Contains("DELAY > 300", File.ReadAllText(config))
        Assert.True(File.Exists(Path.Combine(dir, "WoWCACHE.CFG")))

        form = ShowMainForm()
        ' Flipping a box marks a change, so closing asks the question, and Cancel keeps the form
        ' visible.
        form.chkRandom.Checked = Not form.chkRandom.Checked
        Using New DialogAnswers(DialogResult.Cancel)
            form.Close()
        End Using
        Assert.True(form.Visible)
        Dim before As String = File.ReadAllText(config)
        ' Answering No closes without writing, which leaves the settings file text unchanged.
        Using New DialogAnswers(DialogResult.No)
            form.Close()
        End Using
        Assert.False(form.Visible)
        Assert.Equal(before, File.ReadAllText(config))
    End Sub

End Class
