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
        WAFileCache = WADefaultFileCache
        WACacheBox.Items.Clear()
        WALastPlayFile = ""
        WALastZone = ""
        WALastMinimap = ""
        WALastWinAMPSong = ""
        WAChangesMade = False
        WARandom = False
        WARepeat = False
        WAShowSong = False
        WAStartWinamp = False
        WAIterations = WADefaultIterations
        IntLastCommandOrder = 100
        intCurrentIteration = 0
        strLastTickMessage = ""
        boolInTick = False
        LoadConfigFile()
        Return dir
    End Function

    ''' <summary>Writes a file with CR+LF line ends, as the program's loaders expect.</summary>
    Public Sub WriteLines(ByVal file As String, ByVal ParamArray lines() As String)
        System.IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    Public Function WinampPath() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return Path.Combine(dir, "stubs", "bin", "WINAMP.EXE")
    End Function

    ''' <summary>Starts the Winamp stand-in in the current folder and waits for its window.</summary>
    Public Function StartWinamp() As Process
        Dim info As New ProcessStartInfo(WinampPath())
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
        If Not winamp.StartInfo.RedirectStandardOutput Then Return ""
        Return winamp.StandardOutput.ReadToEnd()
    End Function

    ''' <summary>Shows a MainForm, which runs its Load, and returns it.</summary>
    Public Function ShowMainForm() As MainForm
        Dim form As New MainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Disposes of a form without the unsaved-changes question.</summary>
    Public Sub Quietly(ByVal form As MainForm)
        WAChangesMade = False
        form.Dispose()
    End Sub

    Public Function LogText(ByVal form As MainForm) As String
        Dim lines As New System.Collections.Generic.List(Of String)
        For Each item As Object In form.lstEvents.Items
            lines.Add(CStr(item))
        Next
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>Runs one of the form's private routines or event handlers.</summary>
    Public Sub CallPrivate(ByVal form As MainForm, ByVal name As String, ByVal ParamArray args() As Object)
        GetType(MainForm).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, args)
    End Sub

    ''' <summary>Types into a text box and leaves it, as its Enter and Leave handlers see it.</summary>
    Public Sub TypeInto(ByVal form As MainForm, ByVal box As TextBox, ByVal text As String)
        If box Is form.txtWoWDir OrElse box Is form.txtWinampDir Then CallPrivate(form, box.Name & "_Enter", box, EventArgs.Empty)
        box.Text = text
        CallPrivate(form, box.Name & "_Leave", box, EventArgs.Empty)
    End Sub

End Module

''' <summary>
''' Answers the program's modal dialogs in turn, from a timer that ticks while a dialog waits: a
''' DialogResult presses that button, a String is typed into the dialog (an input box, or a file
''' dialog's file name) and confirmed.
''' </summary>
Public Class DialogAnswers
    Implements IDisposable

    Private ReadOnly replies As New System.Collections.Generic.Queue(Of Object)
    Public ReadOnly Titles As New System.Collections.Generic.List(Of String)
    Private WithEvents answerTimer As New Timer With {.Interval = 50}

    Public Sub New(ByVal ParamArray answers() As Object)
        For Each answer As Object In answers
            replies.Enqueue(answer)
        Next
        answerTimer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        For Each dialog As Form In New System.Collections.ArrayList(Application.OpenForms)
            If dialog.Modal AndAlso dialog.Visible AndAlso dialog.DialogResult = DialogResult.None AndAlso replies.Count > 0 Then
                Titles.Add(dialog.Text)
                Dim reply As Object = replies.Dequeue()
                If TypeOf reply Is DialogResult Then
                    dialog.DialogResult = CType(reply, DialogResult)
                    Return
                End If
                For Each field As Control In dialog.Controls
                    If TypeOf field Is TextBox OrElse (TypeOf field Is ComboBox AndAlso CType(field, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList) Then field.Text = CStr(reply)
                Next
                For Each button As Control In dialog.Controls
                    If TypeOf button Is Button AndAlso (button.Text = "OK" OrElse button.Text = "Open") Then CType(button, Button).PerformClick()
                Next
                Return
            End If
        Next
    End Sub

    ''' <summary>Stops answering; every answer must have been used.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Stop()
        Assert.Empty(replies)
    End Sub

End Class
