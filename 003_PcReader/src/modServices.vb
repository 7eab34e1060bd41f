Imports System.ServiceProcess

''' <summary>
''' Checks and starts Windows services through the service control manager.
''' </summary>
Module modServices
    Private msModuleName As String = "modServices"

    Public Enum ServiceFunction_enum
        Start_e
    End Enum

    ''' <summary>
    ''' False for a service that is not running or does not exist.
    ''' </summary>
    Public Function ServiceIsRunning(sServiceName As String) As Boolean
        ServiceIsRunning = False
        Try
            Using myService As New ServiceController(sServiceName)
                ServiceIsRunning = (myService.Status = ServiceControllerStatus.Running)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ServiceIsRunning", sServiceName & ": " & ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Starts the service, trying while the form's miServiceStartRetyCount lasts; each try uses
    ''' one and waits up to 10 seconds for the service to run. True once it runs. The further
    ''' strings are the caller's and are not used to start.
    ''' </summary>
    Public Function ServiceControl(sServiceName As String, ServiceFunction As ServiceFunction_enum, MyForm As frmPcReaderMain, ParamArray sNotUsed() As String) As Boolean
        ServiceControl = False
        Try
            Using myService As New ServiceController(sServiceName)
                Do While MyForm.miServiceStartRetyCount > 0
                    MyForm.miServiceStartRetyCount -= 1
                    MyForm.SetStatus("Starting " & sServiceName & "...", Color.Yellow)
                    Try
                        If myService.Status = ServiceControllerStatus.Stopped Then myService.Start()
                        myService.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(10))
                        Return True
                    Catch ex As Exception
                        WriteToErrorLog(msModuleName, "ServiceControl", sServiceName & ": " & ex.Message, Erl)
                    End Try
                Loop
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ServiceControl", sServiceName & ": " & ex.Message, Erl)
        End Try
    End Function
End Module
