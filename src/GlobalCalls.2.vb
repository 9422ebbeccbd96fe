Option Explicit On 

Module GlobalCalls

#Region "Basic String Replace Stuff"

    ''' <summary>
    ''' Replace here is case-sensitive.
    ''' </summary>
    Public Function stringReplace(ByVal baseString As String, ByVal stringToSearchFor As String, ByVal stringToReplaceWith As String) As String
        Dim inTemp As String = ""
        Dim outTemp As String = ""

        inTemp = baseString
        outTemp = Replace(inTemp, stringToSearchFor, stringToReplaceWith)
        Return outTemp

    End Function

#End Region

#Region "Extended String Replacement Functions"

    ''' <summary>
    ''' Removes only the uppercase form, so removing "a" from "Aa" leaves "a".
    ''' </summary>
    Function strRemoveCasedChar(ByVal charToRemove As String, ByVal str As String) As String
        strRemoveCasedChar = Replace(str, UCase(charToRemove), "")
    End Function

    ''' <summary>
    ''' Removes both the uppercase and lowercase forms of charToRemove.
    ''' </summary>
    Function strRemoveCharCaseInsensitive(ByVal charToRemove As String, ByVal str As String) As String
        Dim mystr As String
        mystr = charToRemove
        strRemoveCharCaseInsensitive = Replace(str, UCase(mystr), "")
        strRemoveCharCaseInsensitive = Replace(strRemoveCharCaseInsensitive, LCase(mystr), "")
    End Function

    ''' <summary>
    ''' Pads the inside of brackets, e.g. "[DEFAULT]" becomes "[ DEFAULT ]".
    ''' </summary>
    Function strBracketAdute(ByVal str As String) As String

        strBracketAdute = Replace(str, "[", "[ ")
        strBracketAdute = Replace(strBracketAdute, "]", " ]")

    End Function

#End Region

End Module
