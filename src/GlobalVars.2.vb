Option Explicit On 
Option Strict On

Module GlobalVars

    ''' <summary>
    ''' Set True by every AddConfig call and cleared by SaveConfigFile.
    ''' </summary>
    Public WAChangesMade As Boolean 'has the configuration been changed
    ''' <summary>
    ''' Must be set before LoadCacheFile or SaveCacheFile, which append it to WAAppDir.
    ''' </summary>
    Public WAFileCache As String 'name of the cache file

End Module
