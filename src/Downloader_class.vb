Imports System.ComponentModel
Imports System.Net

''' <summary>
''' The whole download runs inside the constructor, which blocks while pumping messages, so the
''' caller regains control only after the download and any optional run have finished.
''' </summary>
Public Class Downloader_class
    Private msModuleName As String = "Downloader_class"
    Private WithEvents wc As New WebClient
    ''' <summary>
    ''' Late-bound, so whatever is passed must expose Visible and Value, as a ProgressBar does.
    ''' </summary>
    Private moProgressbar As Object
    ''' <summary>
    ''' Late-bound, so whatever is passed must expose Text, BackColor and Invalidate.
    ''' </summary>
    Private moStatusLabel As Object
    ''' <summary>
    ''' Set only by the completion handler when the download errored or was cancelled, and read once
    ''' the wait loop ends.
    ''' </summary>
    Private mbDownloadFailed As Boolean = False


    Private Sub Wait(WaitInSeconds As Integer)
        Try
            Dim sw As New Stopwatch
            sw.Start()

            ' Application.DoEvents keeps the form responsive and lets the WebClient progress and
            ' completion handlers run while the caller is blocked; zero or negative seconds
            ' returns at once.
            Do While sw.ElapsedMilliseconds < (WaitInSeconds * 1000)
                Application.DoEvents()
            Loop

            sw.Stop()

        Catch ex As Exception

        End Try
    End Sub

    Private Function SetStatus(ByVal sText As String, Optional ByVal cBackColor As Color = Nothing) As Boolean
        Dim bReturn As Boolean = False
        Try
            moStatusLabel.Text = sText
            If cBackColor = Nothing Then
                moStatusLabel.BackColor = SystemColors.Control
            Else
                moStatusLabel.BackColor = cBackColor
            End If
            moStatusLabel.Invalidate()
            ' Each status change therefore stays on screen for about a second before the caller
            ' continues.
            Wait(1)
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try
        Return bReturn
    End Function


    Public Sub New(ByVal sSourceURL As String, sTarget As String, ByRef oProgressBar As Object, ByRef oStatusLabel As Object, Optional ByVal DeleteTargetBefore As Boolean = True, Optional ByVal RunTargetAfter As Boolean = False, Optional ByVal WaitForRun As Boolean = False)

        Try
            moProgressbar = oProgressBar
            moStatusLabel = oStatusLabel

            If DeleteTargetBefore Then
                If IO.File.Exists(sTarget) Then
                    SetStatus("Deleting " & sTarget & "...", Color.Yellow)
                    IO.File.Delete(sTarget)
                End If

            End If


            SetStatus("Downloading...", Color.Yellow)


            Dim oURI As Uri = New Uri(sSourceURL)

            ' A failed HEAD probe, such as a 404 or an unreachable host, stops here before
            ' downloading, after the target may already have been deleted.
            If URLExists(sSourceURL) Then
10:             wc.DownloadFileAsync(oURI, sTarget)
            Else
                SetStatus("Cannot Reach URL.", Color.LightPink)
                Exit Sub
            End If


            ' Polls once a second until the WebClient is no longer busy.
            While wc IsNot Nothing And wc.IsBusy
11:             Wait(1)
            End While
            If mbDownloadFailed Then Exit Sub


12:
            If RunTargetAfter Then
                SetStatus("Running Download...", Color.Yellow)

                ' A path with a drive letter, such as C:\Temp\setup.exe, goes to RunMyProcess so
                ' WaitForRun applies; anything else goes to Process.Start without waiting.
                If sTarget.Contains(":\") = True Then
                    RunMyProcess(sTarget, "", WaitForRun, "")
                Else
                    Process.Start(sTarget)
                End If
            End If

            SetStatus("Download Done.")


        Catch ex As Exception
            ' Any exception, including a malformed URL rejected by New Uri, ends the sequence and
            ' is only logged.
            WriteToErrorLog(msModuleName, "New", ex.Message, Erl)
        Finally

        End Try

    End Sub



    ' Event to track the progress
    Private Sub wc_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles wc.DownloadProgressChanged
        Try
            ' Only 1 to 99 percent shows the bar: 45 sets Value to 45, while 0 or 100 hides it and
            ' resets it to 0.
            If e.ProgressPercentage > 0 And e.ProgressPercentage < 100 Then
                moProgressbar.Visible = True
                moProgressbar.Value = e.ProgressPercentage
            Else
                moProgressbar.Visible = False
                moProgressbar.Value = 0
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "wc_DownloadProgressChanged", ex.Message, Erl)
        End Try
    End Sub


    ' Event to complete the download
    Private Sub wc_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles wc.DownloadFileCompleted

        Try
            moProgressbar.Visible = False
            moProgressbar.Value = 0

            If e.Error IsNot Nothing OrElse e.Cancelled Then
                mbDownloadFailed = True
                SetStatus("Download Failed.", Color.LightPink)
            Else
                SetStatus("Download Complete.")
            End If

            Me.Finalize()

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "wc_DownloadFileCompleted", ex.Message, Erl)
        End Try
    End Sub

    Private Function URLExists(ByVal url As String) As Boolean
        ' Create runs outside the Try, so an unsupported scheme throws to the caller rather than
        ' returning False.
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "HEAD"
        Try
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                ' Compares the status name, so only 200 OK counts; GetResponse throws on most
                ' error codes, which the Catch turns into False.
                If response.StatusCode.ToString() = "OK" Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch
            Return False
        End Try

    End Function


End Class
