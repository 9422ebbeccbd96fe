' Holds program-wide values: separators and the "no value" marker used in cache and config lines,
' Winamp timing limits, command and control words, and default settings. These are fields rather
' than Const declarations. Under Option Strict Off, the ones declared without a type are Object.
Option Strict Off
Option Explicit On 
Public Module Constants

#Region "Global Constants"

    ''' <summary>
    ''' Marker string returned by SearchConfig when an entry is absent. Passing it as a value to
    ''' AddConfig removes the entry.
    ''' </summary>
    Public constNOTHING As String = "$!@NOTHING@!$"
    ''' <summary>
    ''' Separates fields in cache lines and the name from the value in "ENTRY &gt; VALUE" config
    ''' lines.
    ''' </summary>
    Public constDIV As String = ">"
    Public CrLF As String = vbCrLf

#End Region

#Region "Winamp Entry Settings"

    ''' <summary>
    ''' Has no initializer, so it starts at 0.
    ''' </summary>
    Public WAMinIterations As Integer
    Public WAMaxIterations As Integer = 90
    Public WAMinDelay As Integer = 50
    Public WAMaxDelay As Integer = 4500

#End Region

#Region "Configuration File Constants"
    Public WAFileConfig As String = "WoWAMP.CFG"

#End Region

#Region "Object Types"

    ' these are the valid object types allowed in the app
    Public WAAppDir = Application.StartupPath & "\"
    ''' <summary>
    ''' Command words are upper case because config and cache text is upper-cased before comparison.
    ''' </summary>
    Public WACommandDeath = "DEAD"
    Public WACommandCombat = "COMBAT"
    Public WACommandNormal = "NORMAL"
    Public WACommandAddZone = "ADDZONE"
    Public WACommandAddArea = "ADDAREA"
    Public WACommandAddCombat = "ADDCOMBAT"
    Public WACommandAddDeath = "ADDDEATH"
    Public WACommandOverride = "OVERRIDE"
    Public WACommandControl = "CONTROL"
    Public WACommandSetPreset = "SETPRESET"

    'these area control settings
    Public WAControlPlay = "PLAY"
    Public WAControlStop = "STOP"
    Public WAControlNext = "NEXT"
    Public WAControlPrev = "PREV"
    Public WAControlPause = "PAUSE"
    Public WAControlVolDn = "VOLDN"
    Public WAControlVolUp = "VOLUP"

    'these are winamp object
    Public WAPlayerWinamp = "WINAMP"

#End Region

#Region "Defaults"

    ''' <summary>
    ''' Cache file name that is joined to WAAppDir, which ends in "\".
    ''' </summary>
    Public WADefaultFileCache = "WoWCACHE.CFG"
    Public WADefaultDirWTF = "WTF\"
    Public WADefaultFileWTF = "CONFIG.WTF"
    Public WADefaultIterations = 5
    Public WADefaultDelay = 200
    Public WADefaultRandom = "YES"
    Public WADefaultStartup = "NO"
    Public WADefaultDirWoW = "C:\Program Files\World of Warcraft\"
    Public WADefaultFileWinamp = "C:\Program Files\Winamp\WINAMP.EXE"
    Public WADefaultRepeat = "YES"
    Public WADefaultStartWinamp = "NO"
    Public WADefaultSuppressLog = "NO"

    'song title defaults
    Public WADefaultShowSong = "NO"
    Public WADefaultShowSongH = "50"
    Public WADefaultShowSongV = "50"
    Public WADefaultShowSongIn = "APPEAR"
    Public WADefaultShowSongOut = "DISAPPEAR"
    Public WADefaultShowSongAlpha = "100"

#End Region


End Module
