' Drives an external media player from this program by finding its top-level window by class name
' and posting Windows messages to it through user32 calls declared here. SetMediaPlayer maps
' simple text commands onto the WAC_ helpers. PlayFile swaps in a new playlist and saves the old
' one's position in Cache. It restores the new playlist's position when the cache entry's date
' matches the file. GetWinampSong reads the current title back from the window caption. Every WAC_
' helper shares lastCommandID, so a short pause follows a message only when its ID differs from
' the previous one sent.
Imports System.runtime.InteropServices
Imports System.IO

Public Module MediaPlayer
    ''' <summary>
    ''' Suffix the player appends to its window caption; GetWinampSong uses it to find and strip the
    ''' title's tail.
    ''' </summary>
    Public Const strTtlEnd As String = " - Winamp"
    Public Const WM_COPYDATA As Integer = 74
    Public Const WM_COMMAND As Integer = &H111
    Public Const WM_USER As Integer = &H400
    ''' <summary>
    ''' Window class searched for by FindWinampWindow and GetWinampSong; the caption is ignored, so
    ''' any window of this class matches.
    ''' </summary>
    Public Const WINAMP_CLASSNAME As String = "Winamp v1.x"
    ''' <summary>
    ''' Milliseconds every WAC_ helper except WAC_SetShuffle pauses after sending a command whose ID
    ''' differs from lastCommandID.
    ''' </summary>
    Public Const WAC_sleep As Integer = 5
    Public Const WINAMP_IPC_PLAYFILE As Integer = 100

    ' Import the necessary DLLs to control Winamp.
    ' Passed as plain strings, which FindWindow only reads: Mono cannot marshal a Nothing title
    ' as a Declare's usual writable string.
    Declare Auto Function FindWindow Lib "user32" ( _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpClassName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' The ANSI SendMessage entry point, so the COPYDATASTRUCT string goes out as single-byte
    ''' characters; the structure is passed by reference, giving the player a pointer in lParam.
    ''' </summary>
    Declare Function CopyDataSendMessage Lib "user32" Alias "SendMessageA" ( _
        ByVal hWnd As IntPtr, _
        ByVal wMsg As Integer, _
        ByVal wParam As Integer, _
        ByRef lParam As COPYDATASTRUCT) As Integer

    ''' <summary>
    ''' Integer-only SendMessage used by the WAC_ helpers; the return value carries the answer for
    ''' the Get queries.
    ''' </summary>
    Declare Auto Function SendMessage Lib "user32" ( _
        ByVal hWnd As IntPtr, _
        ByVal Msg As Integer, _
        ByVal wParam As Integer, _
        ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Fills the caller's preallocated string buffer with the window caption and returns the number
    ''' of characters written, or 0 on failure.
    ''' </summary>
    Declare Auto Function GetWindowText Lib "user32" ( _
        ByVal hwnd As IntPtr, _
        ByVal lpString As String, _
        ByVal cch As Integer) As Integer

    ''' <summary>
    ''' Groups the message IDs by the message that carries them: WM_COPYDATA_IDs go in dwData,
    ''' WM_USER_IDs in lParam with data in wParam, WM_COMMAND_IDs in wParam with lParam 0.
    ''' </summary>
    Public Class WINAMPClass
        Public Const WM_COPYDATA = 74
        Public Const WM_COMMAND = &H111
        Public Const WM_USER = &H400
        Public ClassName As String = WINAMP_CLASSNAME

        ' In order to send messages to Winamp, I will often make reference to these 
        Public Class WM_COPYDATA_IDs
            ''' <summary>
            ''' Same value as WINAMP_IPC_PLAYFILE, which PlayFile actually puts in dwData.
            ''' </summary>
            Public Const Playfile = 100
        End Class

        ''' <summary>
        ''' Sent with WM_USER; the WAC_ helpers put the ID in lParam and any argument, such as a
        ''' position or a 0/1 flag, in wParam.
        ''' </summary>
        Public Class WM_USER_IDs
            Public Const Play = 100
            Public Const ClearPlaylist = 101
            Public Const BeginPlayTrack = 102
            Public Const SetShuffle = 252
            Public Const SetSongPosMS = 106
            Public Const SetTrackPos = 121
            Public Const GetStatus = 104
            Public Const GetSongPosMS = 105
            Public Const GetTrackPos = 125
            Public Const SetRepeat = 253
        End Class

        ''' <summary>
        ''' Sent with WM_COMMAND as wParam, the same way a menu click would arrive; the player
        ''' ignores lParam, so the helpers pass 0.
        ''' </summary>
        Public Class WM_COMMAND_IDs
            Public Const PreviousTrack = 40044
            Public Const NextTrack = 40048
            Public Const PlayTrack = 40045
            Public Const PauseUnpause = 40046
            Public Const StopTrack = 40047
            Public Const StopFadeTrack = 40147
            Public Const Forward5sec = 40148
            Public Const Rewind5sec = 40144
            Public Const GoStartPlaylist = 40154
            Public Const GoEndPlaylist = 40158
            Public Const OpenFileDialog = 40029
            Public Const OpenURLDialog = 40155
            Public Const OpenFileInfo = 40188
            Public Const TimeDisplayElapsed = 40037
            Public Const TimeDisplayRemaining = 40038
            Public Const TogglePreferences = 40012
            Public Const OpenVisOptions = 40190
            Public Const OpenVisPluginOptions = 40191
            Public Const ExecuteVisPlugin = 40192
            Public Const AboutBox = 40041
            Public Const ToggleTitleAutoscroll = 40189
            Public Const ToggleAlwaysOnTop = 40019
            Public Const ToggleWindowshade = 40064
            Public Const TogglePlaylistWindowshade = 40266
            Public Const ToggleDoublesizeMode = 40165
            Public Const ToggleEQ = 40036
            Public Const TogglePlaylistEditor = 40040
            Public Const ToggleMainWindowVisible = 40258
            Public Const ToggleMinibrowser = 40298
            Public Const ToggleEasymove = 40186
            Public Const RaiseVolume1percent = 40058
            Public Const LowerVolume1percent = 40059
            Public Const ToggleRepeat = 40022
            Public Const ToggleShuffle = 40023
            Public Const OpenJumptoTime = 40193
            Public Const OpenJumptoFile = 40194
            Public Const OpenSkinSelector = 40219
            Public Const ConfigureVisPlugin = 40221
            Public Const ReloadSkin = 40291
            Public Const CloseWinamp = 40001
            Public Const PlaylistBack10Tracks = 40197
            Public Const ShowEditBookmarks = 40320
            Public Const AddTrackAsBookmark = 40321
            Public Const PlayAudioCD = 40323
            Public Const LoadEQPreset = 40253
            Public Const SaveEQPrset = 40254
            Public Const OpenPresets = 40172
            Public Const OpenAutoLoadPresets = 40173
            Public Const LoadDefaultPreset = 40174
            Public Const OpenSavePresets = 40175
            Public Const OpenAutoLoadSavePreset = 40176
            Public Const OpenDeletePreset = 40178
            Public Const OpenDeleteAutoLoadPreset = 40180
        End Class
    End Class

    ''' <summary>
    ''' Layout for WM_COPYDATA: dwData is the request ID, cbData the byte count of the data and
    ''' lpData the string, marshalled as a pointer to ANSI text.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Dim dwData As Integer
        Dim cbData As Integer
        Dim lpData As String
    End Structure

    ''' <summary>
    ''' Shared across all WAC_ helpers; holds the last ID sent so that a run of identical commands,
    ''' such as the ten volume steps, skips the pause after each repeat.
    ''' </summary>
    Public lastCommandID As Integer = 0

    Public Winamp As New WINAMPClass

    ''' <summary>
    ''' Returns a log text rather than raising errors, so callers can show it as is. Arg1 and Arg2
    ''' are not read here.
    ''' </summary>
    Public Function SetMediaPlayer(ByVal strCommand As String, Optional ByVal Arg1 As String = "", Optional ByVal Arg2 As Long = -1) As String
        Dim strResult As String = ""
        Dim Winwnd As IntPtr

        ' The configured player name is trimmed and uppercased before comparison, so spacing and
        ' case in the setting do not matter.
        Select Case UCase(Trim(WAMediaPlayer))
            Case Constants.WAPlayerWinamp   ' Winamp is the player of choice
                Winwnd = FindWinampWindow()
                ' A zero handle means FindWindow found no window of the player's class, meaning
                ' the player is not running.
                If Winwnd.ToInt32 = 0 Then
                    strResult &= "Winamp application unreachable." & Constants.CrLF
                Else
                    Select Case strCommand
                        Case Constants.WAControlPlay
                            WAC_Play(Winwnd)
                        Case Constants.WAControlStop
                            WAC_Stop(Winwnd)
                        Case Constants.WAControlPause
                            WAC_Pause(Winwnd)
                        Case Constants.WAControlNext
                            WAC_Next(Winwnd)
                        Case Constants.WAControlPrev
                            WAC_Prev(Winwnd)
                        Case Constants.WAControlVolDn
                            WAC_VolDN(Winwnd)
                        Case Constants.WAControlVolUp
                            WAC_VolUP(Winwnd)
                    End Select
                    ' Appended whenever the window was found, even when strCommand matched none of
                    ' the cases above and nothing was sent.
                    strResult &= "Issuing " & strCommand & " Command to Winamp" & Constants.CrLF
                End If
            Case Else   ' We don't go for any other players right now
                strResult &= "Could not find appropriate media player." & Constants.CrLF
                strResult &= "Currently, only WINAMP is supported." & Constants.CrLF
        End Select

        SetMediaPlayer = strResult

    End Function
    ''' <summary>
    ''' Loads strFileName as the player's playlist and returns a log of what happened. It skips the
    ''' work when the name equals WALastPlayFile, ignoring case and surrounding spaces.
    ''' </summary>
    Public Function PlayFile(ByVal strFileName As Object) As String
        Dim cds As New COPYDATASTRUCT
        Dim hwnd As IntPtr
        Dim sendResult As Object
        Dim strResult As String = ""
        Dim useCache As Boolean
        Dim cacheEntry As Cache.WoWAMPCache
        Dim lastFile As Object
        Dim status As Integer
        Dim newEntry As Cache.WoWAMPCache
        Dim lastModified, songPos, trackPos, fileModified As Object
        Dim curTrack, iTries As Integer

        If UCase(Trim(strFileName)) <> UCase(Trim(WALastPlayFile)) Then
            hwnd = FindWinampWindow()
            If hwnd.ToInt32 <> 0 Then
                If File.Exists(strFileName) = True Then
                    lastFile = WALastPlayFile
                    ' Remember where the previous playlist stopped
                    If File.Exists(WALastPlayFile) And Trim(UCase(WALastPlayFile)) <> "" Then
                        ' Position is saved only when the player reports playing (1) or paused
                        ' (3); a stopped player would give a position unrelated to the listener's
                        ' place.
                        status = WAC_GetStatus(hwnd)
                        If status = 1 Or status = 3 Then
                            ' Milliseconds are cut down to whole seconds: 125400 ms gives
                            ' Int(125.4) = 125 seconds, which the restore later multiplies back to
                            ' 125000 ms.
                            songPos = Int(WAC_GetSongPosMS(hwnd) / 1000)
                            trackPos = WAC_GetTrackPos(hwnd)
                            ' The file date is stored as text in the cache's own format, so later
                            ' validity checks are plain string comparisons rather than date
                            ' arithmetic.
                            lastModified = Format(File.GetLastWriteTime(WALastPlayFile), Cache.WoWAMPCacheConsts.DateFormat)
                            newEntry.DateModified = lastModified
                            newEntry.FileName = lastFile
                            newEntry.TrackPosition = trackPos
                            newEntry.SongPosition = songPos
                            Cache.AddCacheEntry(newEntry)
                            strResult &= "    Cache Entry Added: " & Str(newEntry.SongPosition) & " seconds into track " & Str(newEntry.TrackPosition) & Constants.CrLF
                        Else
                            strResult &= "    Will not add cache entry, Winamp is stopped." & Constants.CrLF
                        End If
                    End If

                    ' The playlist is cleared first so the file sent next replaces the old list
                    ' instead of being appended to it.
                    WAC_ClearPlaylist(hwnd)
                    cds.dwData = WINAMP_IPC_PLAYFILE
                    cds.lpData = strFileName
                    ' One more than the string length, to count the terminating null byte the
                    ' player reads up to.
                    cds.cbData = Len(strFileName) + 1
                    ' A synchronous send: the call returns only after the player has taken the
                    ' file name, so the play and seek steps that follow act on the new list.
                    sendResult = CopyDataSendMessage(hwnd, WM_COPYDATA, 0, cds)

                    ' Look for a saved position for the new playlist
                    cacheEntry = Cache.GetCacheEntry(strFileName)
                    ' Cached positions are used only when the entry exists and its stored date
                    ' equals the playlist file's current write time; an edited playlist may have
                    ' moved its tracks.
                    useCache = False
                    If cacheEntry.EntryCached = True Then
                        fileModified = Format(File.GetLastWriteTime(strFileName), Cache.WoWAMPCacheConsts.DateFormat)
                        If UCase(Trim(fileModified)) = UCase(Trim(cacheEntry.DateModified)) Then
                            strResult &= "    Found valid playlist cache: " & Str(cacheEntry.SongPosition) & " seconds into track #" & Str(cacheEntry.TrackPosition) & Constants.CrLF
                            useCache = True
                        Else
                            strResult &= "    Found cache data for this playlist, but playlist is newer than entry." & Constants.CrLF
                        End If
                    End If

                    ' Shuffle is switched off before playing and seeking so track numbers follow
                    ' playlist order; the user's shuffle setting is applied only after the
                    ' restore.
                    WAC_SetShuffle(hwnd, 0)
                    WAC_Play(hwnd)
                    ' WAC_SetTrackPos takes the same numbering WAC_GetTrackPos returns, so cached
                    ' values need no conversion.
                    If useCache = True Then
                        WAC_SetTrackPos(hwnd, cacheEntry.TrackPosition)
                        iTries = 1
                        curTrack = WAC_GetTrackPos(hwnd)
                        ' Up to five single-track steps correct a jump that missed. For example,
                        ' cached track 7 and landed on track 5: two Next steps reach 7, and the
                        ' loop ends on the match or after the fifth try.
                        Do Until iTries > 5 Or curTrack = cacheEntry.TrackPosition
                            If curTrack > cacheEntry.TrackPosition Then
                                WAC_Prev(hwnd)
                            End If
                            If curTrack < cacheEntry.TrackPosition Then
                                WAC_Next(hwnd)
                            End If
                            curTrack = WAC_GetTrackPos(hwnd)
                            iTries += 1
                        Loop
                    End If
                    ' The seek comes after the track is fixed, since the position is within the
                    ' current track: 125 cached seconds becomes 125000 ms.
                    If useCache = True Then
                        WAC_SetSongPosMS(hwnd, cacheEntry.SongPosition * 1000)
                    End If

                    ' WARandom and WARepeat are applied last so the restored track is not replaced
                    ' by a shuffled pick.
                    If WARandom = True Then
                        WAC_SetShuffle(hwnd, 1)
                    Else
                        WAC_SetShuffle(hwnd, 0)
                    End If
                    If WARepeat = True Then
                        WAC_SetRepeat(hwnd, 1)
                    Else
                        WAC_SetRepeat(hwnd, 0)
                    End If

                    ' Recorded only after a successful load, so a missing file or unreachable
                    ' player leaves the previous name in place and a retry with the same name is
                    ' attempted again.
                    WALastPlayFile = strFileName
                Else
                    strResult = strResult + "    File does not exist: " + strFileName + Constants.CrLF
                End If
            Else
                strResult &= "    Winamp application unreachable." & Constants.CrLF
            End If
        Else
            strResult &= "    Playlist result was the same, skipping." & Constants.CrLF
        End If

        PlayFile = strResult

    End Function
    ' Shortcuts for WM_COMMAND commands
    Public Sub WAC_Next(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.NextTrack
        ' The command ID travels in wParam and lParam is 0, unlike the WM_USER helpers which swap
        ' the two roles.
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        ' The pause happens only when the ID changes; calling WAC_Next twice in a row sends the
        ' second message with no delay.
        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_SetShuffle(ByVal hwind As IntPtr, ByVal value As Integer)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_USER_IDs.SetShuffle
        ' The flag (0 off, 1 on) rides in wParam and the request ID in lParam.
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, value, iCommand)

        If iCommand <> lastCommandID Then
            ' Pauses 20 ms rather than WAC_sleep.
            Sleep(20)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_ClearPlaylist(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_USER_IDs.ClearPlaylist
        ' wParam is 0 here; only the request ID in lParam matters.
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, 0, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_Play(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.PlayTrack
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_SkipForward5Sec(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.Forward5sec
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_SetSongPosMS(ByVal hwind As IntPtr, ByVal milliseconds As Integer)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_USER_IDs.SetSongPosMS
        ' wParam carries the absolute position in milliseconds within the current track.
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, milliseconds, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_SetTrackPos(ByVal hwind As IntPtr, ByVal trackpos As Integer)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_USER_IDs.SetTrackPos
        ' Callers pass the same number WAC_GetTrackPos returns, one above the player's own index,
        ' so the value sent is trackpos - 1. PlayFile checks the track it lands on afterwards.
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, trackpos - 1, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_Pause(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.PauseUnpause
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Function WAC_GetTrackPos(ByVal hwind As IntPtr) As Integer
        Dim iCommand As Integer
        Dim wmResult As Integer

        iCommand = WINAMPClass.WM_USER_IDs.GetTrackPos
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, 0, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

        ' Shifts the player's zero-based index up by one, so the first track reports as 1;
        ' WAC_SetTrackPos undoes the shift.
        Return wmResult + 1

    End Function
    Public Function WAC_GetSongPosMS(ByVal hwind As IntPtr) As Integer
        Dim iCommand As Integer
        Dim wmResult As Integer

        iCommand = WINAMPClass.WM_USER_IDs.GetSongPosMS
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, 0, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

        ' The player's answer arrives as the SendMessage return value; no data is copied back.
        WAC_GetSongPosMS = wmResult

    End Function
    Public Function WAC_GetStatus(ByVal hwind As IntPtr) As Integer
        Dim iCommand As Integer
        Dim wmResult As Integer

        iCommand = WINAMPClass.WM_USER_IDs.GetStatus
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, 0, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

        ' 1 = Playing, 3 = Paused, 0 = Stopped
        WAC_GetStatus = wmResult

    End Function
    Public Sub WAC_Prev(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.PreviousTrack
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_Stop(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.StopTrack
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Sub WAC_StopFade(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.StopFadeTrack
        wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If
        ' Blocks the caller, polling every 200 ms, until the status is neither playing (1) nor
        ' paused (3); each check sends two status queries.
        Do Until WAC_GetStatus(hwind) <> 3 And WAC_GetStatus(hwind) <> 1
            Sleep(200)
        Loop
    End Sub
    Public Sub WAC_VolUP(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim icount As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.RaiseVolume1percent
        ' Ten one-percent commands per call, so each volume step in SetMediaPlayer moves the
        ' volume by ten of the player's steps.
        For icount = 1 To 10
            wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

            If iCommand <> lastCommandID Then
                Sleep(WAC_sleep)
                lastCommandID = iCommand
            End If
        Next

    End Sub
    Public Sub WAC_VolDN(ByVal hwind As IntPtr)
        Dim iCommand As Integer
        Dim icount As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_COMMAND_IDs.LowerVolume1percent
        For icount = 1 To 10
            wmResult = SendMessage(hwind, WINAMPClass.WM_COMMAND, iCommand, 0)

            If iCommand <> lastCommandID Then
                Sleep(WAC_sleep)
                lastCommandID = iCommand
            End If
        Next

    End Sub
    Public Sub WAC_SetRepeat(ByVal hwind As IntPtr, ByVal value As Integer)
        Dim iCommand As Integer
        Dim wmResult As Object

        iCommand = WINAMPClass.WM_USER_IDs.SetRepeat
        wmResult = SendMessage(hwind, WINAMPClass.WM_USER, value, iCommand)

        If iCommand <> lastCommandID Then
            Sleep(WAC_sleep)
            lastCommandID = iCommand
        End If

    End Sub
    Public Function FindWinampWindow() As IntPtr
        ' Nothing as the title means any window of this class matches; the result is IntPtr.Zero
        ' when none exists.
        FindWinampWindow = FindWindow(WINAMP_CLASSNAME, Nothing)

    End Function
    Public Function GetWinampSong() As String
        Dim lhwndWinamp As IntPtr
        Dim lcchLength As Integer
        Dim liTitleEnd As Integer
        Dim liStart As Integer
        Dim liEnd As Integer

        ' Returns fixed text instead of failing when the player is not running, so callers can
        ' always display the result.
        lhwndWinamp = FindWindow(WINAMP_CLASSNAME, vbNullString)
        If lhwndWinamp.Equals(IntPtr.Zero) Then
            GetWinampSong = "Not running"
            Exit Function
        End If

        ' Get the title of the Winamp window
        Dim stbuffer As String = New String(Chr(0), 200)
        ' The 200-character buffer of nulls gives GetWindowText room to write into; longer
        ' captions are cut at the buffer size.
        lcchLength = GetWindowText(lhwndWinamp, stbuffer, stbuffer.Length)

        ' Error Handling if a valid reading was not returned
        If lcchLength <= 0 OrElse lcchLength > stbuffer.Length Then
            GetWinampSong = "Unknown"
            Exit Function
        End If

        ' Get just the song title
        Dim tmpStr As String = tmpStrFromBuffer(stbuffer, lcchLength)

        ' Take the text between the braces when they follow the strTtlEnd string
        liTitleEnd = tmpStr.IndexOf(strTtlEnd)
        ' Only the first "[" and first "]" are found, so the bracket branch below reads just the
        ' first bracketed part after strTtlEnd.
        liStart = tmpStr.IndexOf("[")           'Find the open brace
        liEnd = tmpStr.IndexOf("]")             'Find the close brace
        '    Don't try to parse if data is incomplete
        If liTitleEnd >= 0 AndAlso liStart >= 0 AndAlso liTitleEnd < liStart AndAlso liEnd >= 0 AndAlso (liStart + 1) < liEnd Then
            'Get song title between the braces
            GetWinampSong = tmpStr.Substring(liStart + 1, liEnd - liStart - 1)

            Exit Function
        End If
        ' When strTtlEnd ends the caption, it is cut off: "12. Artist - Song" followed by
        ' strTtlEnd becomes "12. Artist - Song". A caption that is only strTtlEnd is left whole.
        If tmpStr.EndsWith(strTtlEnd) AndAlso _
            tmpStr.Length > strTtlEnd.Length Then
            tmpStr = tmpStr.Substring(0, tmpStr.Length - strTtlEnd.Length)
        End If

        ' Remove the playlist number if it got included
        Dim liDot As Integer = tmpStr.IndexOf(".")
        ' Only a numeric prefix before the first dot is removed: "12. Artist - Song" becomes
        ' "Artist - Song" after the Trim, while "Mr. X" keeps its text because "Mr" is not
        ' numeric.
        If liDot > 0 AndAlso IsNumeric(tmpStr.Substring(0, liDot)) Then tmpStr = tmpStr.Remove(0, liDot + 1)

        ' Return the formatted song title
        GetWinampSong = tmpStr.Trim

    End Function
    ''' <summary>
    ''' Keeps only the characters GetWindowText reported, dropping the unused null padding of the
    ''' buffer.
    ''' </summary>
    Private Function tmpStrFromBuffer(ByVal stbuffer As String, ByVal lcchLength As Integer) As String
        Return stbuffer.Substring(0, lcchLength)
    End Function
End Module
