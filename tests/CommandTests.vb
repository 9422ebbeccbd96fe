''' <summary>GlobalCalls.WADoCommand, without a Winamp window to play to.</summary>
Public Class CommandTests

    ''' <summary>
    ''' Splits the command's report on CR+LF and keeps only the lines that start with "Attempting".
    ''' The tests can then compare the order of lookups tried without the other log lines around
    ''' them.
    ''' </summary>
    Private Function Attempts(ByVal result As String) As String()
        Return result.Split(New String() {vbCrLf}, StringSplitOptions.None).Where(Function(line) line.StartsWith("Attempting")).ToArray()
    End Function

    <Fact>
    Public Sub EachLookupChainTriesItsEntriesInOrder()
        NewAppDir()
        ' With an empty settings file nothing is found, so every lookup in the chain is listed.
        ' Lower-case input comes back upper-cased. Combat music is tried under the zone, then the
        ' playlist key, then the default key, before the normal chain: the area entry, then zone,
        ' playlist and default normal music.
        Assert.Equal(New String() {"Attempting to play [ZONE]\DEFAULTCOMBAT...", "Attempting to play [PLAYLIST]\DEFAULTCOMBAT...", "Attempting to play [DEFAULT]\DEFAULTCOMBAT...",
                                   "Attempting to play [ZONE]\AREA...", "Attempting to play [ZONE]\DEFAULTMUSIC...",
                                   "Attempting to play [PLAYLIST]\DEFAULTMUSIC...", "Attempting to play [DEFAULT]\DEFAULTMUSIC..."}, Attempts(WADoCommand("combat", "area", "zone")))
        ' NORMAL skips the combat lookups and starts straight at the area entry.
        Assert.Equal(New String() {"Attempting to play [ZONE]\AREA...", "Attempting to play [ZONE]\DEFAULTMUSIC...",
                                   "Attempting to play [PLAYLIST]\DEFAULTMUSIC...", "Attempting to play [DEFAULT]\DEFAULTMUSIC..."}, Attempts(WADoCommand("NORMAL", "AREA", "ZONE")))
        ' DEAD tries the death entries in place of the combat ones, then walks the same normal
        ' chain. When all of them fail, the report ends with the not-found line. The zone and area
        ' are still kept in WALastZone and WALastMinimap even though nothing played.
        Dim dead As String = WADoCommand("DEAD", "AREA", "ZONE")
        Assert.Equal(New String() {"Attempting to play [ZONE]\DEFAULTDEATH...", "Attempting to play [PLAYLIST]\DEFAULTDEATH...", "Attempting to play [DEFAULT]\DEFAULTDEATH...",
                                   "Attempting to play [ZONE]\AREA...", "Attempting to play [ZONE]\DEFAULTMUSIC...",
                                   "Attempting to play [PLAYLIST]\DEFAULTMUSIC...", "Attempting to play [DEFAULT]\DEFAULTMUSIC..."}, Attempts(dead))
        Assert.EndsWith("Could not find a suitable playlist to change to.", dead)
        Assert.Equal("ZONE", WALastZone)
        Assert.Equal("AREA", WALastMinimap)
    End Sub

    <Fact>
    Public Sub TheFirstEntryFoundWinsAndDeathBeatsNormal()
        NewAppDir()
        ' Three entries sit on three different chains, and each call below expects the first hit
        ' in its own order. COMBAT in ZONE/AREA has no combat entry, so AREA.M3U wins. NORMAL in
        ' an unmapped area falls through to the playlist key's normal music. DEAD finds the
        ' default key's death entry before any normal music.
        AddConfig("ZONE", "AREA", "AREA.M3U")
        AddConfig(WAPlayListKey, WAEntryNormal, "CALM.M3U")
        AddConfig(WADefaultKey, WAEntryDeath, "DEATH.M3U")
        Assert.Contains("Entry Found!  Attempting to play AREA.M3U...", WADoCommand("COMBAT", "AREA", "ZONE"))
        Assert.Contains("Entry Found!  Attempting to play CALM.M3U...", WADoCommand("NORMAL", "ELSEWHERE", "ZONE"))
        Assert.Contains("Entry Found!  Attempting to play DEATH.M3U...", WADoCommand("DEAD", "AREA", "ZONE"))
    End Sub

    <Fact>
    Public Sub CombatWithoutZoneCombatMusicPlaysTheDefaultCombatMusic()
        NewAppDir()
        ' Only the playlist key has combat music, and the default key has only normal music.
        ' Combat in an unmapped zone must reach the playlist combat entry before any normal entry.
        AddConfig(WAPlayListKey, WAEntryCombat, "COMBAT.M3U")
        AddConfig(WADefaultKey, WAEntryNormal, "CALM.M3U")
        Assert.Contains("Entry Found!  Attempting to play COMBAT.M3U...", WADoCommand("COMBAT", "DEFIAS", "WESTFALL"))
    End Sub

    <Fact>
    Public Sub AddCommandsNeedACapturedZoneAndCopyIntoIt()
        NewAppDir()
        AddConfig(WAPlayListKey, "BOSS", "BOSS.M3U")
        ' Every ADD command is refused while no zone has been seen yet.
        For Each command As String In New String() {"ADDZONE", "ADDAREA", "ADDCOMBAT", "ADDDEATH"}
            Assert.Equal("Cannot add entry: haven't yet captured a zone.", WADoCommand(command, "PLAYLIST", "BOSS"))
        Next
        ' A NORMAL command makes ZONE the last zone. The ADD commands then copy the
        ' [PLAYLIST]\BOSS value into ZONE: ADDZONE as its default music, ADDAREA under the area
        ' name, and ADDCOMBAT and ADDDEATH under their own entries.
        WADoCommand("NORMAL", "AREA", "ZONE")
        Assert.EndsWith("Added Value: BOSS.M3U", WADoCommand("ADDZONE", "PLAYLIST", "BOSS"))
        WADoCommand("ADDAREA", "PLAYLIST", "BOSS")
        WADoCommand("ADDCOMBAT", "PLAYLIST", "BOSS")
        WADoCommand("ADDDEATH", "PLAYLIST", "BOSS")
        For Each entry As String In New String() {WAEntryNormal, "AREA", WAEntryCombat, WAEntryDeath}
            Assert.Equal("BOSS.M3U", SearchConfig("ZONE", entry))
        Next
        ' Copying from an entry that does not exist reports the missing [key]\entry instead of
        ' adding anything.
        Assert.Contains("No key found for [PLAYLIST]\NOSUCH.", WADoCommand("ADDZONE", "PLAYLIST", "NOSUCH"))
    End Sub

    <Fact>
    Public Sub SetPresetStoresItsSlotAndOverrideHasNoFallback()
        NewAppDir()
        AddConfig(WAPlayListKey, "BOSS", "BOSS.M3U")
        AddConfig(WAPlayListKey, WAEntryNormal, "CALM.M3U")
        ' SETPRESET3 copies [PLAYLIST]\BOSS into slot PRESET3 under the preset key, and OVERRIDE
        ' then plays that slot directly.
        WADoCommand("SETPRESET3", "PLAYLIST", "BOSS")
        Assert.Equal("BOSS.M3U", SearchConfig(WAPresetKey, "PRESET3"))
        Assert.Contains("Entry Found!  Attempting to play BOSS.M3U...", WADoCommand("OVERRIDE", "DEFAULT", "PRESET3"))
        ' An empty slot fails outright, even though [PLAYLIST] has normal music.
        Assert.EndsWith("Could not find a suitable playlist to change to.", WADoCommand("OVERRIDE", "DEFAULT", "PRESET4"))
    End Sub

    <Fact>
    Public Sub UnknownWordsAndCommandsAreReported()
        NewAppDir()
        ' CONTROL with an unrecognised word is still sent. With no player window open, the report
        ' adds that the player is unreachable.
        Dim control As String = WADoCommand("CONTROL", "DANCE", "")
        Assert.Contains("Command to be issued is unknown, but issuing anyway: DANCE", control)
        Assert.Contains("Winamp application unreachable.", control)
        ' A command word that is not known at all gives only this message, with the word
        ' upper-cased ("fly" is reported as FLY).
        Assert.Equal("Unkown command issued to player: FLY", WADoCommand("fly", "", ""))
    End Sub

End Class
