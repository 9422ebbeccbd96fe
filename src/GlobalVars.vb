''' <summary>
''' Module members are shared across the whole program, so every form reads and writes this one
''' copy, and a change made in one place is seen everywhere.
''' </summary>
Public Module GlobalVars

#Region "Settings Vars"
    ''' <summary>
    ''' Each setting starts at its value from Constants until the user's choices replace it.
    ''' WAFileCache must be set before LoadCacheFile or SaveCacheFile, which append it to WAAppDir.
    ''' </summary>
    Public WAFileCache As String = Constants.WADefaultFileCache ' User setting for file location
    Public WADirWTF As String = Constants.WADefaultDirWTF   ' User setting for active WTF folder
    Public WAFileWTF As String = Constants.WADefaultFileWTF ' User setting for WTF file location
    Public WAIterations As Integer = Constants.WADefaultIterations ' User setting for Iterations
    Public WADelay As Integer = Constants.WADefaultDelay ' User setting for Delay
    Public WADirWoW As String = Constants.WADefaultDirWoW
    Public WAFileWinamp As String = Constants.WADefaultFileWinamp

    ''' <summary>
    ''' Set True by every AddConfig call and cleared by SaveConfigFile.
    ''' </summary>
    Public WAChangesMade As Boolean = False 'Flag for user changes that need to be saved
    Public WAValidWTF As Boolean = True
    ''' <summary>
    ''' Declared with no As clause, so this is an Object holding a string, not a typed String.
    ''' </summary>
    Public WAMediaPlayer = "WINAMP"

#End Region


#Region "Local Vars"
    Public WALastPlayFile As String
    Public WALastZone As String
    Public WALastMinimap As String
    Public WALastWinAMPSong As String = ""

    Public tempWoWDirEnter As String

    Public strLastTickMessage As String

    Public boolInTick As Boolean


    Public IntLastCommandOrder As Integer = 100   'Demote every command down to -1 before even running for the first time.
    Public intCurrentIteration As Integer = 0




#End Region

#Region "Advanced Settings"
    'Options

    Public WARandom As Boolean

    ' Startup settings
    Public WAStartup As Boolean
    Public WAStartWinamp As Boolean

    ' Ending settings
    Public WARepeat As Boolean

    ' Logging Settings
    Public WASuppressLog As Boolean

    Public WAShowSong As Boolean
    Public WAShowSongIn As String
    Public WAShowSongOut As String
    Public WAShowSongH As Integer
    Public WAShowSongV As Integer
    Public WAShowSongAlpha As Integer


#End Region
End Module
