''' <summary>
''' Admin form that fills txtLocation with the RustDesk path looked up from the registry on load and
''' opens dialogs owned by this form; both RustDesk buttons call frmInstall.LoadTheForm, the plain
''' one passing False and the Auto one True.
''' </summary>
Public Class frmAdmin
    Private Sub frmAdmin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gsRustDesk_Path = AppPathFromRegistry("RustDesk.exe", "")
        txtLocation.Text = gsRustDesk_Path
    End Sub

    Private Sub cmdRustDesk_Click(sender As Object, e As EventArgs) Handles cmdRustDesk.Click
        frmInstall.LoadTheForm(False, Me)
    End Sub

    Private Sub cmdRustDeskAuto_Click(sender As Object, e As EventArgs) Handles cmdRustDeskAuto.Click
        frmInstall.LoadTheForm(True, Me)
    End Sub

    Private Sub cmdAnyDesk_Click(sender As Object, e As EventArgs) Handles cmdAnyDesk.Click
        frmAnyDesk.ShowDialog(Me)
    End Sub
End Class
