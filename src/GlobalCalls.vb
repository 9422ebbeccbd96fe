' Turns game-side commands into music playback, stores configuration entries from them, and shows
' on-screen text. The command dispatcher (WADoCommand) sends a command and its arguments to
' SearchConfig lookups, falling back from specific to general keys, then either plays the value
' found through MediaPlayer or copies an existing entry to a new key through AddEntryFromScript
' and AddConfig. Every step is written into a text log that the dispatcher returns. WALastZone and
' WALastMinimap are written after normal, death and combat commands and read by the add commands,
' so an add only works once a playback command has set a zone. The osd routine replaces the shared
' osdwindow each time it is called.
Imports VB = Microsoft.VisualBasic

Partial Public Module GlobalCalls
    Declare Auto Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' Created when the module is first used; osd closes and replaces this instance on every call,
    ''' so other code should not hold on to an earlier reference.
    ''' </summary>
    Public osdwindow As New OSDForm


    ''' <summary>
    ''' Returns the folder part of a drive-letter path, including its trailing backslash, or "" if
    ''' the second character is not ":" or there is no backslash. Example: "C:\Music\a.m3u" has
    ''' backslashes at 3 and 9, so the loop stops with 9 and "C:\Music\" is returned; a UNC or
    ''' relative path gives "".
    ''' </summary>
    Public Function GetPath(ByVal strFullFile) As String
        strFullFile = Trim(strFullFile)

        Dim intLastBackslash As Integer
        Dim intFirstBackslash As Integer

        'Look for a drive letter and take everything up to the last backslash
        If Mid(strFullFile, 2, 1) = ":" And InStr(strFullFile, "\") > 0 Then
            intFirstBackslash = InStr(strFullFile, "\")
            ' Each pass jumps from the backslash just found to the next one; when InStr returns 0
            ' the loop ends with intLastBackslash on the final backslash.
            Do While intFirstBackslash >= 1
                intLastBackslash = intFirstBackslash
                intFirstBackslash = InStr(intLastBackslash + 1, strFullFile, "\")
            Loop
            strFullFile = Mid(strFullFile, 1, intLastBackslash)
        Else
            strFullFile = ""
        End If

        'Return final string
        Return strFullFile
    End Function
    ''' <summary>
    ''' Reads only from the WADefaultKey section, and the lookup reports a missing entry as
    ''' constNOTHING. An entry that is absent and an entry whose stored value equals constNOTHING
    ''' both give defaultVALUE.
    ''' </summary>
    Public Function GetSetting(ByVal searchENTRY As String, ByVal defaultVALUE As String) As String
        Dim tempString As String = SearchConfig(WADefaultKey, searchENTRY)
        If tempString = constNOTHING Then tempString = defaultVALUE   'If setting not found
        Return tempString
    End Function
    Public Function ParseWTF(ByVal strWTF As String) As String
        'Reads the contents of a WTF file, finds our SET command
        'and returns the quoted value that follows it
        'Returns constNOTHING if nothing is found
        '
        Dim strReturn As String = constNOTHING

        'Uppercase and trim
        strWTF = Trim(UCase(strWTF))

        Dim intIndex As Integer
        ' The search finds only the first occurrence, and is case-insensitive because the text was
        ' uppercased first; the value returned is therefore uppercase too.
        intIndex = InStr(strWTF, "SET WOWAMP")
        If intIndex > 0 Then
            'OK, found it...the value is everything inside the following " "
            Dim intIndex2 As Integer
            Dim intIndex3 As Integer
            ' The opening quote is searched for after the command's position, and the closing
            ' quote after the opening quote, so the value is the text between the first pair of
            ' quotes that follows the command.
            intIndex2 = InStr(intIndex + 1, strWTF, Chr(34))
            intIndex3 = InStr(intIndex2 + 1, strWTF, Chr(34))
            ' Without both quotes there is no value, and the result stays constNOTHING.
            If intIndex3 > 0 Then strReturn = Mid(strWTF, intIndex2 + 1, intIndex3 - intIndex2 - 1)
            ' Values shorter than two characters count as not found, e.g. SET WOWAMP "7" yields
            ' "7", which has length 1 and becomes constNOTHING, as does an empty "".
            If strReturn.Length < 2 Then
                strReturn = constNOTHING
            End If
        End If
        ParseWTF = strReturn 'Return the variable
    End Function
    ''' <summary>
    ''' Dispatches one command and returns a multi-line log of every lookup tried and its outcome.
    ''' Both arguments are uppercased and trimmed, so configuration keys and entries are matched in
    ''' uppercase.
    ''' </summary>
    Public Function WADoCommand(ByVal strCommand As String, ByVal strArg1 As String, ByVal strArg2 As String) As String
        'Declare Variables
        Dim strReturn As String
        Dim strFoundConfig As String, strFoundKey As String, strFoundEntry As String, strFoundOverrideKey As String, strFoundOverrideEntry As String
        Dim strFlags As String, strControl As String
        '
        'Normalize to uppercase
        strCommand = UCase(Trim(strCommand))
        strArg1 = UCase(Trim(strArg1))
        strArg2 = UCase(Trim(strArg2))

        ' The two arguments are aliased by role: the first is the minimap area, the source key for
        ' add commands and the control verb; the second is the zone and the source entry name.
        Dim strMinimap As String = strArg1
        Dim strZone As String = strArg2
        strFoundOverrideKey = strArg1
        strFoundOverrideEntry = strArg2
        strControl = strArg1
        strFlags = ""
        strFoundKey = ""
        strFoundEntry = ""
        'Preset commands carry their slot flag as the last character of the command
        If Left(strCommand, Len(WACommandSetPreset)) = WACommandSetPreset Then
            strFlags = Right(strCommand, 1)
            strCommand = Left(strCommand, Len(strCommand) - 1)
        End If

        'Now decide what to do
        Select Case strCommand
            ' Lookup order for combat: zone combat, playlist combat, default combat, zone area,
            ' zone normal, playlist normal, default normal. The first hit wins.
            Case WACommandCombat
                'First, try to find a zone specific combat entry
                strReturn = strReturn & "Attempting to play [" & strZone & "]\" & WAEntryCombat & "..." & CrLF
                strFoundConfig = SearchConfig(strZone, WAEntryCombat)
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WAPlayListKey & "]\" & WAEntryCombat & "..." & CrLF
                    strFoundConfig = SearchConfig(WAPlayListKey, WAEntryCombat)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WADefaultKey & "]\" & WAEntryCombat & "..." & CrLF
                    strFoundConfig = SearchConfig(WADefaultKey, WAEntryCombat)
                End If
                ' The area lookup comes after all three combat lookups, so a combat entry at any
                ' level wins over area-specific music.
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & strZone & "]\" & strMinimap & "..." & CrLF
                    strFoundConfig = SearchConfig(strZone, strMinimap)
                End If

                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & strZone & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(strZone, WAEntryNormal)
                End If

                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WAPlayListKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WAPlayListKey, WAEntryNormal)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WADefaultKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WADefaultKey, WAEntryNormal)
                End If
                ' The log receives whatever PlayFile returns, appended after the path being
                ' played.
                If strFoundConfig <> constNOTHING Then
                    strReturn = strReturn & "Entry Found!  Attempting to play " & strFoundConfig & "..." & CrLF
                    strReturn = strReturn & MediaPlayer.PlayFile(strFoundConfig)
                Else
                    strReturn = strReturn & "Could not find a suitable playlist to change to."
                End If
            ' Normal playback goes from the most specific entry to the most general: the zone's
            ' area entry, the zone's normal entry, then the playlist and default normal entries.
            Case WACommandNormal
                strReturn = strReturn & "Attempting to play [" & strZone & "]\" & strMinimap & "..." & CrLF
                strFoundConfig = SearchConfig(strZone, strMinimap)
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & strZone & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(strZone, WAEntryNormal)
                End If

                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WAPlayListKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WAPlayListKey, WAEntryNormal)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WADefaultKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WADefaultKey, WAEntryNormal)
                End If

                If strFoundConfig <> constNOTHING Then
                    strReturn = strReturn & "Entry Found!  Attempting to play " & strFoundConfig & "..." & CrLF
                    strReturn = strReturn & MediaPlayer.PlayFile(strFoundConfig)
                Else
                    strReturn = strReturn & "Could not find a suitable playlist to change to."
                End If
            ' Uses the combat chain again with death entries in place of combat entries, ending in
            ' the same normal-music fallbacks.
            Case WACommandDeath
                'First, try to find a zone specific death entry
                strReturn = strReturn & "Attempting to play [" & strZone & "]\" & WAEntryDeath & "..." & CrLF
                strFoundConfig = SearchConfig(strZone, WAEntryDeath)
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WAPlayListKey & "]\" & WAEntryDeath & "..." & CrLF
                    strFoundConfig = SearchConfig(WAPlayListKey, WAEntryDeath)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WADefaultKey & "]\" & WAEntryDeath & "..." & CrLF
                    strFoundConfig = SearchConfig(WADefaultKey, WAEntryDeath)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & strZone & "]\" & strMinimap & "..." & CrLF
                    strFoundConfig = SearchConfig(strZone, strMinimap)
                End If


                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & strZone & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(strZone, WAEntryNormal)
                End If

                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WAPlayListKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WAPlayListKey, WAEntryNormal)
                End If
                If strFoundConfig = constNOTHING Then
                    strReturn = strReturn & "Attempting to play [" & WADefaultKey & "]\" & WAEntryNormal & "..." & CrLF
                    strFoundConfig = SearchConfig(WADefaultKey, WAEntryNormal)
                End If

                If strFoundConfig <> constNOTHING Then
                    strReturn = strReturn & "Entry Found!  Attempting to play " & strFoundConfig & "..." & CrLF
                    strReturn = strReturn & MediaPlayer.PlayFile(strFoundConfig)
                Else
                    strReturn = strReturn & "Could not find a suitable playlist to change to."
                End If
            ' Each add command copies the value stored at [first arg]\[second arg] to an entry
            ' under the last zone seen. It refuses to run until a normal, death or combat command
            ' has set WALastZone.
            Case WACommandAddZone
                ' An empty zone and the not-found value both mean no zone has been captured yet.
                If Trim(UCase(WALastZone)) = "" Or Trim(UCase(WALastZone)) = constNOTHING Then
                    strReturn = strReturn & "Cannot add entry: haven't yet captured a zone."
                Else
                    strReturn = strReturn & "Attempting to add [" & WALastZone & "]\" & WAEntryNormal & CrLF
                    strFoundEntry = AddEntryFromScript(WALastZone, WAEntryNormal, strFoundOverrideKey, strFoundOverrideEntry)
                    If strFoundEntry <> constNOTHING Then
                        strReturn = strReturn & "Found matching key for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                        strReturn = strReturn & "Added Value: " & strFoundEntry
                    Else
                        strReturn = strReturn & "No key found for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                    End If
                End If
            Case WACommandAddArea
                If Trim(UCase(WALastZone)) = "" Or Trim(UCase(WALastZone)) = constNOTHING Then
                    strReturn = strReturn & "Cannot add entry: haven't yet captured a zone."
                Else
                    ' The target entry name is the last area seen, so area music is saved under
                    ' the zone that was current at that time.
                    strReturn = strReturn & "Attempting to add [" & WALastZone & "]\" & WALastMinimap & CrLF
                    strFoundEntry = AddEntryFromScript(WALastZone, WALastMinimap, strFoundOverrideKey, strFoundOverrideEntry)
                    If strFoundEntry <> constNOTHING Then
                        strReturn = strReturn & "Found matching key for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                        strReturn = strReturn & "Added Value: " & strFoundEntry
                    Else
                        strReturn = strReturn & "No key found for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                    End If
                End If

            Case WACommandAddCombat
                If Trim(UCase(WALastZone)) = "" Or Trim(UCase(WALastZone)) = constNOTHING Then
                    strReturn = strReturn & "Cannot add entry: haven't yet captured a zone."
                Else
                    strReturn = strReturn & "Attempting to add [" & WALastZone & "]\" & WAEntryCombat & CrLF
                    strFoundEntry = AddEntryFromScript(WALastZone, WAEntryCombat, strFoundOverrideKey, strFoundOverrideEntry)
                    If strFoundEntry <> constNOTHING Then
                        strReturn = strReturn & "Found matching key for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                        strReturn = strReturn & "Added Value: " & strFoundEntry
                    Else
                        strReturn = strReturn & "No key found for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                    End If
                End If

            Case WACommandAddDeath
                If Trim(UCase(WALastZone)) = "" Or Trim(UCase(WALastZone)) = constNOTHING Then
                    strReturn = strReturn & "Cannot add entry: haven't yet captured a zone."
                Else
                    strReturn = strReturn & "Attempting to add [" & WALastZone & "]\" & WAEntryDeath & CrLF
                    strFoundEntry = AddEntryFromScript(WALastZone, WAEntryDeath, strFoundOverrideKey, strFoundOverrideEntry)
                    If strFoundEntry <> constNOTHING Then
                        strReturn = strReturn & "Found matching key for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                        strReturn = strReturn & "Added Value: " & strFoundEntry
                    Else
                        strReturn = strReturn & "No key found for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                    End If
                End If
            ' The preset is saved under WAPresetKey with the slot character added to the entry
            ' name, e.g. slot "3" writes WAEntryPreset & "3".
            Case WACommandSetPreset
                strReturn = strReturn & "Attempting to add [" & WAPresetKey & "]\" & WAEntryPreset & strFlags & CrLF
                strFoundEntry = AddEntryFromScript(WAPresetKey, WAEntryPreset & strFlags, strFoundOverrideKey, strFoundOverrideEntry)
                If strFoundEntry <> constNOTHING Then
                    strReturn = strReturn & "Found matching key for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                    strReturn = strReturn & "Added Value: " & strFoundEntry
                Else
                    strReturn = strReturn & "No key found for [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & "." & CrLF
                End If

            Case WACommandOverride
                'This is quite simple - if a match is not found, don't fall back to anything else:
                strReturn = strReturn & "Attempting to play [" & strFoundOverrideKey & "]\" & strFoundOverrideEntry & CrLF
                strFoundConfig = SearchConfig(strFoundOverrideKey, strFoundOverrideEntry)
                If strFoundConfig <> constNOTHING Then
                    strReturn = strReturn & "Entry Found!  Attempting to play " & strFoundConfig & "..." & CrLF
                    strReturn = strReturn & MediaPlayer.PlayFile(strFoundConfig)
                Else
                    strReturn = strReturn & "Could not find a suitable playlist to change to."
                End If

            ' The inner Select only chooses a log line. strControl is passed to SetMediaPlayer in
            ' every case, including verbs not listed here.
            Case WACommandControl
                Dim playerOWNED As Boolean = False

                strReturn = strReturn & "Attempting to issue command to " & WAMediaPlayer & ": " & strControl & CrLF
                Select Case strControl
                    Case WAControlPlay
                        strReturn = strReturn & "Issuing PLAY Command..." & CrLF
                    Case WAControlNext
                        strReturn = strReturn & "Issuing NEXT TRACK Command..." & CrLF
                    Case WAControlPrev
                        strReturn = strReturn & "Issuing PREVIOUS TRACK Command..." & CrLF
                    Case WAControlStop
                        strReturn = strReturn & "Issuing STOP PLAYBACK Command..." & CrLF
                    Case WAControlPause
                        strReturn = strReturn & "Issuing PAUSE Command..." & CrLF
                    Case WAControlVolUp
                        strReturn = strReturn & "Issuing VOLUME UP Command..." & CrLF
                    Case WAControlVolDn
                        strReturn = strReturn & "Issuing VOLUME DOWN Command..." & CrLF
                    Case Else
                        strReturn = strReturn & "Command to be issued is unknown, but issuing anyway: " & strControl & CrLF
                End Select
                strReturn = strReturn & MediaPlayer.SetMediaPlayer(strControl, "", -1)

            Case Else
                ' OK, commands not matched, so that means there's an unknown command...
                strReturn = strReturn & "Unkown command issued to player: " & strCommand

        End Select

        'Update last known zone info if 100% certain this is a command to do so...
        If strCommand = WACommandNormal Or strCommand = WACommandDeath Or strCommand = WACommandCombat Then
            ' These are updated whether or not a playlist was found, and only for the three
            ' playback commands, so add commands always use the location from the latest playback
            ' command.
            WALastZone = strZone
            WALastMinimap = strMinimap
        End If
        Return strReturn

    End Function
    ''' <summary>
    ''' Looks up the source entry and writes its value to the target only when it exists. It returns
    ''' the value found, or constNOTHING if nothing was found. AddConfig's Boolean result is not
    ''' passed back, so callers report "Added" based only on whether the source entry existed.
    ''' </summary>
    Public Function AddEntryFromScript(ByVal strAddKey As String, ByVal strAddEntry As String, ByVal strKeyOriginal As String, ByVal strEntryOriginal As String) As String
        Dim boolAddConfig As Boolean = False
        Dim strFoundEntry As String = SearchConfig(strKeyOriginal, strEntryOriginal)
        If strFoundEntry <> constNOTHING Then
            boolAddConfig = AddConfig(strAddKey, strAddEntry, strFoundEntry)
        End If
        Return strFoundEntry
    End Function
    ''' <summary>
    ''' Replaces occurrences of strpattern with strreplace and returns the rebuilt string, or
    ''' strsource unchanged when the pattern does not occur.
    ''' </summary>
    Public Function stringReplace(ByVal strsource As String, ByVal strpattern As String, ByVal strreplace As String) As String
        Dim FULL_REPLACE As Boolean = True
        Dim strnewsource, strtempsource As String
        Dim tempLen, intpos As Integer
        Dim boolfullreplace As Boolean

        strnewsource = ""
        strtempsource = ""

        'check if replace string contains pattern

        If InStr(strreplace, strpattern) > 0 Then
            boolfullreplace = True
        End If


        strtempsource = strsource
        'examine strsource

        intpos = InStr(strtempsource, strpattern)
        While intpos >= 1
            strnewsource = ""

            'create a new string
            'if first char is not pattern, take substring of strsource,otherwise go to next step
            If intpos > 1 Then
                ' Text before the match is kept; a match at position 1 has no prefix.
                strnewsource = Left(strtempsource, intpos - 1)
            End If

            'concatenate it with new string
            strnewsource = strnewsource & strreplace 'concatenate it with new string

            'add rest of strsource if necessary

            If intpos < Len(strtempsource & strpattern) Then
                ' Mid from the first character after the match returns the rest of the string, or
                ' "" when the match ends the string.
                strnewsource = strnewsource & Mid(strtempsource, intpos + Len(strpattern))
            End If


            strtempsource = strnewsource 'strsource=newsource

            'find next occurrence
            If boolfullreplace = FULL_REPLACE Then
                tempLen = intpos
                ' Example with full replace: "ab" with pattern "b" and replacement "bb" becomes
                ' "abb"; the next search starts at 2 + 2 = 4, past the inserted text, finds
                ' nothing, and the loop ends.
                intpos = InStr(tempLen + Len(strreplace), strtempsource, strpattern)
            Else
                ' Without full replace the search restarts from the beginning, so a match formed
                ' by joining a replacement to its neighbours is also replaced: "aaa" with "aa"→"a"
                ' becomes "aa" and then "a".
                intpos = InStr(strtempsource, strpattern)
            End If

        End While


        ' strnewsource is still "" when the loop never ran, so the source is returned unchanged in
        ' that case.
        If InStr(strsource, strpattern) = 0 Then
            strnewsource = strsource
        End If


        'restore not found or nonoccured string
        stringReplace = strnewsource
    End Function

    ''' <summary>
    ''' Shows text in a new display window: the old window is closed and replaced, the window is
    ''' sized to fit the label, then it is placed according to the WAShowSongV and WAShowSongH
    ''' percentages.
    ''' </summary>
    Public Sub osd(ByVal text As String)
        osdwindow.Close()
        osdwindow = Nothing
        osdwindow = New OSDForm
        osdwindow.Visible = False
        osdwindow.Show()
        osdwindow.lblText.Text = text
        ' AutoSize lets the label take its text's natural size, which the window then copies so
        ' the window fits the text exactly.
        osdwindow.lblText.AutoSize = True
        osdwindow.Width = osdwindow.lblText.Width
        osdwindow.Height = osdwindow.lblText.Height

        ' The label size is taken from the screen first, so 100% puts the window flush against the
        ' bottom or right edge and not off screen.
        Dim ScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - osdwindow.lblText.Height
        Dim ScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - osdwindow.lblText.Width
        ' Example: a 1080-pixel screen and a 40-pixel label leave 1040; a WAShowSongV of 50 gives
        ' Top = 520, and 0 gives the top edge.
        ScreenHeight = CInt(ScreenHeight * (WAShowSongV / 100))
        ScreenWidth = CInt(ScreenWidth * (WAShowSongH / 100))
        osdwindow.Left = ScreenWidth
        osdwindow.Top = ScreenHeight
        osdwindow.osdShow()

    End Sub

End Module
