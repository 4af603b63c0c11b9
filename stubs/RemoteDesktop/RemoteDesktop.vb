' Stand-in for the remote-desktop programs AnyDesk and RustDesk and their installers, which can't be
' had here. It carries a file version, appends its command line (and, with --set-password, what it
' reads from standard input) to a log file beside itself, and:
'   --install <folder>   copies itself to <folder>\AnyDesk.exe and records the folder as AnyDesk's
'                        InstallLocation, as AnyDesk's installer does;
'   --silent-install     copies itself to a RustDesk folder beside itself as RustDesk.exe and records
'                        that file under App Paths\RustDesk.exe, as RustDesk's installer does.
Imports System.IO

Module RemoteDesktop
    Sub Main(args As String())
        Dim sExe As String = Reflection.Assembly.GetExecutingAssembly().Location
        Dim sLine As String = Format(Now(), "yyyy/MM/dd HH:mm:ss") & " " & sExe
        For Each sArg In args
            sLine &= " " & If(sArg.Contains(" "), """" & sArg & """", sArg)
        Next
        If args.Contains("--set-password") Then
            sLine &= vbCrLf & "input: " & Console.In.ReadToEnd()
        End If
        File.AppendAllText(Path.ChangeExtension(sExe, ".log"), sLine & vbCrLf)

        Dim iInstall As Integer = Array.IndexOf(args, "--install")
        If iInstall >= 0 AndAlso iInstall + 1 < args.Length Then
            Dim sFolder As String = args(iInstall + 1)
            Directory.CreateDirectory(sFolder)
            File.Copy(sExe, Path.Combine(sFolder, "AnyDesk.exe"), True)
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\AnyDesk", "InstallLocation", sFolder)
        ElseIf args.Contains("--silent-install") Then
            Dim sFolder As String = Path.Combine(Path.GetDirectoryName(sExe), "RustDesk")
            Directory.CreateDirectory(sFolder)
            File.Copy(sExe, Path.Combine(sFolder, "RustDesk.exe"), True)
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\RustDesk.exe", "", Path.Combine(sFolder, "RustDesk.exe"))
        End If
    End Sub
End Module
