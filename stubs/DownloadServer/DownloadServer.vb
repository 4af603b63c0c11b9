' Stand-in for the download servers support.example and downloads.example, which can't be reached
' here. It listens on loopback and is reached as the HTTP proxy (http_proxy), so the URLs in the
' code stay as they are. HEAD and GET of the two installer paths answer with the bytes of the given
' file; any other path gets 404.
' Usage: DownloadServer.exe <port> <file to serve>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Module DownloadServer
    Public ReadOnly InstallerPaths As String() = {"/zips/Tools/RustDesk/RustDesk_Install.exe", "/zips/tools/anydesk/anydesk.exe"}

    Sub Main(args As String())
        Start(CInt(args(0)), args(1))
        Console.WriteLine("Serving " & args(1) & " on 127.0.0.1:" & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on a background thread; port 0 takes a free port. Stop the listener to end.</summary>
    Public Function Start(iPort As Integer, sFile As String) As TcpListener
        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub() Serve(oListener, sFile))
        oThread.IsBackground = True
        oThread.Start()
        Return oListener
    End Function

    Private Sub Serve(oListener As TcpListener, sFile As String)
        Try
            Do
                Using oClient As TcpClient = oListener.AcceptTcpClient()
                    Try
                        Answer(oClient.GetStream(), sFile)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                End Using
            Loop
        Catch ex As Exception
            'the listener was stopped
        End Try
    End Sub

    Private Sub Answer(oStream As NetworkStream, sFile As String)
        Dim oReader As New StreamReader(oStream)
        Dim asRequest As String() = oReader.ReadLine().Split(" "c)
        Do While oReader.ReadLine() <> ""
        Loop
        Dim sPath As String = New Uri(New Uri("http://localhost"), asRequest(1)).AbsolutePath
        Dim abBody As Byte() = {}
        Dim sStatus As String = "404 Not Found"
        If InstallerPaths.Contains(sPath) Then
            abBody = File.ReadAllBytes(sFile)
            sStatus = "200 OK"
        End If
        Dim abHead As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & sStatus & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & "Content-Length: " & abBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        oStream.Write(abHead, 0, abHead.Length)
        If asRequest(0) = "GET" Then
            oStream.Write(abBody, 0, abBody.Length)
        End If
    End Sub
End Module
