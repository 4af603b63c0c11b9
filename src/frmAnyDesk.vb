''' <summary>
''' A form that finds, runs, downloads and installs AnyDesk, with a status label for feedback. Load
''' resolves the AnyDesk folder and executable into shared module-level variables, which Run and
''' Install then use. Download enables Install only after it gets a non-empty file. Install runs the
''' setup only when the process is elevated. Otherwise it relaunches this program elevated with an
''' INSTALL argument, and Load then starts the install straight away.
''' </summary>
Public Class frmAnyDesk
    ''' <summary>
    ''' Any file-level variables should be prefixed with the lowercase letter "m" (denoting module level) 
    ''' For the remaining letters of the variable name
    ''' use the same naming convention for regular variables:
    ''' Start the variable name with a lowercase letter,
    ''' then every following word is Uppercase each first letter (TitleCase) 
    ''' - How to define a private variable.
    ''' </summary>
    Private msModuleName As String = "frmAnyDesk"

    Private Sub frmAnyDesk_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetPathOfAnyDesk(msAnyDeskPath, msAnyDeskEXE)
        ' INSTALL is the argument that cmdInstall_Click passes when it relaunches this program
        ' elevated, so the new instance goes straight into the elevated install branch.
        If My.Application.CommandLineArgs.Contains("INSTALL") Then
            'relaunched elevated to install
            cmdInstall_Click(sender, e)
        End If
    End Sub

    Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click
        Try
            ' If the executable is not found, nothing is launched and no status message is shown.
            If System.IO.File.Exists(msAnyDeskEXE) Then
                Shell(msAnyDeskEXE, vbNormalFocus)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdRun_Click", ex.Message, Erl)
        End Try
    End Sub

    Private Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click
        Try
            Dim sURL As String
            Me.Cursor = Cursors.WaitCursor
            SetStatus("Downloading AnyDesk...")
            sURL = "https://downloads.example/zips/tools/anydesk/anydesk.exe"
            Dim sFile As String = ""
            ' Install is enabled only when the download reports success and the resulting file
            ' exists with a length above zero, so a failed or empty download leaves Install as it
            ' was.
            If DownloadMyFile(sURL, sFile, True) Then
                SetStatus("Download Complete.")
                If System.IO.File.Exists(sFile) Then
                    Dim oFileInfo As System.IO.FileInfo = New System.IO.FileInfo(sFile)
                    If oFileInfo.Length > 0 Then
                        cmdInstall.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdDownloadAndInstall_Click", ex.Message, Erl)
        Finally
            ' Runs on success and on exception, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the label was updated. Leaving cBackColor out means ButtonFace, so
    ''' SetStatus("Download Complete.") shows the normal background, while a failure passes
    ''' LightPink.
    ''' </summary>
    Public Function SetStatus(sText As String, Optional cBackColor As System.Drawing.Color = Nothing) As Boolean
        Dim bAns As Boolean = False
        Try
            lblStatus.Text = sText
            If cBackColor = Nothing Then
                lblStatus.BackColor = System.Drawing.SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If
            lblStatus.Invalidate()
            ' Forces an immediate repaint so the message appears before the slow download or
            ' install that follows on the same thread.
            Me.Refresh()
            bAns = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try
        Return bAns
    End Function
    Private Sub cmdInstall_Click(sender As Object, e As EventArgs) Handles cmdInstall.Click
        Try
            If IAmElevated() Then
                SetStatus("Installing AnyDesk...")
                RunThisElevated(msTargetForDownloadUpdateFile, "--install """ & ReadPathInRegistry() & """ --start-with-win --silent", False, True, True)
                ' Paths are resolved again after the install so the File.Exists check below sees
                ' the newly installed executable.
                GetPathOfAnyDesk(msAnyDeskPath, msAnyDeskEXE)
                ' The password is applied only when the password form returns True.
                If frmPassword.LoadTheForm(msPassword, Me) Then
                    SetThePassword()
                End If
                If System.IO.File.Exists(msAnyDeskEXE) Then
                    SetStatus("AnyDesk Installed.")
                Else
                    SetStatus("AnyDesk Not Installed.", System.Drawing.Color.LightPink)
                End If
            Else
                ' Not elevated: restart this executable elevated with INSTALL, which the new
                ' instance's Load handler detects.
                RunThisElevated(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe", "INSTALL", True, False, True)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdInstall_Click", ex.Message, Erl)
        End Try
    End Sub
End Class
