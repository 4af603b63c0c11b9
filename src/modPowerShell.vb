''' <summary>
''' Writes script text to disk and runs it through Windows shells, with or without elevation.
''' AllowLogOnAsServiceText builds a PowerShell script that adds an account's SID to the
''' SeServiceLogonRight entry of the local security policy, using a secedit export, an edit and a
''' secedit configure. It saves the script with WriteTextToFile in a fixed temp folder and launches
''' it through RunThisElevated. PowerShellSetExecutionPolicy follows the same write-then-run pattern
''' with a batch file, while RunMyPowerShell runs a script in-process through
''' System.Management.Automation and returns its text output.
''' </summary>
Module modPowerShell
    Private msModuleName As String = "modPowerShell"

    Public Sub PowerShellSetExecutionPolicy()
        Try
            Dim sTextToPut As String = ""
            sTextToPut = sTextToPut & vbCrLf
            ' The batch runs Set-ExecutionPolicy RemoteSigned through powershell; the text begins
            ' with a blank line from the previous concatenation.
            sTextToPut = sTextToPut & "powershell Set-ExecutionPolicy RemoteSigned  | echo $shell.sendkeys(""Y"")" & vbCrLf

            Dim sFileName As String = My.Application.Info.DirectoryPath & "\SetRight.bat"
            If WriteTextToFile(sTextToPut, sFileName) Then
                ' Shell with Wait True blocks until the batch exits, and it runs with the current
                ' process's rights rather than through RunThisElevated.
                Shell(sFileName, AppWinStyle.NormalFocus, True)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetExecutionPolicy", ex.Message, Erl())
        End Try
    End Sub

    ''' <summary>
    ''' Replaces sFile with sText and returns True; any failure is logged and returns False, and
    ''' callers run the file only on True.
    ''' </summary>
    Public Function WriteTextToFile(sText As String, sFile As String) As Boolean
        Dim bSuccess As Boolean = False
        Try
            Dim objFileInfo As System.IO.FileInfo
            Dim objStreamWriter As IO.StreamWriter
            objFileInfo = New System.IO.FileInfo(sFile)
            If objFileInfo.Exists Then
                objFileInfo.Delete()
            End If
            objFileInfo = Nothing

            objStreamWriter = IO.File.CreateText(sFile)

            ' A CRLF is always appended, so text that already ends in CRLF ends with an empty
            ' line.
            objStreamWriter.Write(sText & vbCrLf)
            objStreamWriter.Flush()
            objStreamWriter.Close()
            objStreamWriter = Nothing
            bSuccess = True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WriteTextToFile", ex.Message, Erl())
            bSuccess = False
        End Try

        Return bSuccess


    End Function

    ''' <summary>
    ''' Returns the generated script text whether or not it could be written or run; sUserName
    ''' reaches the script's param block with its double quotes removed.
    ''' </summary>
    Public Function AllowLogOnAsServiceText(sUserName As String) As String
        Dim sResult As String = ""

        Try
            Dim sScript As String = ""
            sScript = sScript & vbCrLf
            sScript = sScript & "param($accountToAdd)" & vbCrLf
            sScript = sScript & "" & vbCrLf
            ' The script exits early when no account is given, and with -1 when translating the
            ' name to a SID fails.
            sScript = sScript & "if( [string]::IsNullOrEmpty($accountToAdd) ) {" & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""no account specified""" & vbCrLf
            sScript = sScript & vbTab & "exit" & vbCrLf
            sScript = sScript & "}" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "$sidstr = $null" & vbCrLf
            sScript = sScript & "try {" & vbCrLf
            sScript = sScript & vbTab & "$ntprincipal = new-object System.Security.Principal.NTAccount ""$accountToAdd""" & vbCrLf
            sScript = sScript & vbTab & "$sid = $ntprincipal.Translate([System.Security.Principal.SecurityIdentifier])" & vbCrLf
            sScript = sScript & vbTab & "$sidstr = $sid.Value.ToString()" & vbCrLf
            sScript = sScript & "} catch {" & vbCrLf
            sScript = sScript & vbTab & "$sidstr = $null" & vbCrLf
            sScript = sScript & "}" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "Write-Host ""Account: $($accountToAdd)"" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "if( [string]::IsNullOrEmpty($sidstr) ) {" & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""Account not found!"" -ForegroundColor Red" & vbCrLf
            sScript = sScript & vbTab & "exit -1" & vbCrLf
            sScript = sScript & "}" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "Write-Host ""Account SID: $($sidstr)"" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "$tmp = [System.IO.Path]::GetTempFileName()" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "Write-Host ""Export current Local Security Policy"" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & "secedit.exe /export /cfg ""$($tmp)"" " & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "$c = Get-Content -Path $tmp " & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "$currentSetting = """" " & vbCrLf
            sScript = sScript & "" & vbCrLf
            ' Keeps the text after "=" on the SeServiceLogonRight line of the export, e.g.
            ' "SeServiceLogonRight = *SID1,*SID2" yields "*SID1,*SID2"; without such a line it
            ' stays empty.
            sScript = sScript & "foreach($s in $c) {" & vbCrLf
            sScript = sScript & vbTab & "if( $s -like ""SeServiceLogonRight*"") {" & vbCrLf
            sScript = sScript & vbTab & vbTab & "$x = $s.split(""="",[System.StringSplitOptions]::RemoveEmptyEntries)" & vbCrLf
            sScript = sScript & vbTab & vbTab & "$currentSetting = $x[1].Trim()" & vbCrLf
            sScript = sScript & vbTab & "}" & vbCrLf
            sScript = sScript & "}" & vbCrLf
            sScript = sScript & "" & vbCrLf
            ' Substring test on the SID, so an account already present skips the import; otherwise
            ' the SID, prefixed with "*", is put at the front of the existing list or becomes the
            ' whole list.
            sScript = sScript & "if( $currentSetting -notlike ""*$($sidstr)*"" ) {" & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""Modify Setting """"Logon as a Service"""""" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            sScript = sScript & vbTab & "if( [string]::IsNullOrEmpty($currentSetting) ) {" & vbCrLf
            sScript = sScript & vbTab & vbTab & "$currentSetting = ""*$($sidstr)""" & vbCrLf
            sScript = sScript & vbTab & "} else {" & vbCrLf
            sScript = sScript & vbTab & vbTab & "$currentSetting = ""*$($sidstr),$($currentSetting)""" & vbCrLf
            sScript = sScript & vbTab & "}" & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""$currentSetting""" & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            ' Builds a minimal security template holding only the Privilege Rights entry; the
            ' closing "@ is emitted at the start of its line, as a PowerShell here-string
            ' requires, and the backticks keep $CHICAGO$ from expanding as a variable.
            sScript = sScript & vbTab & "$outfile = @""" & vbCrLf
            sScript = sScript & "[Unicode]" & vbCrLf
            sScript = sScript & "Unicode=yes" & vbCrLf
            sScript = sScript & "[Version]" & vbCrLf
            sScript = sScript & "signature=""`$CHICAGO`$""" & vbCrLf
            sScript = sScript & "Revision=1" & vbCrLf
            sScript = sScript & "[Privilege Rights]" & vbCrLf
            sScript = sScript & "SeServiceLogonRight = $($currentSetting)" & vbCrLf
            sScript = sScript & """@" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & vbTab & "$tmp2 = [System.IO.Path]::GetTempFileName()" & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""Import new settings to Local Security Policy"" -ForegroundColor DarkCyan" & vbCrLf
            ' Written as Unicode to match the Unicode=yes header of the template.
            sScript = sScript & vbTab & "$outfile | Set-Content -Path $tmp2 -Encoding Unicode -Force" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & vbTab & "#notepad.exe $tmp2" & vbCrLf
            ' Changing into the temp folder makes the relative secedit.sdb database land there;
            ' Pop-Location in finally restores the location afterwards.
            sScript = sScript & vbTab & "Push-Location (Split-Path $tmp2)" & vbCrLf
            sScript = sScript & vbTab & vbCrLf
            sScript = sScript & vbTab & "try {" & vbCrLf
            ' /areas USER_RIGHTS limits the configure step to user rights assignments, so other
            ' sections of the database are not applied.
            sScript = sScript & vbTab & vbTab & "secedit.exe /configure /db ""secedit.sdb"" /cfg ""$($tmp2)"" /areas USER_RIGHTS " & vbCrLf
            sScript = sScript & vbTab & vbTab & "#write-host ""secedit.exe /configure /db ""secedit.sdb"" /cfg ""$($tmp2)"" /areas USER_RIGHTS """ & vbCrLf
            sScript = sScript & vbTab & "} finally {" & vbTab & vbCrLf
            sScript = sScript & vbTab & vbTab & "Pop-Location" & vbCrLf
            sScript = sScript & vbTab & "}" & vbCrLf
            sScript = sScript & "} else {" & vbCrLf
            sScript = sScript & vbTab & "Write-Host ""NO ACTIONS REQUIRED! Account already in """"Logon as a Service"""""" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & "}" & vbCrLf
            sScript = sScript & "" & vbCrLf
            sScript = sScript & "Write-Host ""Done."" -ForegroundColor DarkCyan" & vbCrLf
            sScript = sScript & "" & vbCrLf

            sResult = sScript
            ' Needed first because CreateText throws when the target folder does not exist.
            MakeMyTempFolder()
            Dim sFileName As String = "c:\zaldatia\temp\AllowLAS.ps1"
            If WriteTextToFile(sScript, sFileName) Then
                'now lets run it
                Dim sParams As String = "-File " & DoubleQuoteMyPath(sFileName) & " """ & Replace(sUserName, """", "") & """"
                Dim sFullPowerShellEXE As String = "C:\Windows\System32\WindowsPowerShell\v1.0\powershell.exe"
                If IO.File.Exists(sFullPowerShellEXE) Then
                    ' Runs elevated with the default wait; if powershell.exe is missing nothing
                    ' runs, and the script text is still returned.
                    RunThisElevated(sFullPowerShellEXE, sParams)
                Else
                    ' error path to powershell was not found
                End If

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LogOnAsServiceText", ex.Message, Erl())
        End Try
        Return sResult
    End Function

    ''' <summary>
    ''' The runas verb needs UseShellExecute True to request elevation; if the user declines the
    ''' prompt, Process.Start throws and the error is only logged.
    ''' </summary>
    Public Sub RunThisElevated(sPath As String, sArguments As String, Optional bCloseMainForm As Boolean = False, Optional bHide As Boolean = False, Optional bWaitForExit As Boolean = True)
        Try
            'run as administrator
            Dim proc As New System.Diagnostics.ProcessStartInfo()
            proc.FileName = sPath
            proc.Arguments = sArguments
            proc.UseShellExecute = True
            proc.WorkingDirectory = Environment.CurrentDirectory
            If bHide Then
                proc.WindowStyle = ProcessWindowStyle.Hidden
            End If
            proc.Verb = "runas"

            ' Using disposes only the Process object; the started program keeps running when
            ' bWaitForExit is False.
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(proc)
                If bWaitForExit Then
                    p.WaitForExit()
                End If
            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunThisElevated", ex.Message, Erl())
        End Try
    End Sub

    ''' <summary>
    ''' Creates the fixed folder used by AllowLogOnAsServiceText; failures are ignored here, so the
    ''' later WriteTextToFile call fails and logs instead.
    ''' </summary>
    Private Sub MakeMyTempFolder()
        Try
            'make the temp directory if it does not exists
            System.IO.Directory.CreateDirectory("c:\zaldatia\temp")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs MyScript in an in-process runspace and pipes its output through Out-String, so objects
    ''' arrive as formatted text, with each returned string appended plus a line break.
    ''' Non-terminating errors go to the error stream and are not in the result; exceptions from
    ''' Invoke are logged and give an empty string.
    ''' </summary>
    Public Function RunMyPowerShell(ByVal MyScript As String) As String
        Dim Results As String = ""

        Try

            Dim Builder As New System.Text.StringBuilder
            Using MyPowerShell As System.Management.Automation.PowerShell = System.Management.Automation.PowerShell.Create()
                Dim MyResults As System.Collections.ObjectModel.Collection(Of String) = MyPowerShell.AddScript(MyScript).AddCommand("out-String").Invoke(Of String)()
                For Each Line As String In MyResults
                    Builder.AppendLine(Line)
                Next
            End Using

            Results = Builder.ToString
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunMyPowerShell", ex.Message, Erl())
        End Try

        Return Results

    End Function

End Module
