Public Class MonitorTests

    <Fact>
    Public Sub MonitoringStartsWinampWhenAskedAndStops()
        Dim dir As String = NewAppDir()
        Dim form As MainForm = ShowMainForm()
        Try
            WAChangesMade = False
            WAStartWinamp = True
            WAFileWinamp = WinampPath()
            form.btnMonitor.PerformClick()
            Assert.True(form.timerMonitor.Enabled)
            Assert.NotEqual(0L, FindWinampWindow().ToInt64())
            Assert.False(form.gbxConfig.Visible)
            form.btnMonitor.PerformClick()
            Assert.False(form.timerMonitor.Enabled)
            Assert.True(form.gbxConfig.Visible)
            Assert.Contains("Monitoring of CONFIG.WTF Stopped.", LogText(form))
        Finally
            WAStartWinamp = False
            For Each winamp As Process In Process.GetProcessesByName("WINAMP.EXE")
                StopWinamp(winamp)
            Next
            form.Dispose()
        End Try
    End Sub

End Class
