''' <summary>The settings file (Config.vb), the cache (Cache.vb) and the string helpers.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsAndCacheLoadBackLineByLine()
        NewAppDir()
        ' cfgDelay and cfgRandom are entries under the default key. SaveConfigFile clears
        ' WAChangesMade, and LoadConfigFile reads back what was saved.
        AddConfig(WADefaultKey, cfgDelay, "300")
        AddConfig(WADefaultKey, cfgRandom, "NO")
        AddConfig("DUSKWOOD", WAEntryNormal, "DARK.M3U")
        SaveConfigFile()
        Assert.False(WAChangesMade)
        LoadConfigFile()
        Assert.Equal("300", GetSetting(cfgDelay, "0"))
        Assert.Equal("NO", GetSetting(cfgRandom, "YES"))
        Assert.Equal("DARK.M3U", SearchConfig("DUSKWOOD", WAEntryNormal))

        ' Two entries are saved, WACacheBox is cleared, and loading must return 2. GetCacheEntry
        ' matches the file name regardless of case.
        AddCacheEntry(New WoWAMPCache With {.FileName = "A.M3U", .SongPosition = 5, .TrackPosition = 2, .DateModified = "1/1/2026"})
        AddCacheEntry(New WoWAMPCache With {.FileName = "B.M3U", .SongPosition = 7, .TrackPosition = 1, .DateModified = "1/1/2026"})
        Assert.True(SaveCacheFile())
        WACacheBox.Items.Clear()
        Assert.Equal(2, LoadCacheFile())
        Dim entry As WoWAMPCache = GetCacheEntry("a.m3u")
        Assert.True(entry.EntryCached)
        Assert.Equal(5, entry.SongPosition)
        Assert.Equal(2, entry.TrackPosition)
    End Sub

    <Fact>
    Public Sub AMissingFileGivesTheDefaultSections()
        NewAppDir()
        ' Without a settings file, the array holds only the two empty default sections.
        ' LoadCacheFile returns -1 when there is no cache file.
        Assert.Contains("Could not find config file.  Defaults will be used.", LoadConfigFile())
        Assert.Equal(New String() {"[DEFAULT]", "", "[PLAYLIST]", ""}, WAConfigArray)
        Assert.Equal(-1, LoadCacheFile())
    End Sub

    <Fact>
    Public Sub AddConfigAddsReplacesDeletesAndOpensSections()
        NewAppDir()
        ' AddConfig upper-cases key, entry and value. It returns True when it adds and False when
        ' it replaces. Entries match whole names, so BOSS and BOSS MUSIC stay apart.
        Assert.True(AddConfig("playlist", "boss music", "b.m3u"))
        Assert.True(AddConfig(WAPlayListKey, "BOSS", "C.M3U"))
        Assert.False(AddConfig(WAPlayListKey, "BOSS", "D.M3U"))
        Assert.Equal("D.M3U", SearchConfig(WAPlayListKey, "BOSS"))
        Assert.Equal("B.M3U", SearchConfig(WAPlayListKey, "BOSS MUSIC"))
        ' Storing constNOTHING removes the entry's line.
        AddConfig(WAPlayListKey, "BOSS", constNOTHING)
        Assert.Equal(constNOTHING, SearchConfig(WAPlayListKey, "BOSS"))
        Assert.Equal("B.M3U", SearchConfig(WAPlayListKey, "BOSS MUSIC"))
        ' An unknown key opens a new section at the end, after a blank line.
        AddConfig("DUSKWOOD", WAEntryNormal, "DARK.M3U")
        Assert.Equal(New String() {"[DEFAULT]", "", "[PLAYLIST]", "BOSS MUSIC > B.M3U", "", "[DUSKWOOD]", "DEFAULTMUSIC > DARK.M3U"}, WAConfigArray)
        Assert.True(WAChangesMade)
    End Sub

    <Fact>
    Public Sub SearchStopsAtTheNextSectionAndGetSettingFallsBack()
        NewAppDir()
        ' The [PLAYLIST] search stops at [ZONE], so ZONE's DEFAULTMUSIC is not seen, and a key
        ' given with brackets is still found. GetSetting reads the default key and returns its
        ' fallback here because ITERATIONS sits under [PLAYLIST]. An empty key or entry gives
        ' constNOTHING.
        WAConfigArray = New String() {"[DEFAULT]", "DELAY > 300", "", "[PLAYLIST]", "ITERATIONS > 9", "[ZONE]", "DEFAULTMUSIC > Z.M3U"}
        Assert.Equal(constNOTHING, SearchConfig(WAPlayListKey, WAEntryNormal))
        Assert.Equal("Z.M3U", SearchConfig("[ZONE]", WAEntryNormal))
        Assert.Equal("300", GetSetting(cfgDelay, "200"))
        Assert.Equal("5", GetSetting(cfgIterations, "5"))
        Assert.Equal(constNOTHING, SearchConfig(WADefaultKey, ""))
        Assert.Equal(constNOTHING, SearchConfig("", WAEntryNormal))
    End Sub

    <Fact>
    Public Sub TheCacheKeepsTheNewestLastOneEntryAFileAndAtMostAHundred()
        NewAppDir()
        ' A hundred entries followed by LIST50 again checks three rules. There are at most
        ' MaxCacheEntries lines. LIST50 keeps a single line, moved to the end as
        ' name>song>track>date>. LIST1, the oldest, is gone.
        For i As Integer = 1 To 100
            AddCacheEntry(New WoWAMPCache With {.FileName = "LIST" & i & ".M3U", .DateModified = "X"})
        Next
        AddCacheEntry(New WoWAMPCache With {.FileName = "LIST50.M3U", .SongPosition = 9, .DateModified = "X"})
        Assert.True(WACacheBox.Items.Count <= WoWAMPCacheConsts.MaxCacheEntries)
        Assert.Equal("LIST50.M3U>9>0>X>", WACacheBox.Items(WACacheBox.Items.Count - 1))
        Assert.Equal(1, WACacheBox.Items.Cast(Of String)().Count(Function(item) item.StartsWith("LIST50.M3U>")))
        Assert.False(GetCacheEntry("LIST1.M3U").EntryCached)
        ' Reading an entry moves it to the end, making it the newest.
        GetCacheEntry("LIST60.M3U")
        Assert.StartsWith("LIST60.M3U>", WACacheBox.Items(WACacheBox.Items.Count - 1))
    End Sub

    <Fact>
    Public Sub GetPathAndStringReplace()
        ' GetPath trims spaces and keeps the folder with its trailing backslash, while the Unix
        ' path gives "". stringReplace turns "aaaa" into "a" but "ab" into "abb".
        Assert.Equal("C:\Games\WTF\", GetPath(" C:\Games\WTF\Config.wtf "))
        Assert.Equal("", GetPath("/home/games/WTF/Config.wtf"))
        Assert.Equal("abb", stringReplace("ab", "b", "bb"))
        Assert.Equal("a", stringReplace("aaaa", "aa", "a"))
        Assert.Equal("xyz", stringReplace("xyz", "q", "r"))
    End Sub

End Class
