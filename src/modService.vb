' Manages a Windows service by name. ServiceControl installs or uninstalls the service by running
' sc.exe, and starts or stops it through a ServiceController that waits up to 30 seconds.
' Uninstall calls ServiceControl again to stop the service first, so deletion is attempted only
' after a confirmed stop. Two helpers read the status on the local machine, one as a Boolean and
' one as display text plus the raw status. Failures are caught and become a False or empty result
' instead of an exception.
Imports System.ServiceProcess

Module modService

    ''' <summary>
    ''' Passed to the error log so its entries name this module.
    ''' </summary>
    Private msModuleName As String = "modService"

    ''' <summary>
    ''' Values 0 to 4 follow the Windows service start type codes, from Boot through Disabled.
    ''' </summary>
    Public Enum ServiceStartMode_e
        Boot = 0
        System = 1
        Automatic = 2
        Manual = 3
        Disabled = 4
    End Enum

    Public Enum ServiceFunction_enum
        Start_e = 0
        Stop_e = 1
        Install_e = 2
        UnInstall_e = 3

    End Enum

    ''' <summary>
    ''' Returns True only when the requested action is confirmed: sc.exe output contains "SUCCES"
    ''' for install and uninstall, or the controller reports the target status for start and stop.
    ''' sMachineName affects only the ServiceController, while the sc.exe commands name no machine.
    ''' </summary>
    Public Function ServiceControl(ServiceName As String, MyFunction As modService.ServiceFunction_enum, CallingForm As Form,
                           Optional ByVal sMachineName As String = "", Optional ByVal sUserName As String = "",
                           Optional ByVal sPassword As String = "", Optional ByVal sDisplayName As String = "",
                           Optional ByVal sDescription As String = "") As Boolean
        ServiceControl = False
        Dim ServiceCtrller As ServiceProcess.ServiceController = Nothing
        Try
            ' This routine will perform various services on the Identity Manager Service Component
            ' Service names can be: IdmProv, IdmPushMe

            Dim sServiceStartupEXE As String = modProgram.DoubleQuoteMyPath(My.Application.Info.DirectoryPath & "\" & ServiceName & ".exe")
            Dim TimeoutTimeSpan As TimeSpan = TimeSpan.FromSeconds(30) ' 30 Second Timeout
            ' Creating the controller does not contact the service manager; that happens at the
            ' first Status read or control call.
            ServiceCtrller = New ServiceProcess.ServiceController(ServiceName)

            If sMachineName <> "" Then ServiceCtrller.MachineName = sMachineName

            Select Case MyFunction
                Case ServiceFunction_enum.Install_e
                    ' Builds, for example, create IdmProv binPath= "...\IdmProv.exe" DisplayName=
                    ' "My \"X\"" start= auto. An empty display name falls back to ServiceName, and
                    ' embedded quotes are escaped with a backslash.
                    Dim sCmd As String = " create " & ServiceName & " binPath= " & sServiceStartupEXE & " DisplayName= """ & IIf(sDisplayName = "", ServiceName, Replace(sDisplayName, """", "\""")) & """ start= auto"
                    Dim sSuccessIfSTatement As String = ""
                    ' The sc.exe output is read below from sSuccessIfSTatement to decide success.
                    If modProgram.RunMyProcessAndReturnText(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & "\sc.exe", sCmd, sSuccessIfSTatement, 216000L) = True Then
                        ' ToUpper makes the match case-insensitive, and "SUCCES" matches inside
                        ' "SUCCESS".
                        If sSuccessIfSTatement.ToUpper.Contains("SUCCES") = True Then
                            ' Add a description
                            Shell("sc.exe Description " & ServiceName & " """ & Replace(sDescription, """", "\""") & """", AppWinStyle.NormalFocus, True)
                            ' The log-on account changes only when both user name and password are
                            ' given; otherwise the service keeps the account that create gave it.
                            If sUserName = "" Or sPassword = "" Then
                                ' Not going to process log on as 
                            Else
                                ' Shell waits for sc.exe to exit, but its result is not checked,
                                ' so the return value rests only on the create step.
                                Shell("sc.exe config " & ServiceName & " obj= " & sUserName & " password= """ & Replace(sPassword, """", "\""") & """", AppWinStyle.Hide, True)

                                ' This is needed so we can run PowerShell Commands
                                PowerShellSetExecutionPolicy()

                                ' This gives the user the right to "Logon As Service"
                                AllowLogOnAsServiceText(sUserName)

                            End If
                            ' Reached only after create reported success.
                            ServiceControl = True
                        Else
                            ' The sc.exe output itself is logged as the error text.
                            modProgram.WriteToErrorLog(msModuleName, "ServiceControl", sSuccessIfSTatement, Erl)
                        End If
                    Else
                        modProgram.WriteToErrorLog(msModuleName, "ServiceControl", "Failed to run SC.EXE", Erl)
                    End If


                Case ServiceFunction_enum.Start_e
                    ' An already running service counts as success without sending a start
                    ' request.
                    If ServiceCtrller.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        ServiceControl = True
                    Else

                        ' If the service does not reach Running within 30 seconds, WaitForStatus
                        ' throws. The catch below logs it and the result stays False.
                        ServiceCtrller.Start()
                        ' This function waits the start timeout
                        ServiceCtrller.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeoutTimeSpan)

                    End If
                    ' Report our status
                    If ServiceCtrller.Status = ServiceProcess.ServiceControllerStatus.Running Then ServiceControl = True

                Case ServiceFunction_enum.Stop_e
                    ' Same pattern as Start_e: an already stopped service succeeds at once, and a
                    ' timeout throws into the catch.
                    If ServiceCtrller.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        ' already stopped
                        ServiceControl = True
                    Else
                        ServiceCtrller.Stop()
                        ' This function waits the stop timeout
                        ServiceCtrller.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeoutTimeSpan)

                        ' Report our status
                        If ServiceCtrller.Status = ServiceProcess.ServiceControllerStatus.Stopped Then ServiceControl = True

                    End If

                ' If the stop fails, no delete is attempted and the result stays False.
                Case ServiceFunction_enum.UnInstall_e
                    ' Make sure it is stopped
                    If ServiceControl(ServiceName, modService.ServiceFunction_enum.Stop_e, CallingForm) Then
                        Dim sSuccessIfSTatement As String = ""
                        ' The same "SUCCES" check on sc.exe output as install.
                        If modProgram.RunMyProcessAndReturnText(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & "\sc.exe", " delete " & ServiceName, sSuccessIfSTatement, 216000L) = True Then
                            If sSuccessIfSTatement.ToUpper.Contains("SUCCES") = True Then
                                ServiceControl = True
                            End If
                        End If
                    End If

            End Select
        Catch ex As Exception
            ' Any exception from any branch ends here with the result still False.
            WriteToErrorLog(msModuleName, "ServiceControl", ex.Message, Erl)
        Finally
            ' The controller is released even when a branch throws.
            If ServiceCtrller IsNot Nothing Then ServiceCtrller.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' An unknown service name makes the Status read throw; that is logged and the result is False.
    ''' </summary>
    Public Function ServiceIsRunning(ByVal sServiceName As String) As Boolean
        ServiceIsRunning = False
        Dim sc As New ServiceProcess.ServiceController
        Try
            sc.ServiceName = sServiceName
            ' "." targets the local machine.
            sc.MachineName = "."
            sc.Refresh()
            If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                ServiceIsRunning = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ServiceIsRunning", ex.Message, Erl)
        Finally
            sc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The status is also returned through oStatus. If the query throws, the text is empty and
    ''' oStatus keeps the caller's value.
    ''' </summary>
    Public Function ReturnServiceStatus(ByVal sServiceName As String, Optional ByRef oStatus As ServiceProcess.ServiceControllerStatus = Nothing) As String
        ReturnServiceStatus = ""
        Dim sc As New ServiceProcess.ServiceController
        Try
            sc.ServiceName = sServiceName
            sc.MachineName = "."
            sc.Refresh()
            oStatus = sc.Status
            Select Case sc.Status
                Case ServiceProcess.ServiceControllerStatus.ContinuePending
                    ReturnServiceStatus = "Continue Pending"
                Case ServiceProcess.ServiceControllerStatus.Paused
                    ReturnServiceStatus = "Paused"
                Case ServiceProcess.ServiceControllerStatus.PausePending
                    ReturnServiceStatus = "Pause Pending"
                Case ServiceProcess.ServiceControllerStatus.Running
                    ReturnServiceStatus = "Running"
                Case ServiceProcess.ServiceControllerStatus.StartPending
                    ReturnServiceStatus = "Start Pending"
                Case ServiceProcess.ServiceControllerStatus.Stopped
                    ReturnServiceStatus = "Stopped"
                Case ServiceProcess.ServiceControllerStatus.StopPending
                    ReturnServiceStatus = "Stop Pending"
                ' Any status outside the seven listed values yields "Error".
                Case Else
                    ReturnServiceStatus = "Error"
            End Select
        Catch ex As Exception
            ' Failures here go only to debug output, not to the error log.
            Debug.Print(ex.Message)
        Finally
            sc.Dispose()
        End Try
    End Function

End Module
