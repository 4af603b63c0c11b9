''' <summary>
''' Reads the system's default language ID from the registry and maps a fixed set of four-character
''' IDs to display names. A caller passes the result of Os_Language_ID to LanguageNameFromID, and
''' both functions return an empty string when nothing is found or an error is logged.
''' </summary>
Module modLanguage
    Private msModuleName As String = "modLanguage"
    Public Function Os_Language_ID() As String
        Dim sReturn As String = ""
        Try
            ' GetValue returns Nothing when the key is absent and the "" default when only the
            ' value is missing; both cases leave sReturn empty.
            Dim sTemp As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Nls\Language", "Default", "")
            If IsNothing(sTemp) Then
                'key not found
            ElseIf (sTemp = "") Then
                'dont change return
            Else
                sReturn = sTemp
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "Os_Language", ex.Message, Erl())
        End Try

        Return sReturn

    End Function
    Public Function LanguageNameFromID(sID As String) As String
        Dim sReturn As String = ""
        Try

            ' Exact string match: "0409" returns "English", while any ID not listed here returns
            ' an empty string.
            Select Case sID

                Case "0416" : sReturn = "Brazilian Portugese"
                Case "0405" : sReturn = "Czech"
                Case "0409" : sReturn = "English"
                Case "040C" : sReturn = "French"
                Case "0C0C" : sReturn = "French Canadian"
                Case "0407" : sReturn = "German"
                Case "040E" : sReturn = "Hungarian"
                Case "0410" : sReturn = "Italian"
                Case "0411" : sReturn = "Japanese"
                Case "0412" : sReturn = "Korean"
                Case "0415" : sReturn = "Polish"
                Case "0419" : sReturn = "Russian"
                Case "0C0A" : sReturn = "Spanish"
                Case "0804" : sReturn = "Simplified Chinese"
                Case "7C04" : sReturn = "Traditional Chinese"

            End Select

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LanguageNameFromID", ex.Message, Erl())
        End Try

        Return sReturn

    End Function
End Module
