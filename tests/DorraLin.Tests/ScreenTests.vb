Imports Microsoft.Win32

''' <summary>
''' Covers the main window's location display, the screens it opens, and the password dialog's
''' confirm rules.
''' </summary>
Public Class ScreenTests
    Inherits Fixture

    <Fact>
    Public Sub MainWindowShowsRustDeskLocationAndOpensInstallScreens()
        Dim sRustDesk As String = InstalledStandIn("RustDesk.exe")
        ' A quoted registry value must show unquoted, in both the text box and gsRustDesk_Path.
        Registry.SetValue(AppPathKey, "", """" & sRustDesk & """")
        Using oAdmin As New frmAdmin()
            oAdmin.Show()
            Assert.Equal(sRustDesk, oAdmin.txtLocation.Text)
            Assert.Equal(sRustDesk, gsRustDesk_Path)

            oAdmin.cmdRustDesk.PerformClick()
            ' Single also asserts that exactly one frmInstall is open.
            Dim oInstall As frmInstall = Application.OpenForms.OfType(Of frmInstall).Single()
            Assert.True(oInstall.Visible)
            oInstall.Close()

            Dim bAnyDesk As Boolean = False
            WhenShown(Of frmAnyDesk)(Sub(f)
                                         ' Checks that frmAnyDesk was opened with the main window
                                         ' as its owner.
                                         bAnyDesk = f.Owner Is oAdmin
                                         f.Close()
                                     End Sub)
            oAdmin.cmdAnyDesk.PerformClick()
            Assert.True(bAnyDesk)
        End Using
    End Sub

    <Fact>
    Public Sub PasswordDialogConfirmsWithEnterAndNotWhenClosed()
        ' The KeyDown handler is private, so it is called through reflection to send Enter.
        Dim oKeyDown As Reflection.MethodInfo = GetType(frmPassword).GetMethod("TextBox1_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim sPassword As String = "old"
        Using oDialog As New frmPassword()
            WhenShown(Of frmPassword)(Sub(f)
                                          f.TextBox1.Text = "new secret"
                                          oKeyDown.Invoke(f, {f.TextBox1, New KeyEventArgs(Keys.Enter)})
                                      End Sub)
            ' Confirming returns True and writes the typed text back through sPassword.
            Assert.True(oDialog.LoadTheForm(sPassword, Nothing))
            Assert.Equal("new secret", sPassword)

            WhenShown(Of frmPassword)(Sub(f)
                                          f.TextBox1.Text = "not this"
                                          f.Close()
                                      End Sub)
            ' Closing the dialog returns False and leaves the caller's password as it was.
            Assert.False(oDialog.LoadTheForm(sPassword, Nothing))
            Assert.Equal("new secret", sPassword)
        End Using
    End Sub
End Class
