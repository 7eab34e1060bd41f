' Stands in for System.ServiceProcess (the service control manager) off Windows. The services and
' their states are the "name=State" lines of services.txt in the program's folder (copied there at
' build from stubs/System.ServiceProcess); Start turns a stopped service to Running in that file.
Imports System.IO

Public Enum ServiceControllerStatus
    Stopped = 1
    StartPending = 2
    StopPending = 3
    Running = 4
    ContinuePending = 5
    PausePending = 6
    Paused = 7
End Enum

Public Class ServiceController
    Implements IDisposable

    Private Shared ReadOnly msFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "services.txt")
    Public ReadOnly Property ServiceName As String

    Public Sub New(name As String)
        ServiceName = name
    End Sub

    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            Return CType([Enum].Parse(GetType(ServiceControllerStatus), StateLine(File.ReadAllLines(msFile)).Split("="c)(1).Trim), ServiceControllerStatus)
        End Get
    End Property

    Public Sub Start()
        Dim sLines As String() = File.ReadAllLines(msFile)
        Dim sLine As String = StateLine(sLines)
        If Status <> ServiceControllerStatus.Stopped Then Throw New InvalidOperationException("Cannot start service " & ServiceName & ": it is not stopped.")
        sLines(Array.IndexOf(sLines, sLine)) = sLine.Split("="c)(0) & "=Running"
        File.WriteAllLines(msFile, sLines)
    End Sub

    Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
        Dim dEnd As DateTime = Now.Add(timeout)
        Do Until Status = desiredStatus
            If Now > dEnd Then Throw New TimeoutException("Time out has expired and the operation has not been completed.")
            Threading.Thread.Sleep(250)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' The service's line; service names ignore case, as on Windows.
    ''' </summary>
    Private Function StateLine(sLines As String()) As String
        Dim sLine As String = sLines.FirstOrDefault(Function(s) Not s.StartsWith("#") AndAlso s.Split("="c)(0).Trim.Equals(ServiceName, StringComparison.OrdinalIgnoreCase))
        If sLine Is Nothing Then Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '.'.")
        Return sLine
    End Function
End Class
