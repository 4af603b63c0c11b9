Imports Microsoft.Win32

''' <summary>
''' Drives frmAnyDesk's download, install and run buttons. Each test starts from the Fixture's
''' scratch TEMP, registry and proxy.
''' </summary>
Public Class AnyDeskTests
    Inherits Fixture

    <Fact>
    Public Sub DownloadSavesTheServedFileIntoInstallFolderAndEnablesInstall()
        ' The folder is removed first, so the bytes compared below can only come from this click.
        If Directory.Exists(Path.GetDirectoryName(msTargetForDownloadUpdateFile)) Then Directory.Delete(Path.GetDirectoryName(msTargetForDownloadUpdateFile), True)
        Using oForm As New frmAnyDesk()
            oForm.Show()
            ' The assertions right after this rely on the click handler finishing the download
            ' before PerformClick returns.
            oForm.cmdDownload.PerformClick()
            Assert.Equal(File.ReadAllBytes(StandIn), File.ReadAllBytes(msTargetForDownloadUpdateFile))
            Assert.True(oForm.cmdInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsFromAServerThatDoesNotAnswerFail()
        ' Port 0 takes a free port. Stopping the listener right away leaves the proxy pointing at
        ' a port where every connection is refused.
        Dim oClosed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oClosed.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(oClosed.LocalEndpoint, Net.IPEndPoint).Port)
        oClosed.Stop()
        Using oForm As New frmAnyDesk(), oInstall As New frmInstall()
            oForm.Show()
            oForm.cmdDownload.PerformClick()
            ' After a failed download, Install stays disabled.
            Assert.False(oForm.cmdInstall.Enabled)

            oInstall.Show()
            oInstall.cmdDownload.PerformClick()
            ' frmInstall reports an unreachable server with this exact status text.
            Assert.Equal("Cannot Reach URL.", oInstall.lblStatus.Text)

            'found by the check, then refused: a server that answers HEAD and not GET in its TLS tunnel
            Dim oHeadOnly As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            ' This server accepts exactly two connections, the availability check and then the
            ' download, and serves each through a proxy CONNECT.
            oHeadOnly.Start()
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(oHeadOnly.LocalEndpoint, Net.IPEndPoint).Port)
            Dim oCertificate As New Security.Cryptography.X509Certificates.X509Certificate2(Environment.GetEnvironmentVariable("STANDIN_CERTIFICATE"), "")
            Dim oServer As New Threading.Thread(Sub()
                                                    For i = 1 To 2
                                                        ' The CONNECT head is read and answered on the raw
                                                        ' stream before TLS starts on that same stream.
                                                        Using oClient = oHeadOnly.AcceptTcpClient(), oTunnel As New Net.Security.SslStream(oClient.GetStream())
                                                            ReadHead(oClient.GetStream())
                                                            Answer(oClient.GetStream(), "200 Connection established")
                                                            oTunnel.AuthenticateAsServer(oCertificate)
                                                            ' HEAD gets 200 and anything else gets 404, so the
                                                            ' check passes and the GET that follows fails.
                                                            Answer(oTunnel, If(ReadHead(oTunnel).StartsWith("HEAD"), "200 OK", "404 Not Found"))
                                                        End Using
                                                    Next
                                                End Sub) With {.IsBackground = True}
            oServer.Start()
            oInstall.cmdDownload.PerformClick()
            ' The listener is stopped once the click has returned, so it cannot take connections
            ' meant for later tests.
            oHeadOnly.Stop()
            Assert.Equal("Download Failed.", oInstall.lblStatus.Text)
        End Using
    End Sub

    ''' <summary>Reads a request's head and returns its first line.</summary>
    Private Shared Function ReadHead(oStream As Stream) As String
        ' The reader may read ahead. This works only because the client sends nothing past the
        ' head before it is answered; any bytes buffered here would be lost to the TLS handshake
        ' that follows.
        Dim oReader As New StreamReader(oStream)
        Dim sFirst As String = oReader.ReadLine()
        ' The blank line ends the head.
        Do While oReader.ReadLine() <> ""
        Loop
        Return sFirst
    End Function

    ''' <summary>Answers with the status and no body.</summary>
    Private Shared Sub Answer(oStream As Stream, sStatus As String)
        ' Content-Length 0 tells the client the response ends at the head.
        Dim abAnswer As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & sStatus & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
        oStream.Write(abAnswer, 0, abAnswer.Length)
    End Sub

    <Fact>
    Public Sub InstallRunsTheDownloadedInstallerSilentlyAndAsksForThePassword()
        ' A fresh folder whose name holds a space is made and then deleted, so only the
        ' installer's --install run can create AnyDesk.exe there.
        Dim sFolder As String = Path.GetDirectoryName(InstalledStandIn("Setup.exe"))
        Directory.Delete(sFolder, True)
        ' InstallLocation is what the form passes to --install and reads back for msAnyDeskEXE.
        Registry.SetValue(AnyDeskKey, "InstallLocation", sFolder)
        Directory.CreateDirectory(Path.GetDirectoryName(msTargetForDownloadUpdateFile))
        File.Copy(StandIn, msTargetForDownloadUpdateFile, True)
        ' The old log is deleted so LogOf sees only this run's command line.
        File.Delete(Path.ChangeExtension(msTargetForDownloadUpdateFile, ".log"))

        Dim bAsked As Boolean = False
        ' The password dialog is confirmed as soon as it shows, and bAsked proves it was shown.
        WhenShown(Of frmPassword)(Sub(f)
                                      bAsked = True
                                      f.Button1.PerformClick()
                                  End Sub)
        Using oForm As New frmAnyDesk()
            oForm.Show()
            ' Enabled by hand, because this test skips the download that would normally enable it.
            oForm.cmdInstall.Enabled = True
            oForm.cmdInstall.PerformClick()
            ' The folder arrives quoted because its name holds a space.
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
            ' The started program writes its log after the click returns, so the log is polled.
            ' Any text in it proves the program ran.
            Assert.True(WaitFor(Function() LogOf(sAnyDesk) <> ""))
        End Using
    End Sub
End Class
