Imports Microsoft.Win32

''' <summary>
''' Tests module-level helpers directly, plus one error path reached through frmInstall.
''' </summary>
Public Class ModuleTests
    Inherits Fixture

    <Fact>
    Public Sub LanguageIsReadFromRegistryAndNamed()
        ' The language ID is read from the scratch registry. LanguageNameFromID turns 0C0C into a
        ' name and an unknown ID such as 0000 into "".
        Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Nls\Language", "Default", "0C0C")
        Assert.Equal("0C0C", Os_Language_ID())
        Assert.Equal("French Canadian", LanguageNameFromID(Os_Language_ID()))
        Assert.Equal("", LanguageNameFromID("0000"))
    End Sub

    <Fact>
    Public Sub ServiceInstallReportsFalseAndLogsWhenScExeCannotRun()
        ' The install call is expected to fail, logging both the procedure and the message.
        Assert.False(ServiceControl("DorraLinService", ServiceFunction_enum.Install_e, Nothing, sDisplayName:="DorraLin"))
        Assert.Contains("modService.ServiceControl", File.ReadAllText(gsErrorLogFile))
        Assert.Contains("Failed to run SC.EXE", File.ReadAllText(gsErrorLogFile))
        ' An unknown service gives an empty status rather than an error.
        Assert.Equal("", ReturnServiceStatus("No Such Service"))
    End Sub

    <Fact>
    Public Sub PowerShellReturnsWhatTheScriptWrites()
        ' Each output line comes back separated by line breaks, and empty pieces are dropped
        ' before comparing.
        Assert.Equal({"4", "hello"}, RunMyPowerShell("2 + 2; Write-Output 'hello'").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        Dim sScript As String = AllowLogOnAsServiceText("someone")
        Assert.StartsWith(vbCrLf & "param($accountToAdd)", sScript)
        Assert.Contains("SeServiceLogonRight = $($currentSetting)", sScript)
    End Sub

    <Fact>
    Public Sub LogsTakeTheUsersLinesAndTheJobsErrors()
        ' The GUID makes the line unique, so Contains cannot match an earlier run's entry.
        Dim sLine As String = "installed at " & Guid.NewGuid().ToString()
        Assert.True(WriteToLog(sLine))
        Assert.Contains(" >> " & sLine, File.ReadAllText(sLogFile))

        Using oForm As New frmInstall()
            oForm.Show()
            oForm.cmdPrepareInstall.Enabled = True
            ' The downloaded installer is removed, so preparing fails and its error, naming the
            ' file, is the last line of the error log.
            File.Delete(GetDownloadsFolder() & "\RustDesk_Install.exe")
            oForm.cmdPrepareInstall.PerformClick()
        End Using
        Dim sLastError As String = File.ReadAllLines(gsErrorLogFile).Last()
        Assert.Contains("frmInstall.cmdPrepareInstall_Click", sLastError)
        Assert.Contains("RustDesk_Install.exe", sLastError)
    End Sub
End Class
