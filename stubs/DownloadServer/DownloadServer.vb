' Stand-in for the download servers support.example and downloads.example, which can't be reached
' here. It listens on loopback and is reached as the HTTP proxy (http_proxy), so the URLs in the
' code stay as they are. Like the real servers it serves over HTTPS only: a CONNECT opens a TLS
' tunnel with the given certificate (a .pfx without password, for those two names), and in it
' HEAD and GET of the two installer paths answer with the bytes of the given file; any other path,
' and any request outside a tunnel, gets 404.
' Usage: DownloadServer.exe <port> <file to serve> <certificate>
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates

Public Module DownloadServer
    Public ReadOnly InstallerPaths As String() = {"/zips/Tools/RustDesk/RustDesk_Install.exe", "/zips/tools/anydesk/anydesk.exe"}

    Sub Main(args As String())
        Start(CInt(args(0)), args(1), args(2))
        Console.WriteLine("Serving " & args(1) & " on 127.0.0.1:" & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on a background thread; port 0 takes a free port. Stop the listener to end.</summary>
    Public Function Start(iPort As Integer, sFile As String, sCertificate As String) As TcpListener
        Dim oCertificate As New X509Certificate2(sCertificate, "")
        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub() Serve(oListener, sFile, oCertificate))
        oThread.IsBackground = True
        oThread.Start()
        Return oListener
    End Function

    Private Sub Serve(oListener As TcpListener, sFile As String, oCertificate As X509Certificate2)
        Try
            Do
                Using oClient As TcpClient = oListener.AcceptTcpClient()
                    Try
                        Answer(oClient.GetStream(), sFile, oCertificate)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                End Using
            Loop
        Catch ex As Exception
            'the listener was stopped
        End Try
    End Sub

    ''' <summary>Answers one request; a CONNECT is answered in the TLS tunnel it opens (oCertificate is then Nothing).</summary>
    Private Sub Answer(oStream As Stream, sFile As String, oCertificate As X509Certificate2)
        'the client sends nothing past the head before it is answered, so the reader takes no more
        Dim oReader As New StreamReader(oStream)
        Dim asRequest As String() = oReader.ReadLine().Split(" "c)
        Do While oReader.ReadLine() <> ""
        Loop
        If asRequest(0) = "CONNECT" AndAlso oCertificate IsNot Nothing Then
            Write(oStream, "HTTP/1.0 200 Connection established" & vbCrLf & vbCrLf)
            Using oTunnel As New SslStream(oStream)
                oTunnel.AuthenticateAsServer(oCertificate)
                Answer(oTunnel, sFile, Nothing)
            End Using
            Return
        End If
        Dim sPath As String = New Uri(New Uri("http://localhost"), asRequest(1)).AbsolutePath
        Dim abBody As Byte() = {}
        Dim sStatus As String = "404 Not Found"
        If oCertificate Is Nothing AndAlso InstallerPaths.Contains(sPath) Then
            abBody = File.ReadAllBytes(sFile)
            sStatus = "200 OK"
        End If
        Write(oStream, "HTTP/1.0 " & sStatus & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & "Content-Length: " & abBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        If asRequest(0) = "GET" Then
            oStream.Write(abBody, 0, abBody.Length)
        End If
    End Sub

    Private Sub Write(oStream As Stream, sText As String)
        Dim abText As Byte() = Text.Encoding.ASCII.GetBytes(sText)
        oStream.Write(abText, 0, abText.Length)
    End Sub
End Module
