' Keeps a most-recently-used list of playback positions per file, each stored as one upper-cased
' line "FILE>SONGPOS>TRACKPOS>DATE>" in a ListBox used as an ordered list. AddCacheEntry replaces
' any earlier line for the same file and appends the new one at the end. GetCacheEntry parses the
' lines back into WoWAMPCache values and moves a hit to the end, so the front of the list always
' holds the least recently used lines. LoadCacheFile fills the box from the cache file at WAAppDir
' + WAFileCache, and SaveCacheFile writes it back one line per item.
Option Explicit On 

Module Cache

#Region "Cache Entry Structure"
    ''' <summary>
    ''' Position is the list index at which GetCacheEntry read the line, and EntryCached is set True
    ''' only when that lookup matched the requested file.
    ''' </summary>
    Public Structure WoWAMPCache
        Dim FileName As String
        Dim SongPosition As Integer
        Dim TrackPosition As Integer
        Dim DateModified As String
        Dim Position As Integer 'for use in searching the act displaying cache array
        Dim EntryCached As Boolean
    End Structure

    ''' <summary>
    ''' The first four constants are field indexes into a line split on constDIV, and
    ''' MaxCacheEntries bounds the list length.
    ''' </summary>
    Public Class WoWAMPCacheConsts
        Public Const Filename = 0
        Public Const SongPosition = 1
        Public Const TrackPosition = 2
        Public Const DateModified = 3
        Public Const Args = 4
        Public Const DateFormat = "G"
        Public Const MaxCacheEntries = 100
    End Class
