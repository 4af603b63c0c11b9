''' <summary>
''' Shared helpers for the program. Main opens one of two forms as the first window, depending on
''' whether the command line holds INSTALL. The other members run external programs, read the
''' registry, check elevation, find the Downloads folder and list IPv4 addresses. Each helper that
''' catches an exception reports it through WriteToErrorLog, so its caller sees only a False,
''' default or empty return. Nothing in this module assigns gsRustDesk_Path; it starts empty and
''' other code fills it.
''' </summary>
Module modProgram
    Private msModuleName As String = "modProgram"
    ''' <summary>
    ''' Set once, when the module is first used, to a file beside the executable; every
    ''' WriteToErrorLog call appends to it.
    ''' </summary>
    Public gsErrorLogFile As String = My.Application.Info.DirectoryPath & "\ErrorLog.txt"
    Public gsRustDesk_Path As String = ""

    Public Sub Main()
        Application.EnableVisualStyles()
        ' Contains compares whole arguments with ordinal string equality, so only an exact,
        ' upper-case INSTALL argument selects the install form.
        If My.Application.CommandLineArgs.Contains("INSTALL") Then
            'relaunched elevated by frmAnyDesk to install
            Application.Run(frmAnyDesk)
        Else
            Application.Run(frmAdmin)
        End If
    End Sub

    Public Sub WriteToErrorLog(sModule As String, sProcedure As String, sMessage As String, iLine As Integer)
        ' this is the error log, one dated line an error
        Try
            ' Each entry is one line: timestamp, " >> ", Module.Procedure, " line N: ", then the
            ' message. Line N is whatever the caller passes, here Erl().
            System.IO.File.AppendAllText(gsErrorLogFile, Format(Now(), "yyyy/MM/dd HH:mm:ss") & " >> " & sModule & "." & sProcedure & " line " & iLine & ": " & sMessage & vbCrLf)
        Catch ex As Exception
            'errors here do not get logged, no where to go
            System.Diagnostics.Debug.Print(ex.Message)
        End Try
    End Sub

    Public Function DoubleQuoteMyPath(sPath As String) As String
        ' Only a path with a space is wrapped, so C:\My Apps\a.exe becomes "C:\My Apps\a.exe" and
        ' C:\a.exe is returned as it is.
        If sPath.Contains(" ") Then
            Return """" & sPath & """"
        End If
        Return sPath
    End Function

    Public Function RunMyProcessAndReturnText(sFile As String, sArguments As String, ByRef sText As String, lTimeout As Long) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim oStartInfo As New ProcessStartInfo(sFile, sArguments)
            oStartInfo.UseShellExecute = False
            oStartInfo.CreateNoWindow = True
            oStartInfo.RedirectStandardOutput = True

            Dim oProcess As Process = Process.Start(oStartInfo)
            ' Reading starts before the wait, so a child that writes more than the pipe holds can
            ' keep writing and reach its exit instead of blocking.
            Dim oOutput = oProcess.StandardOutput.ReadToEndAsync()
            ' lTimeout is in milliseconds. On timeout the function returns False and leaves sText
            ' as the caller passed it.
            If oProcess.WaitForExit(CInt(lTimeout)) Then
                ' After exit the output task has the whole stream, so Result returns without
                ' blocking for long.
                sText = oOutput.Result
                bReturn = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunMyProcessAndReturnText", sFile & ": " & ex.Message, Erl())
        End Try
        Return bReturn
    End Function

    Public Function RunMyProcess(sFile As String, sArguments As String, bWaitForExit As Boolean, sWorkingFolder As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim oStartInfo As New ProcessStartInfo(sFile, sArguments)
            oStartInfo.UseShellExecute = False
            ' An empty folder leaves the working directory at its default.
            If sWorkingFolder <> "" Then
                oStartInfo.WorkingDirectory = sWorkingFolder
            End If

            Dim oProcess As Process = Process.Start(oStartInfo)
            If bWaitForExit Then
                oProcess.WaitForExit()
            End If
            ' True only means the process started, and exited if the caller waited; its exit code
            ' is not checked.
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunMyProcess", sFile & ": " & ex.Message, Erl())
        End Try
        Return bReturn
    End Function

    Public Sub Wait(iSeconds As Integer)
        'keep the forms working while we wait
        Dim oStopwatch As Stopwatch = Stopwatch.StartNew()
        ' DoEvents keeps the forms painting and answering clicks during the wait, and the 10 ms
        ' sleep keeps the loop from spinning a core.
        Do While oStopwatch.ElapsedMilliseconds < (iSeconds * 1000)
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub MouseGo(oForm As Form)
        oForm.Cursor = Cursors.Default
    End Sub

    Public Function AppPathFromRegistry(sExeName As String, sDefault As String) As String
        Dim sReturn As String = sDefault
        Try
            ' Reads the key's default value. GetValue returns Nothing when the key is missing,
            ' which keeps sDefault.
            Dim sTemp As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & sExeName, "", Nothing)
            If Not String.IsNullOrEmpty(sTemp) Then
                ' Quotes are stripped, so a registered value of "C:\x y\a.exe" comes back as C:\x
                ' y\a.exe.
                sReturn = sTemp.Replace("""", "")
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AppPathFromRegistry", ex.Message, Erl())
        End Try
        Return sReturn
    End Function

    Public Function IAmElevated() As Boolean
        Dim oPrincipal As New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent())
        ' Under UAC the Administrator role shows only in an elevated token.
        Return oPrincipal.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    Public Function GetDownloadsFolder() As String
        Dim sFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Downloads"
        ' CreateDirectory does nothing when the folder already exists, so callers can always write
        ' into the returned path.
        System.IO.Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Public Function GetIPv4Addresses() As String
        Dim sReturn As String = ""
        Try
            For Each oInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                For Each oAddress In oInterface.GetIPProperties().UnicastAddresses
                    If oAddress.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                        ' Addresses from all interfaces, loopback included, are joined with
                        ' spaces, and the trailing space is trimmed below; with no IPv4 address
                        ' the result is "".
                        sReturn &= oAddress.Address.ToString() & " "
                    End If
                Next
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetIPv4Addresses", ex.Message, Erl())
        End Try
        Return sReturn.Trim()
    End Function
End Module
