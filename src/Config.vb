Option Explicit On

Module Config

#Region "Configuration File Loading and Saving"

    ''' <summary>
    ''' One config line per element, trimmed and uppercased. SearchConfig compares section headers
    ''' against these lines exactly, so they must stay in that form.
    ''' </summary>
    Public WAConfigArray() As String

    Public Function LoadConfigFile() As String
        Dim strFilename As String = CStr(WAAppDir + WAFileConfig)
        Dim strStatus As String = ""
        Dim cntConfigArray As Integer

        If System.IO.File.Exists(strFilename) = True Then

            strStatus = strStatus & "Reading Config File: " & WAFileConfig & CrLF

            Dim fsConfigFileToRead As New IO.FileStream(strFilename, IO.FileMode.Open)
            Dim frConfigFileToRead As New IO.StreamReader(fsConfigFileToRead)

            Dim strConfigText As String
            strConfigText = frConfigFileToRead.ReadToEnd()

            frConfigFileToRead.Close()
            fsConfigFileToRead.Close()

            ' A trailing CRLF leaves an empty last element, which the line count includes.
            WAConfigArray = Split(strConfigText, CrLF)

            strStatus = strStatus & "Read " & Str(Len(strConfigText)) & " bytes  (" & Str(UBound(WAConfigArray) + 1) & " lines)." & CrLF

            For cntConfigArray = 0 To UBound(WAConfigArray)
                ' Uppercasing makes lookups case-insensitive, but it also uppercases stored values
                ' such as paths.
                WAConfigArray(cntConfigArray) = Trim(UCase(WAConfigArray(cntConfigArray)))
            Next cntConfigArray

        Else

            strStatus = strStatus & "Could not find config file.  Defaults will be used." & CrLF

            strStatus = strStatus & "Config file will be saved later." & CrLF

            ' Yields "[DEFAULT]", "", "[PLAYLIST]", "". WAChangesMade is not set here.
            WAConfigArray = Split(CStr("[" + WADefaultKey + "]" + CrLF + CrLF + "[" + WAPlayListKey + "]" + CrLF), CrLF)

        End If 'load or not

        Return strStatus

    End Function

    Public Function SaveConfigFile() As String
        Dim strStatus As String
        Dim strFilename As String
        Dim fsConfigFileToWrite As IO.FileStream
        Dim cntConfigLine As Integer
        Dim strConfigText As String

        strFilename = CStr(WAAppDir + WAFileConfig)

        strStatus = ""

        strStatus = strStatus & "Writing Config File: " & WAFileConfig & CrLF

        ' open the file for writing
        fsConfigFileToWrite = New IO.FileStream(strFilename, IO.FileMode.Create)

        If fsConfigFileToWrite.CanWrite = True Then
            Dim fwConfigFileToWrite As New IO.StreamWriter(fsConfigFileToWrite)
            fwConfigFileToWrite.NewLine = CrLF
            strConfigText = ""
            For cntConfigLine = 0 To UBound(WAConfigArray)
                fwConfigFileToWrite.WriteLine(UCase(Trim(WAConfigArray(cntConfigLine))))
                strConfigText = strConfigText & UCase(Trim(WAConfigArray(cntConfigLine))) & CrLF
            Next cntConfigLine
            fwConfigFileToWrite.Close()
            ' After the loop cntConfigLine is UBound + 1, which is the line count. Len counts
            ' characters, not encoded bytes.
            strStatus = strStatus & "   Wrote " & Str(Len(strConfigText)) & " bytes (" & Str(cntConfigLine) & " lines.)" & CrLF
        Else
            strStatus = strStatus & "   Could not write config file." & CrLF
        End If

        fsConfigFileToWrite.Close()

        SaveConfigFile = strStatus
        ' Cleared on both branches.
        WAChangesMade = False

    End Function

#End Region

#Region "Config File Key and Entry Constants"

    Public WAEntryCombat As Object = "DEFAULTCOMBAT"
    Public WAEntryDeath As Object = "DEFAULTDEATH"
    Public WAEntryNormal As Object = "DEFAULTMUSIC"
    Public WAEntryPreset As String = "PRESET"
    Public WADefaultKey As Object = "DEFAULT"
    Public WAPlayListKey As Object = "PLAYLIST"
    ''' <summary>
    ''' Copies the value WADefaultKey holds at start-up, so a later reassignment of WADefaultKey
    ''' does not change it.
    ''' </summary>
    Public WAPresetKey As Object = WADefaultKey

    'this is the winamp initialization settings
    Public cfgDelay As String = "DELAY"
    Public cfgWoWDir As String = "WOWDIR"
    Public cfgIterations As String = "ITERATIONS"
    Public cfgRandom As String = "RANDOM"
    Public cfgStartup As String = "STARTUP"
    Public cfgRepeat As String = "REPEAT"
    Public cfgStartWinamp As String = "STARTWINAMP"
    Public cfgFileWinamp As String = "WINAMPAPP"
    Public cfgSuppressLog As String = "SUPPRESSLOG"
    Public cfgShowSong As String = "SHOWSONG"
    Public cfgShowSongH As String = "SHOWSONGHORIZ"
    Public cfgShowSongV As String = "SHOWSONGVERT"
    Public cfgShowSongIn As String = "SHOWSONGIN"
    Public cfgShowSongOut As String = "SHOWSONGOUT"
    Public cfgShowSongAlpha As String = "SHOWSONGALPHA"

