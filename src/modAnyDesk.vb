Option Explicit On

Imports System.Net
Imports System.IO

Module modAnyDesk
    Private msModuleName As String = "modAnyDesk"
    ''' <summary>
    ''' User-facing activity log kept beside the executable and appended to by WriteToLog.
    ''' </summary>
    Public sLogFile As String = My.Application.Info.DirectoryPath & "\Log.txt"
    Public gsAnyDeskID As String = ""
    Public msAnyDeskPath As String = ""
    ''' <summary>
    ''' Defaults to the application folder; GetPathOfAnyDesk may overwrite this and msAnyDeskPath,
    ''' and SetThePassword uses whatever value it holds at call time.
    ''' </summary>
    Public msAnyDeskEXE As String = My.Application.Info.DirectoryPath & "\AnyDesk.exe"
    ''' <summary>
    ''' Used by DownloadMyFile whenever the caller passes an empty target.
    ''' </summary>
    Public msTargetForDownloadUpdateFile As String = My.Application.Info.DirectoryPath & "\Install\AnyDesk.exe"
    Public msPassword As String = "YOUR_ANYDESK_PASSWORD"

    Public gsAnyDeskVersion = ""
    Public gsComputerName = My.Computer.Name
    ''' <summary>
    ''' Module fields are initialised once, on first use of the module, so these lookups are not
    ''' repeated.
    ''' </summary>
    Public gsDomainName = GetMyDomainName()
    Public gsIpAddress = GetIPv4Addresses()
    Public gsOS = My.Computer.Info.OSFullName
    Public gsUserName = My.User.Name.Substring(InStr(My.User.Name, "\"))

    Public Function GetMyDomainName() As String
        Dim sResult = ""
        Try
            ' Throws when the computer is not in a domain; the catch then falls back to the user's
            ' logon domain.
            sResult = System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain.ToString()
        Catch ex As Exception
            sResult = Environment.UserDomainName
        End Try

        Return sResult
    End Function

    Public Sub SetThePassword()
        Try
            ' Builds a one-line batch command that pipes msPassword through echo into
            ' msAnyDeskEXE's --set-password option, quoting the exe path so spaces survive.
            Dim sCommand As String = "echo " & msPassword & " | """ & msAnyDeskEXE & """ --set-password admin"
            Dim sTempFile = IO.Path.GetTempPath & "temp19660801.bat"

            System.IO.File.WriteAllText(sTempFile, sCommand)
            ' Hidden, elevated and waiting for exit, so the delete below runs only after the batch
            ' has finished with the file.
            RunThisElevated(sTempFile, "", False, True, True)
            IO.File.Delete(sTempFile)

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetThePassword", ex.Message, Erl())
        End Try
    End Sub

    Public Function WriteToLog(ByVal sText As String) As Boolean
        ' this is my log file for the user, not error or debug
        Dim bReturn As Boolean = False

        Try
            Dim sTextToWrite As String = ""

            ' Each entry is a leading space, a timestamp, " >> " and the text, followed by a line
            ' holding a single space that separates entries.
            sTextToWrite = sTextToWrite & " " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " >> " & sText & vbCrLf
            sTextToWrite = sTextToWrite & " " & vbCrLf
            System.Diagnostics.Debug.Print(sTextToWrite)

            Dim objWriter As StreamWriter
            Dim objInfo As New System.IO.FileInfo(sLogFile)

            ' File.AppendText would also create a missing file; either branch leaves a writer
            ' positioned at the end of the log.
            If objInfo.Exists Then
                objWriter = File.AppendText(sLogFile)
            Else
                objWriter = System.IO.File.CreateText(sLogFile)
            End If

            objWriter.Write(sTextToWrite)
            objWriter.Flush()
            objWriter.Close()

            objWriter = Nothing

            bReturn = True
        Catch EX As Exception
            'errors here do not get logged, no where to go
            System.Diagnostics.Debug.Print(EX.Message)
            bReturn = False

        End Try

        Return bReturn

    End Function

    Public Function DownloadMyFile(sSource As String, Optional ByRef sTarget As String = "", Optional DeleteTargetFirst As Boolean = False) As Boolean
        Dim bReturn As Boolean = False
        Try

            ' sTarget is ByRef, so a caller passing an empty string gets the default path back.
            If sTarget = "" Then
                sTarget = msTargetForDownloadUpdateFile
            End If

            If (DeleteTargetFirst) Then
                If File.Exists(sTarget) Then
                    File.Delete(sTarget)
                End If
            End If
            ' Creates the target folder, e.g. Install, on first download; CreateDirectory does
            ' nothing if it already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(sTarget))
            Using WC As New WebClient

                WC.DownloadFile(sSource, sTarget)

            End Using

            Wait(1)
            Dim fi As New System.IO.FileInfo(sTarget)

            ' Success means the file exists afterwards; any exception from the download is logged
            ' and the function returns False.
            If fi.Exists Then
                bReturn = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DownloadMyFile", ex.Message, Erl())
        End Try

        Return bReturn

    End Function

    Public Function ReadPathInRegistry() As String
        Dim sReturn As String = ""
        Try
            ' GetValue returns the third argument when only the value is missing, but Nothing when
            ' the key itself is absent; Nothing then fails on Replace, is logged, and an empty
            ' string is returned.
            Dim sTemp As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\AnyDesk", "InstallLocation", "c:\Zaldatia\AnyDesk")
            ' Removes every double-quote character so the value can be tested as a plain directory
            ' path.
            sReturn = sTemp.Replace("""", "")
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadPathInRegistry", ex.Message, Erl())
        End Try
        Return sReturn

    End Function

    Public Sub GetPathOfAnyDesk(ByRef sLocation As String, ByRef sAnyDeskEXE As String)
        Try
            Dim sTemp As String = ""
            sTemp = ReadPathInRegistry()
            ' Only an existing registry directory replaces the globals; otherwise msAnyDeskEXE
            ' keeps its prior value when the checks below run.
            If Directory.Exists(sTemp) Then
                msAnyDeskPath = sTemp
                msAnyDeskEXE = msAnyDeskPath & "\AnyDesk.exe"
            End If
            If (File.Exists(msAnyDeskEXE)) Then
                ' The version is read only in this branch; when a fallback location is picked,
                ' gsAnyDeskVersion keeps its earlier value.
                gsAnyDeskVersion = FileVersionInfo.GetVersionInfo(msAnyDeskEXE).FileVersion

            ElseIf (File.Exists(My.Application.Info.DirectoryPath & "\anydesk.exe")) Then
                msAnyDeskPath = My.Application.Info.DirectoryPath
                msAnyDeskEXE = msAnyDeskPath & "\AnyDesk.exe"

            ElseIf (File.Exists("C:\zaldatia\anydesk\anydesk.exe")) Then
                msAnyDeskPath = "C:\zaldatia\anydesk"
                msAnyDeskEXE = msAnyDeskPath & "\AnyDesk.exe"

            ElseIf File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Anydesk\anydesk.exe") Then
                msAnyDeskPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Anydesk"
                msAnyDeskEXE = msAnyDeskPath & "\AnyDesk.exe"

            ElseIf File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Anydesk\anydesk.exe") Then
                msAnyDeskPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Anydesk"
                msAnyDeskEXE = msAnyDeskPath & "\AnyDesk.exe"

            Else
                'no anydesk
            End If

            ' If nothing matched, the ByRef outputs receive whatever the globals already held
            ' rather than empty strings.
            sLocation = msAnyDeskPath
            sAnyDeskEXE = msAnyDeskEXE

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetPathOfAnyDesk", ex.Message, Erl())
        End Try

    End Sub

End Module
