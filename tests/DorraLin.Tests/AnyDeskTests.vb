Imports Microsoft.Win32

Public Class AnyDeskTests
    Inherits Fixture

    <Fact>
    Public Sub DownloadSavesTheServedFileIntoInstallFolderAndEnablesInstall()
        If Directory.Exists(Path.GetDirectoryName(msTargetForDownloadUpdateFile)) Then Directory.Delete(Path.GetDirectoryName(msTargetForDownloadUpdateFile), True)
        Using oForm As New frmAnyDesk()
            oForm.Show()
            oForm.cmdDownload.PerformClick()
            Assert.Equal(File.ReadAllBytes(StandIn), File.ReadAllBytes(msTargetForDownloadUpdateFile))
            Assert.True(oForm.cmdInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsFromAServerThatDoesNotAnswerFail()
        Dim oClosed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oClosed.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(oClosed.LocalEndpoint, Net.IPEndPoint).Port)
        oClosed.Stop()
        Using oForm As New frmAnyDesk(), oInstall As New frmInstall()
            oForm.Show()
            oForm.cmdDownload.PerformClick()
            Assert.False(oForm.cmdInstall.Enabled)

            oInstall.Show()
            oInstall.cmdDownload.PerformClick()
            Assert.Equal("Cannot Reach URL.", oInstall.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub InstallRunsTheDownloadedInstallerSilentlyAndAsksForThePassword()
        Dim sFolder As String = Path.GetDirectoryName(InstalledStandIn("Setup.exe"))
        Directory.Delete(sFolder, True)
        Registry.SetValue(AnyDeskKey, "InstallLocation", sFolder)
        Directory.CreateDirectory(Path.GetDirectoryName(msTargetForDownloadUpdateFile))
        File.Copy(StandIn, msTargetForDownloadUpdateFile, True)
        File.Delete(Path.ChangeExtension(msTargetForDownloadUpdateFile, ".log"))

        Dim bAsked As Boolean = False
        WhenShown(Of frmPassword)(Sub(f)
                                      bAsked = True
                                      f.Button1.PerformClick()
                                  End Sub)
        Using oForm As New frmAnyDesk()
            oForm.Show()
            oForm.cmdInstall.Enabled = True
            oForm.cmdInstall.PerformClick()
            Assert.Contains(" --install """ & sFolder & """ --start-with-win --silent", LogOf(msTargetForDownloadUpdateFile))
            Assert.True(bAsked)
            Assert.Equal(sFolder & "\AnyDesk.exe", msAnyDeskEXE)
            Assert.Equal("AnyDesk Installed.", oForm.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RunStartsTheAnyDeskFoundInTheRegistry()
        Dim sAnyDesk As String = InstalledStandIn("AnyDesk.exe")
        Registry.SetValue(AnyDeskKey, "InstallLocation", Path.GetDirectoryName(sAnyDesk))
        Using oForm As New frmAnyDesk()
            oForm.Show()
            oForm.cmdRun.PerformClick()
            Assert.True(WaitFor(Function() LogOf(sAnyDesk) <> ""))
        End Using
    End Sub
End Class