#End Region

#Region "Change Config Entries"

    ''' <summary>
    ''' Rebuilds the whole of WAConfigArray. Returns True only when the entry was appended because
    ''' it was not found in its section. The entry match is on the whole name before constDIV, so
    ''' "SHOWSONG" does not match "SHOWSONGHORIZ &gt; 50".
    ''' </summary>
    Public Function AddConfig(ByVal strKeyToAdd As String, ByVal strEntryToAdd As String, ByVal strValueToAdd As String) As Boolean

        '
        ' ADD KEY / ENTRY TO CONFIG STRING
        ' 
        ' if KEY does not exist, then it is added at the end
        ' if KEY EXISTS and the entry CONTAINS a value, then it is modified
        ' if KEY EXISTS but the value is nothing, then it is removed
        '
        ' To accomplish this, we will loop through the array of lines
        ' WAConfigArray() to search for the key.  If the key is found, then we set
        ' the FOUND_KEY flag to TRUE.
        '
        ' When the flag is true, then we can search for the entry
        ' and change it appropriately.  Once it is 
        ' found it is changed, or the whole entry is removed if strValueToAdd contains
        ' constNOTHING.
        '

        Dim FLAG_ADDNEW As Boolean = False ' flag is turned to true if add a new
        Dim config_out As String
        Dim ubound_config As Integer = UBound(WAConfigArray)
        Dim lbound_config As Integer = LBound(WAConfigArray)
        Dim cntTarget As Integer
        Dim FOUND_KEY As Boolean
        Dim FOUND_ENTRY As Boolean
        Dim strRead As String

        config_out = ""
        FOUND_KEY = False
        FOUND_ENTRY = False
        strRead = ""

        'convert incoming into all UPPER CASE and trim
        strKeyToAdd = UCase(Trim(strKeyToAdd))
        strEntryToAdd = UCase(Trim(strEntryToAdd))
        strValueToAdd = UCase(Trim(strValueToAdd))


        For cntTarget = lbound_config To ubound_config
            'read from arraystring
            strRead = Trim(UCase(WAConfigArray(cntTarget)))
            'if we have not found key yet


            If FOUND_KEY = False Then

                'if key found then turn flag on
                If Len(strRead) > 0 Then
                    ' The header must start with "[KEY]" exactly, with no spaces inside the
                    ' brackets.
                    If StrComp(Left(strRead, Len(strKeyToAdd) + 2), "[" & strKeyToAdd & "]") = 0 Then
                        FOUND_KEY = True
                    End If
                End If


                'since haven't found key yet, if set to add, then
                'write out string
                If StrComp(strEntryToAdd, constNOTHING) <> 0 Then
                    config_out = config_out & strRead & CrLF
                End If

            ElseIf FOUND_ENTRY = False Then

                ' if we are in the key, but have NOT yet found the entry

                If Len(strRead) > 0 Then
                    If StrComp(Trim(Split(strRead, constDIV)(0)), strEntryToAdd) = 0 Then
                        'found the entry
                        If StrComp(strValueToAdd, constNOTHING) <> 0 Then
                            ' The line is rebuilt as "ENTRY > VALUE", e.g. "DELAY > 200".
                            config_out = config_out & strEntryToAdd & " " & constDIV & " " & strValueToAdd & CrLF
                        End If
                        FOUND_ENTRY = True
                    ElseIf StrComp(Left(strRead, 1), "[") = 0 Then
                        'runnign into new key when didnt find entry
                        If StrComp(strValueToAdd, constNOTHING) <> 0 Then
                            ' The entry is missing from the section, so it goes just before the
                            ' next section header.
                            config_out = config_out & strEntryToAdd & " " & constDIV & " " & strValueToAdd & CrLF
                        End If
                        config_out = config_out & strRead & CrLF
                        FOUND_ENTRY = True
                    Else
                        'didnt find the desired entry yet
                        If StrComp(strEntryToAdd, constNOTHING) <> 0 Then
                            config_out = config_out & strRead & CrLF
                        End If
                    End If
                End If

            Else

                ' if we are in the key AND entry, then we can just drip the
                ' line into the output as well, if the entry is not constNOTHING

                If StrComp(strEntryToAdd, constNOTHING) <> 0 Then
                    config_out = config_out & strRead & CrLF
                End If

            End If

        Next cntTarget

        'found by searching start to finish

        ' if FOUND_KEY = FALSE, then key is not located, so addin
        If strValueToAdd <> constNOTHING Then
            ' When the section is absent, a new one is appended at the end. strRead holds the last
            ' line read, so no extra blank line is added after an empty final line.
            If FOUND_KEY = False Then
                If strRead = "" Then
                    config_out = config_out & "[" & strKeyToAdd & "]" & CrLF
                Else
                    config_out = config_out & CrLF & "[" & strKeyToAdd & "]" & CrLF
                End If

            End If

            ' if the entry was not found
            If FOUND_ENTRY = False Then
                FLAG_ADDNEW = True
                config_out = config_out & strEntryToAdd & " " & constDIV & " " & strValueToAdd & CrLF & CrLF
            End If
        End If

        'TIDY UP STRING
        config_out = UCase(Trim(config_out)) ' once lose trim issues, lose whole thing
        ' Replace does not rescan its output: "CRLF CRLF CRLF" becomes "CRLF CRLF" after one pass,
        ' so this loops until no pair remains.
        While InStr(config_out, CrLF & CrLF) >= 1
            config_out = stringReplace(config_out, CrLF & CrLF, CrLF)
        End While
        ' Puts a blank line before every section header. Any "[" inside a value also starts a new
        ' line.
        config_out = stringReplace(config_out, "[", CrLF & "[")
        ' Drops the single trailing CRLF so Split leaves no empty last element.
        If StrComp(Right(config_out, 2), CrLF) = 0 And Len(config_out) > 2 Then config_out = Left(config_out, Len(config_out) - 2)
        ' Drops the CRLF that the previous step put before a header on the first line.
        If StrComp(Left(config_out, 2), CrLF) = 0 And Len(config_out) > 2 Then config_out = Right(config_out, Len(config_out) - 2)
        WAConfigArray = Split(config_out, CrLF)

        ' a change has been made, 
        ' so alert to save later on

        WAChangesMade = True

        AddConfig = FLAG_ADDNEW

    End Function

#End Region

#Region "Searching for key and entry"

    ' search the key for an entry
    Function SearchConfig(ByVal searchKEY As String, ByVal searchENTRY As String)
        Dim aTempLine As Array
        Dim FOUND_KEY As Boolean
        Dim FOUND_ENTRY As Boolean
        Dim lineFirstChar As Char
        Dim lineValue As String
        Dim lineFound As Integer
        Dim cntTarget As Integer
        FOUND_KEY = False
        FOUND_ENTRY = False
        searchKEY = Trim(UCase(searchKEY))
        searchENTRY = Trim(UCase(searchENTRY))
        ' An empty searchKEY becomes "[]", which no section is named.
        If Left(searchKEY, 1) <> "[" Then searchKEY = "[" & searchKEY ' if [ is not at front, add it
        If Right(searchKEY, 1) <> "]" Then searchKEY = searchKEY & "]"
        For cntTarget = 0 To UBound(WAConfigArray)
            Dim strRead As String
            strRead = WAConfigArray(cntTarget)
            lineFirstChar = Nothing
            If strRead.Length > 0 Then lineFirstChar = CChar(strRead.Substring(0, 1))
            If FOUND_KEY = True Then
                aTempLine = Split(strRead, constDIV)
                ' Like AddConfig, this is an exact match on the text before ">". A line without
                ' constDIV, such as a blank one, holds no value and never matches.
                If Trim(aTempLine(0)) = searchENTRY And UBound(aTempLine) > 0 Then ' this should be case insensitive but binary is not

                    'if the entry has been found, then we need to snatch the value and type
                    FOUND_ENTRY = True
                    lineFound = cntTarget
                    lineValue = Trim(aTempLine(1))
                    ' Pushing the counter past UBound ends the loop at Next.
                    cntTarget = UBound(WAConfigArray) + 1

                ElseIf lineFirstChar = "[" Then
                    'gets here when no entry is found
                    cntTarget = UBound(WAConfigArray) + 1

                End If
            ElseIf searchKEY = WAConfigArray(cntTarget) Then
                FOUND_KEY = True
            End If
        Next cntTarget

        If FOUND_ENTRY = False Then
            lineValue = constNOTHING
        End If
        SearchConfig = lineValue
    End Function

#End Region

End Module
