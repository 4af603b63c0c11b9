Imports System.Net

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test starts from: TEMP and Mono's registry in a scratch folder of this run, and the
''' stand-in download server reached as the proxy, so the code's URLs stay as they are.
''' </summary>
Public MustInherit Class Fixture
    Protected Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "DorraLin.Tests." & Process.GetCurrentProcess().Id)
    Protected Shared ReadOnly StandIn As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RemoteDesktop.exe")
    Protected Const AppPathKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\RustDesk.exe"
    Protected Const AnyDeskKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\AnyDesk"
    Private Shared moServer As Sockets.TcpListener

    Protected Sub New()
        Environment.SetEnvironmentVariable("TEMP", Directory.CreateDirectory(Path.Combine(Root, "temp")).FullName)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        If moServer Is Nothing Then moServer = DownloadServer.Start(0, StandIn, Environment.GetEnvironmentVariable("STANDIN_CERTIFICATE"))
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(moServer.LocalEndpoint, IPEndPoint).Port)
    End Sub

    ''' <summary>Copies the stand-in program to a new folder (its name holds a space) and returns the copy.</summary>
    Protected Shared Function InstalledStandIn(sName As String) As String
        Dim sFolder As String = Directory.CreateDirectory(Path.Combine(Root, Guid.NewGuid().ToString("N"), "Remote Desk")).FullName
        File.Copy(StandIn, Path.Combine(sFolder, sName))
        Return Path.Combine(sFolder, sName)
    End Function

    ''' <summary>Keeps the forms working until the condition holds or the seconds run out.</summary>
    Protected Shared Function WaitFor(oCondition As Func(Of Boolean), Optional iSeconds As Integer = 10) As Boolean
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        Do Until oCondition() OrElse oWatch.Elapsed.TotalSeconds > iSeconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return oCondition()
    End Function

    ''' <summary>Runs the action on the first form of type T that shows, such as a modal dialog.</summary>
    Protected Shared Sub WhenShown(Of T As Form)(oAction As Action(Of T))
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                    If oForm IsNot Nothing Then
                                        oTimer.Dispose()
                                        oAction(oForm)
                                    End If
                                End Sub
        oTimer.Start()
    End Sub

    Protected Shared Function LogOf(sProgram As String) As String
        Dim sLog As String = Path.ChangeExtension(sProgram, ".log")
        Return If(File.Exists(sLog), File.ReadAllText(sLog), "")
    End Function
End Class
