' Small text helpers for removing letters by case and for spacing out square brackets.
Option Explicit On 

Partial Module GlobalCalls

#Region "Extended String Replacement Functions"

    Function strRemoveCasedChar(ByVal charToRemove As String, ByVal str As String) As String
        strRemoveCasedChar = Replace(str, UCase(charToRemove), "")
    End Function

    ''' <summary>
    ''' Removes only the all-upper and all-lower forms, so for "ab" a mixed-case "Ab" stays.
    ''' </summary>
    Function strRemoveCharCaseInsensitive(ByVal charToRemove As String, ByVal str As String) As String
        strRemoveCharCaseInsensitive = Replace(str, UCase(charToRemove), "")
        strRemoveCharCaseInsensitive = Replace(strRemoveCharCaseInsensitive, LCase(charToRemove), "")
    End Function

    ''' <summary>
    ''' Turns "[KEY]" into "[ KEY ]".
    ''' </summary>
    Function strBracketPad(ByVal str As String) As String

        strBracketPad = Replace(str, "[", "[ ")
        strBracketPad = Replace(strBracketPad, "]", " ]")

    End Function

#End Region

End Module
