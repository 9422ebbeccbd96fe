<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gives each test a fresh folder as the program's own folder and resets the shared settings
''' that the program's modules keep between calls.
''' </summary>
Public Module TestSupport

    Public Function NewAppDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "WOWAMPTEST" & Guid.NewGuid().ToString("N").ToUpper())
        Directory.CreateDirectory(dir)
        WAAppDir = dir & "\"
        ' The program upper-cases the paths it stores, so files are named in upper case and
        ' found from this folder.
        Environment.CurrentDirectory = dir
        WARandom = False
        WARepeat = False
        WAFileCache = WADefaultFileCache
        WACacheBox.Items.Clear()
        WALastPlayFile = ""
        WALastZone = ""
        WALastMinimap = ""
        WAChangesMade = False
        IntLastCommandOrder = 100
        intCurrentIteration = 0
        strLastTickMessage = ""
        boolInTick = False
        Return dir
    End Function

    ''' <summary>Starts the Winamp stand-in (stubs/bin) in the current folder and waits for its window.</summary>
    Public Function StartWinamp() As Process
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Dim info As New ProcessStartInfo(Path.Combine(dir, "stubs", "bin", "WINAMP.EXE"))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.WorkingDirectory = Environment.CurrentDirectory
        Dim winamp As Process = Process.Start(info)
        For tries As Integer = 1 To 100
            If FindWinampWindow().ToInt64() <> 0 Then Return winamp
            Threading.Thread.Sleep(50)
        Next
        Throw New InvalidOperationException("The Winamp stand-in did not start.")
    End Function

    ''' <summary>Stops the stand-in and returns what it printed.</summary>
    Public Function StopWinamp(ByVal winamp As Process) As String
        winamp.Kill()
        winamp.WaitForExit()
        Return winamp.StandardOutput.ReadToEnd()
    End Function

    ''' <summary>Writes a file with CR+LF line ends, as the program's loaders expect.</summary>
    Public Sub WriteLines(ByVal file As String, ByVal ParamArray lines() As String)
        System.IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    ''' <summary>Shows a MainForm, which runs its Load, and returns it.</summary>
    Public Function ShowMainForm() As MainForm
        Dim form As New MainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Function LogText(ByVal form As MainForm) As String
        Dim lines As New System.Collections.Generic.List(Of String)
        For Each item As Object In form.lstEvents.Items
            lines.Add(CStr(item))
        Next
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>Runs one of the form's private routines, as its event handlers do.</summary>
    Public Sub CallPrivate(ByVal form As MainForm, ByVal name As String)
        GetType(MainForm).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)
    End Sub

End Module