#End Region

    ''' <summary>
    ''' Items hold plain strings, with the oldest at index 0 and the newest at the end.
    ''' </summary>
    Public WACacheBox As New ListBox

#Region "Add Entry to Cache"
    Public Sub AddCacheEntry(ByVal cacheEntry As WoWAMPCache)

        Dim strEntry As String = ""
        Dim cnt As Integer

        ' Str puts a leading space before positive numbers, hence Trim. The trailing constDIV
        ' makes a split produce a fifth, empty field, e.g. "SONG.MP3>12>3>DATE>".
        strEntry = cacheEntry.FileName & constDIV & Trim(Str(cacheEntry.SongPosition)) & constDIV & Trim(Str(cacheEntry.TrackPosition)) & constDIV & cacheEntry.DateModified & constDIV

        If WACacheBox.Items.Count >= WoWAMPCacheConsts.MaxCacheEntries Then
            ' With 100 items, this removes from the front until 98 remain, so after the add below
            ' the list holds at most 99.
            While WACacheBox.Items.Count >= (WoWAMPCacheConsts.MaxCacheEntries - 1)
                WACacheBox.Items.RemoveAt(0)
            End While
        End If

        For cnt = WACacheBox.Items.Count - 1 To 0 Step -1
            If InStr(CStr(WACacheBox.Items(cnt)), constDIV) > 0 Then
                ' Compares only the first Len(FileName) characters of a stored line against the
                ' upper-cased file name, so the match is on a leading prefix.
                If StrComp(Left(UCase(Trim(CStr(WACacheBox.Items(cnt)))), Len(cacheEntry.FileName)), UCase(Trim(cacheEntry.FileName))) = 0 Then
                    WACacheBox.Items.RemoveAt(cnt)
                End If
            End If
        Next cnt

        ' Lines are stored upper-cased, so file-name comparisons elsewhere do not depend on case.
        WACacheBox.Items.Add(Trim(UCase(strEntry)))

    End Sub

#End Region

#Region "Get Cache Entry"

    Public Function GetCacheEntry(ByVal strFileName) As WoWAMPCache

        Dim i As Integer
        Dim fields As Array
        Dim cache As WoWAMPCache
        Dim foundCache As WoWAMPCache
        Dim entryFound As Boolean
        Dim tempStr As Object

        For i = 0 To WACacheBox.Items.Count - 1

            'get the line from the cache array
            tempStr = WACacheBox.Items(i)

            ' A line written by AddCacheEntry splits into five fields (UBound 4). Shorter lines
            ' are skipped by the check below.
            fields = Split(CStr(tempStr), constDIV)

            'make sure length of fields is large enough so dont error out!
            If UBound(fields) > 3 Then

                'go ahead and build structure for this entry
                cache.FileName = Trim(UCase(fields(WoWAMPCacheConsts.Filename)))
                ' Val reads the leading number and yields 0 for text that is not numeric.
                cache.SongPosition = CInt(Val(fields(WoWAMPCacheConsts.SongPosition)))
                cache.TrackPosition = CInt(Val(fields(WoWAMPCacheConsts.TrackPosition)))

                cache.DateModified = Trim(UCase(fields(WoWAMPCacheConsts.DateModified)))
                cache.EntryCached = False
                cache.Position = i

                If StrComp(cache.FileName, Trim(UCase(strFileName))) = 0 Then

                    entryFound = True

                    'retrieved cache entry
                    cache.EntryCached = True
                    foundCache = cache

                    'this code moves most recently found cache item to the end of the list
                    WACacheBox.Items.RemoveAt(i)
                    ' Re-adding the original string at the end marks it as most recently used, so
                    ' the trimming in AddCacheEntry removes it last.
                    WACacheBox.Items.Add(tempStr)

                End If
            End If 'making sure fields are long enought
        Next i

        ' With no match, the returned structure keeps its defaults: Nothing strings and zero
        ' positions.
        If entryFound = False Then
            foundCache.EntryCached = False
        End If

        GetCacheEntry = foundCache

    End Function

#End Region

#Region "Load Cache File"
    Public Function LoadCacheFile() As Integer

        Dim strTemp As String
        Dim strFilename
        Dim filesPointer As Integer
        Dim WACacheArray As Array
        Dim intLoadCount As Integer

        strFilename = WAAppDir + WAFileCache
        intLoadCount = 0

        strTemp = ""

        If System.IO.File.Exists(CStr(strFilename)) = True Then

            ' Create an instance of a StreamReader to read from a file.
            Dim filestreamInput As New IO.FileStream(CStr(strFilename), IO.FileMode.Open)
            Dim fileStreamReader As New IO.StreamReader(filestreamInput)
            Dim strCacheText As String

            ' Read the stream to a string.
            strCacheText = fileStreamReader.ReadToEnd()
            fileStreamReader.Close()

            filestreamInput.Close()

            'split the variables into file array
            WACacheArray = Split(strCacheText, CrLF)

            'load the cache list box
            For filesPointer = 0 To UBound(WACacheArray)
                ' Skips blank or very short lines, including the empty piece after a final CrLF.
                ' Items are appended to whatever the box already holds.
                If Len(WACacheArray(filesPointer)) > 3 Then
                    WACacheBox.Items.Add(Trim(UCase(WACacheArray(filesPointer))))
                    intLoadCount = intLoadCount + 1
                End If
            Next filesPointer

        Else

            ' A return of -1 marks a missing file, kept apart from 0 for a file that holds no
            ' usable lines.
            intLoadCount = -1

        End If

        LoadCacheFile = intLoadCount

    End Function

#End Region

#Region "Save Cache File"

    Public Function SaveCacheFile() As Boolean

        Dim strFilename As String
        Dim boolStatus As Boolean
        Dim fsCacheFileToWrite As IO.FileStream
        Dim cntCacheItem As Integer

        strFilename = CStr(WAAppDir + WAFileCache)

        boolStatus = False

        ' open the file for writing
        fsCacheFileToWrite = New IO.FileStream(strFilename, IO.FileMode.Create)

        If fsCacheFileToWrite.CanWrite = True Then
            Dim fwCacheFileToWrite As New IO.StreamWriter(fsCacheFileToWrite)
            fwCacheFileToWrite.NewLine = CrLF
            For cntCacheItem = 0 To WACacheBox.Items.Count - 1
                ' Each item goes on its own CrLF-terminated line, which matches how LoadCacheFile
                ' splits the text. FileMode.Create replaces any earlier file.
                fwCacheFileToWrite.WriteLine(UCase(Trim(CStr(WACacheBox.Items(cntCacheItem)))))
            Next cntCacheItem
            fwCacheFileToWrite.Close()
            boolStatus = True
        Else
            boolStatus = False
        End If

        fsCacheFileToWrite.Close()

        SaveCacheFile = boolStatus

    End Function

#End Region

End Module
