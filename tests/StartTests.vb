''' <summary>
''' Checks that showing MainForm loads the settings file into its boxes and globals and the cache
''' lines into WACacheBox, leaving WAChangesMade false.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoadTakesTheSettingsFileAndTheCache()
        Dim dir As String = NewAppDir()
        WriteLines(Path.Combine(dir, "WoWAMP.CFG"), "[DEFAULT]", "DELAY > 300", "ITERATIONS > 7", "RANDOM > NO", "REPEAT > NO",
                   "SUPPRESSLOG > NO", "SHOWSONG > YES", "WOWDIR > " & dir.ToUpper() & "\", "", "[PLAYLIST]")
        ' Each cache line holds file name, song position, track and date, each ending in ">".
        WriteLines(Path.Combine(dir, "WoWCACHE.CFG"), "/A.M3U>5>2>1/1/2026 00:00:00>", "/B.M3U>9>1>1/1/2026 00:00:00>")
        Dim form As MainForm = ShowMainForm()
        Try
            Assert.Equal("300", form.txtDelay.Text)
            Assert.Equal("7", form.txtIterations.Text)
            Assert.Equal(7, WAIterations)
            Assert.False(form.chkRandom.Checked)
            Assert.False(form.chkRepeat.Checked)
            Assert.True(form.chkShowSong.Checked)
            Assert.Equal(dir.ToUpper() & "\", form.txtWoWDir.Text)
            Assert.Equal(2, WACacheBox.Items.Count)
            Assert.Contains("Reading Configuration Data", LogText(form))
            ' Loading logs the count of cache entries read.
            Assert.Contains("Loaded 2 cached entries.", LogText(form))
            Assert.False(WAChangesMade)
        Finally
            Quietly(form)
        End Try
    End Sub

End Class
