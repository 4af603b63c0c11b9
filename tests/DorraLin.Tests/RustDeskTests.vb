Imports Microsoft.Win32

Public Class RustDeskTests
    Inherits Fixture

    ''' <summary>
    ''' Set per test instance, after the Fixture constructor has run. This path lies under the user
    ''' profile, outside the scratch folder.
    ''' </summary>
    Private ReadOnly msDownloaded As String = GetDownloadsFolder() & "\RustDesk_Install.exe"

    ''' <summary>Opens the install screen by hand from the main window, as the program does.</summary>
    Private Function OpenInstall(Optional sAppPath As String = "") As frmInstall
        ' An empty App Paths value means no installed program is found, because
        ' AppPathFromRegistry treats empty as missing.
        Registry.SetValue(AppPathKey, "", sAppPath)
        Dim oForm As New frmInstall()
        ' Opened the same way the main window opens it.
        oForm.LoadTheForm(False, New frmAdmin())
        Return oForm
    End Function

    <Fact>
    Public Sub DownloadFetchesTheInstallerIntoDownloads()
        File.Delete(msDownloaded)
        Using oForm As frmInstall = OpenInstall()
            oForm.cmdDownload.PerformClick()
            Assert.Equal(File.ReadAllBytes(StandIn), File.ReadAllBytes(msDownloaded))
            Assert.Equal("Download Done.", oForm.lblStatus.Text)
            ' The checkbox changes after the click returns, so it is polled.
            Assert.True(WaitFor(Function() oForm.chkDownload.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadedFileWithNoVersionLeavesStepOneUnchecked()
        Directory.CreateDirectory(Path.GetDirectoryName(msDownloaded))
        ' A text file carries no file version, so step one stays unchecked and Prepare stays
        ' disabled; Wait gives the form's checks time to run.
        File.WriteAllText(msDownloaded, "not a program")
        Using oForm As frmInstall = OpenInstall()
            modProgram.Wait(2)
            Assert.False(oForm.chkDownload.Checked)
            Assert.False(oForm.cmdPrepareInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PrepareMakesTheRenamedCopyInTemp()
        ' A TEMP path with a space makes the prepare step handle a spaced target.
        Environment.SetEnvironmentVariable("TEMP", Directory.CreateDirectory(Path.Combine(Root, "temp with space")).FullName)
        ' The test looks for a copy with exactly this fixed name in TEMP.
        Dim sRenamed As String = Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "rustdesk,host=support.example,key=YOUR_SERVER_KEY.exe")
        File.Delete(sRenamed)
        Directory.CreateDirectory(Path.GetDirectoryName(msDownloaded))
        File.Copy(StandIn, msDownloaded, True)
        Using oForm As frmInstall = OpenInstall()
            Assert.True(WaitFor(Function() oForm.cmdPrepareInstall.Enabled))
            oForm.cmdPrepareInstall.PerformClick()
            Assert.True(File.Exists(sRenamed))
            ' LightGreen is how the form marks a finished step.
            Assert.True(WaitFor(Function() oForm.chkPrepareInstall.BackColor = Drawing.Color.LightGreen))
        End Using
    End Sub

    <Fact>
    Public Sub StatusTurnsInstallGreenWhenAppPathNamesAnExistingFile()
        ' An App Paths value naming an existing file turns Install green and enables Set Password.
        ' A missing file leaves Install unchecked.
        Using oForm As frmInstall = OpenInstall(InstalledStandIn("RustDesk.exe"))
            Assert.True(WaitFor(Function() oForm.chkInstall.BackColor = Drawing.Color.LightGreen))
            Assert.True(oForm.cmdSetPassword.Enabled)
        End Using
        Using oForm As frmInstall = OpenInstall(Path.Combine(Root, "missing", "RustDesk.exe"))
            modProgram.Wait(2)
            Assert.False(oForm.chkInstall.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SetPasswordRunsRustDeskWithTheAskedPassword()
        Dim sRustDesk As String = InstalledStandIn("RustDesk.exe")
        Using oForm As frmInstall = OpenInstall(sRustDesk)
            Assert.True(WaitFor(Function() oForm.cmdSetPassword.Enabled))
            ' Closing the dialog without confirming must leave the program unrun, so its log stays
            ' empty and the step unchecked.
            WhenShown(Of frmPassword)(Sub(f) f.Close())
            oForm.cmdSetPassword.PerformClick()
            Assert.Equal("", LogOf(sRustDesk))
            Assert.False(oForm.chkSetPassword.Checked)

            WhenShown(Of frmPassword)(Sub(f)
                                          ' The password holds quotes and a space; the expected
                                          ' log line shows the form in which it must reach the
                                          ' command line.
                                          f.TextBox1.Text = "typed ""secret"""
                                          f.Button1.PerformClick()
                                      End Sub)
            oForm.cmdSetPassword.PerformClick()
            Assert.EndsWith(" --password ""typed ""secret""""" & vbCrLf, LogOf(sRustDesk))
            Assert.True(oForm.chkSetPassword.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticInstallGoesThroughTheStepsAndCloses()
        Dim sRustDesk As String = InstalledStandIn("RustDesk.exe")
        ' The preset App Paths value lets the install step find an installed program.
        Registry.SetValue(AppPathKey, "", sRustDesk)
        File.Delete(msDownloaded)
        WhenShown(Of frmPassword)(Sub(f)
                                      f.TextBox1.Text = "asked once"
                                      f.Button1.PerformClick()
                                  End Sub)
        Using oAdmin As New frmAdmin()
            oAdmin.Show()
            oAdmin.cmdRustDeskAuto.PerformClick()
            Assert.True(File.Exists(msDownloaded))
            Assert.True(File.Exists(Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "rustdesk,host=support.example,key=YOUR_SERVER_KEY.exe")))
            ' The password is asked for once but passed on three separate runs.
            Assert.Equal(3, Text.RegularExpressions.Regex.Matches(LogOf(sRustDesk), "--password ""asked once""").Count)
            Assert.Empty(Application.OpenForms.OfType(Of frmInstall))
        End Using
    End Sub
End Class
