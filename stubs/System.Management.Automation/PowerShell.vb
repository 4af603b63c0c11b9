' Stand-in for Windows PowerShell's engine (System.Management.Automation), which is not served for
' .NET Framework 4.8 here: it hands the script, piped into the added commands, to pwsh (the dotnet
' tool PowerShell) and returns what pwsh prints, line by line.
Public Class PowerShell
    Implements IDisposable
    Private ReadOnly mCommands As New List(Of String)

    Public Shared Function Create() As PowerShell
        Return New PowerShell()
    End Function

    Public Function AddScript(sScript As String) As PowerShell
        mCommands.Add("& {" & vbLf & sScript & vbLf & "}")
        Return Me
    End Function

    Public Function AddCommand(sCommand As String) As PowerShell
        mCommands.Add(sCommand)
        Return Me
    End Function

    Public Function Invoke(Of T)() As ObjectModel.Collection(Of T)
        Dim sPipeline As String = String.Join(" | ", mCommands)
        Dim oStartInfo As New Diagnostics.ProcessStartInfo("pwsh", "-NoLogo -NoProfile -NonInteractive -EncodedCommand " & Convert.ToBase64String(Text.Encoding.Unicode.GetBytes(sPipeline)))
        oStartInfo.UseShellExecute = False
        oStartInfo.RedirectStandardOutput = True
        Dim oResults As New ObjectModel.Collection(Of T)
        Using oProcess As Diagnostics.Process = Diagnostics.Process.Start(oStartInfo)
            Dim sLine As String = oProcess.StandardOutput.ReadLine()
            Do Until sLine Is Nothing
                oResults.Add(CType(CObj(sLine), T))
                sLine = oProcess.StandardOutput.ReadLine()
            Loop
            oProcess.WaitForExit()
        End Using
        Return oResults
    End Function

    ''' <summary>Each Invoke's pwsh has ended and been released by then: nothing is left to release.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
