''' <summary>
''' Walks a RustDesk install through a fixed sequence of steps. First it downloads the installer to
''' the Downloads folder and copies it under a fixed name into TEMP. It then runs that copy with
''' --silent-install through an elevated batch file, and finally sets a password through the
''' installed RustDesk executable. TimerRefresh polls the files and the registry, turning each
''' step's checkbox light green and enabling the next button once that step's result exists. Each
''' step method disables the timer while it runs and re-enables it in Finally, and LoadTheForm in
''' auto mode runs the steps in order, waiting on those green flags.
''' </summary>
Public Class frmInstall
    Private msModuleName As String = "frmInstall"
    ''' <summary>
    ''' Both paths are computed once, when the form is created. Download, copy, install and the
    ''' timer checks all use these two fields, so changing either one moves every step.
    ''' </summary>
    Private sTargetForDownloadUpdateFile As String = GetDownloadsFolder() & "\RustDesk_Install.exe"
    Private sRenamedInstallPath As String = Environment.GetEnvironmentVariable("TEMP") & "\rustdesk,host=support.example,key=YOUR_SERVER_KEY.exe"
    ''' <summary>
    ''' An empty value means the password has not been asked for yet. Once frmPassword fills it,
    ''' later SetPassword calls reuse it without prompting again.
    ''' </summary>
    Private msRustDeskPassword As String = ""
    Public Function SetStatus(ByVal sText As String, Optional ByVal cBackColor As System.Drawing.Color = Nothing) As Boolean
        SetStatus = False
        Try
            lblStatus.Text = sText

            ' Color is a structure, so an omitted argument arrives as the empty default Color,
            ' which equals Nothing and selects the ButtonFace colour.
            If cBackColor = Nothing Then
                lblStatus.BackColor = System.Drawing.SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If

            lblStatus.Invalidate()
            ' The steps run synchronously on the UI thread, so the form is repainted here to show
            ' the new status before the step continues.
            Me.Refresh()

            Return True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try
    End Function
    ''' <summary>
    ''' Only the visuals and enabled states are reset here. The next timer tick turns a box green
    ''' again if its file still exists.
    ''' </summary>
    Private Sub ClearTheForm()
        'reset the form
        chkDownload.Checked = False
        chkDownload.BackColor = SystemColors.Control

        chkInstall.Checked = False
        chkInstall.BackColor = SystemColors.Control
        cmdInstall.Enabled = False

        chkSetPassword.Checked = False
        chkSetPassword.BackColor = SystemColors.Control
        chkSetPassword.Enabled = False

        chkPrepareInstall.Checked = False
        chkPrepareInstall.BackColor = SystemColors.Control
        chkPrepareInstall.Enabled = False
    End Sub
    Private Sub frmInstall_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Function LoadTheForm(ByRef bAuto As Boolean, ByRef CallingForm As Form) As Boolean
        LoadTheForm = False

        Try
            'position the form relative to the calling form
            Me.Show()
            Me.TopMost = True
            ' This centres the form vertically over the caller. For a caller at Top 100 and Height
            ' 600 with this form 200 high: 100 + (600+200)/2 - 200 = 300, which equals 100 +
            ' (600-200)/2.
            Me.Top = CallingForm.Top + (CallingForm.Height + Me.Height) / 2 - Me.Height
            ' This centres the form horizontally in the same way: CallingForm.Left + (W - w)/2.
            Me.Left = CallingForm.Left + (CallingForm.Width / 2 + Me.Width / 2) - Me.Width

            'clean the form
            ClearTheForm()

            'do we want to run this autonomously
            If bAuto Then
                Me.PictureBoxWait.Visible = True

                If DownloadAndInstallRustDesk() Then
                    ' Each wait gives up after about 30 seconds. The sequence then carries on to
                    ' the next step whether or not the checkbox turned green.
                    Call WaitForGreen(chkDownload, 30)

                    'Prepare install
                    PrepareInstall()
                    Call WaitForGreen(chkPrepareInstall, 30)

                    'Install
                    InstallNow2()
                    Call WaitForGreen(chkInstall, 30)

                    'Set Password
                    Call SetPassword()
                    ' Only the first of these three calls can prompt, because the password is
                    ' cached after that. The later calls repeat the command-line password set
                    ' after 3-second pauses.
                    Wait(3)
                    Call SetPassword()
                    Wait(3)
                    Call SetPassword()

                    'close and finish
                    Me.Close()
                End If

                Me.PictureBoxWait.Visible = False
            End If

            Return True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl)
        End Try
    End Function
    ''' <summary>
    ''' This loop checks once per call to Wait(1), at most iDelay times. Only the Check methods set
    ''' LightGreen, so the loop ends early only after a timer tick has marked the step done.
    ''' </summary>
    Private Sub WaitForGreen(ByRef MyCheck As CheckBox, Optional iDelay As Integer = 30)
        Try
            For i = 1 To iDelay
                If MyCheck.BackColor = Color.LightGreen Then
                    Exit For
                End If
                Call Wait(1)
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WaitForGreen", ex.Message, Erl)
        End Try
    End Sub

    Private Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click
        Try
            If DownloadAndInstallRustDesk() Then
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdDownload_Click", ex.Message, Erl)
        Finally
            MouseGo(Me)
        End Try
    End Sub
    ''' <summary>
    ''' This returns True as soon as the Downloader_class constructor returns. Completion of the
    ''' file is judged separately, by CheckDownloadedFile turning chkDownload green.
    ''' </summary>
    Private Function DownloadAndInstallRustDesk() As Boolean
        DownloadAndInstallRustDesk = False
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim sRemoteFileToDownload As String = "https://support.example/zips/Tools/RustDesk/RustDesk_Install.exe"

            'Go get the file
            Dim ProgramDownload As Downloader_class = New Downloader_class(sRemoteFileToDownload, sTargetForDownloadUpdateFile, ProgressBar1, lblStatus, True, False, False)
            ProgramDownload = Nothing

            Return True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DownloadAndInstallRustDesk", ex.Message, Erl)
        End Try
    End Function
    Private Sub PrepareInstall()
        Try
            TimerRefresh.Enabled = False
            SetStatus("Preparing...", Color.Yellow)

            ' The True argument overwrites any earlier copy. If the download is absent, Copy
            ' throws, the error is logged, and Finally still restarts the timer.
            IO.File.Copy(sTargetForDownloadUpdateFile, sRenamedInstallPath, True)

            SetStatus("Done")
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdPrepareInstall_Click", ex.Message, Erl)
        Finally
            MouseGo(Me)
            TimerRefresh.Enabled = True
        End Try
    End Sub
    Private Sub InstallNow2()
        Try
            TimerRefresh.Enabled = False

            Dim sFullBatchFileName As String = Environment.GetEnvironmentVariable("TEMP") & "\InstallRustDesk.bat"
            ' Quoting the path keeps a TEMP folder that contains spaces as a single command in the
            ' batch file.
            Dim sCodeToUse As String = """" & sRenamedInstallPath & """"

            Dim s As String = ""
            s &= "@echo off" & vbCrLf
            s &= sCodeToUse & " --silent-install" & vbCrLf

            ' The installer runs only if the batch file was written successfully. A write failure
            ' skips the install silently.
            If WriteTextToFile(s, sFullBatchFileName) Then
                'run the batch file
                Wait(5)
                RunThisElevated(sFullBatchFileName, "", False, False, True)

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InstallNow2", ex.Message, Erl)
        Finally
            MouseGo(Me)
            TimerRefresh.Enabled = True
        End Try
    End Sub
    Private Sub SetPassword()
        Try
            TimerRefresh.Enabled = False
            ' If the prompt leaves the password empty, the next line runs nothing and the checkbox
            ' stays unchanged.
            If msRustDeskPassword = "" Then frmPassword.LoadTheForm(msRustDeskPassword, Me)
            ' Embedded double quotes are escaped as \" so the password stays one quoted argument.
            ' For example, ab"c is passed as "ab\"c". The box is marked green only when
            ' RunMyProcess reports success.
            If msRustDeskPassword <> "" AndAlso RunMyProcess(gsRustDesk_Path, "--password """ & Replace(msRustDeskPassword, """", "\""") & """", True, "") Then
                chkSetPassword.Checked = True
                chkSetPassword.BackColor = Color.LightGreen
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetPassword", ex.Message, Erl)
        Finally
            MouseGo(Me)
            TimerRefresh.Enabled = True
        End Try
    End Sub
    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        'every so often
        Try
            ' The timer is disabled during the tick so that a slow check cannot overlap the next
            ' tick.
            TimerRefresh.Enabled = False

            'check if we downloaded the install file(s)
            Call CheckDownloadedFile()

            'Check if renamed
            Call CheckRenamedInstall()

            'check if we are installed
            Call CheckInstalled()

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerRefresh_Tick", ex.Message, Erl)
        Finally
            TimerRefresh.Enabled = True
        End Try
    End Sub
    Private Function CheckDownloadedFile() As Boolean
        'check if we downloaded the file already
        CheckDownloadedFile = False

        Try
            ' The box is unchecked on every tick and rechecked only if the file is still there.
            ' Its back colour is not reset here.
            chkDownload.Checked = False

            If IO.File.Exists(sTargetForDownloadUpdateFile) Then
                'get the version of this file
                Dim sVersion As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(sTargetForDownloadUpdateFile).FileVersion.ToString

                CheckDownloadedFile = True
                chkDownload.Checked = True
                chkDownload.BackColor = Color.LightGreen

                ' Finding the download is what enables the Prepare button.
                cmdPrepareInstall.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Function
    Private Function CheckRenamedInstall() As Boolean
        'check if we renamed the file

        CheckRenamedInstall = False
        Try
            chkPrepareInstall.Checked = False

            If IO.File.Exists(sRenamedInstallPath) Then
                'get the version of this file
                Dim sVersion As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(sRenamedInstallPath).FileVersion.ToString

                CheckRenamedInstall = True
                chkPrepareInstall.Checked = True
                chkPrepareInstall.BackColor = Color.LightGreen

                ' Finding the renamed copy is what enables the Install button.
                cmdInstall.Enabled = True
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "CheckRenamedInstall", ex.Message, Erl)
        End Try
    End Function
    Private Function CheckInstalled() As Boolean
        'check if the RustDesk path points to an installed RustDesk
        CheckInstalled = False

        Try
            ' The shared gsRustDesk_Path is refreshed on every tick. SetPassword and InstallNow
            ' use whatever value this lookup produced most recently.
            gsRustDesk_Path = AppPathFromRegistry("RustDesk.exe", "")
            If IO.File.Exists(gsRustDesk_Path) Then
                'get the version of this file
                Dim sVersion As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(gsRustDesk_Path).FileVersion.ToString

                CheckInstalled = True
                chkInstall.Checked = True
                chkInstall.BackColor = Color.LightGreen

                ' Finding the installed executable is what enables the Set Password button.
                cmdSetPassword.Enabled = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "CheckInstalled", ex.Message, Erl)
        End Try
    End Function
    Private Sub InstallNow()
        'get latest RustDesk

        Try
            ' Nothing happens unless the process is already elevated. In that case the timer is
            ' left as it was and the Finally block still shows "Done".
            If IAmElevated() Then
                Me.PictureBoxWait.Visible = True
                TimerRefresh.Enabled = False
                Dim bGood As Boolean = False
                Dim bUseIt As Boolean = False

                'see if we want to use the current file that is downloaded
                If IO.File.Exists(sTargetForDownloadUpdateFile) Then
                    If MsgBox("Do you want to use the RustDesk_Install already downloaded?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        bUseIt = True
                    End If
                End If

                'get the downloaded file if wanted
                If bUseIt Then
                    bGood = True
                Else
                End If

                ' bGood becomes True only when the user agrees to reuse the existing download.
                ' Otherwise none of the install steps run.
                If bGood Then
                    'Install
                    SetStatus("Installing...", Color.Yellow)

                    'make the downloaded file easier to deal with
                    IO.File.Copy(sTargetForDownloadUpdateFile, sRenamedInstallPath, True)

                    ' Unlike InstallNow2, this runs the renamed installer directly with elevation,
                    ' without a batch file.
                    RunThisElevated(sRenamedInstallPath, "--silent-install", False, True, True)

                    ' The registry is queried again right after the installer returns. Password
                    ' setup and launch happen only if RustDesk is now found on disk.
                    gsRustDesk_Path = AppPathFromRegistry("RustDesk.exe", "")
                    If IO.File.Exists(gsRustDesk_Path) Then
                        'set the password
                        SetStatus("Setting Up...", Color.Yellow)
                        Call SetPassword()

                        Wait(2)

                        'then run it
                        RunMyProcess(gsRustDesk_Path, "", True, "")
                    End If
                End If

            Else
            End If

            ' The timer is restored here rather than in Finally, so an exception above leaves it
            ' stopped.
            TimerRefresh.Enabled = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InstallNow", ex.Message, Erl)
        Finally
            ' "Done" is shown even after an error or an early exit.
            SetStatus("Done")
            Me.PictureBoxWait.Visible = False
        End Try
    End Sub

    Private Sub cmdPrepareInstall_Click(sender As Object, e As EventArgs) Handles cmdPrepareInstall.Click
        ' The timer enables this button only after the download exists.
        Call PrepareInstall()
    End Sub

    Private Sub cmdInstall_Click(sender As Object, e As EventArgs) Handles cmdInstall.Click
        ' The timer enables this button only after the renamed copy exists.
        Call InstallNow2()
    End Sub

    Private Sub cmdSetPassword_Click(sender As Object, e As EventArgs) Handles cmdSetPassword.Click
        ' The timer enables this button only after RustDesk is found installed.
        Call SetPassword()
    End Sub
End Class
