Imports System.Management

''' <summary>
''' The computer's type, model and maker, read once from WMI (Win32_ComputerSystem) when created.
''' Each stays empty when WMI does not answer.
''' </summary>
Public Class SystemInfo_Class
    Private msModuleName As String = "SystemInfo_Class"

    Public ReadOnly Property SystemType As String = ""
    Public ReadOnly Property Model As String = ""
    Public ReadOnly Property Manufacturer As String = ""

    Public Sub New()
        Try
            Dim search As New ManagementObjectSearcher("SELECT SystemType, Model, Manufacturer FROM Win32_ComputerSystem")
            For Each info As ManagementObject In search.Get()
                SystemType = info("SystemType").ToString
                Model = info("Model").ToString
                Manufacturer = info("Manufacturer").ToString
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "New", ex.Message, Erl)
        End Try
    End Sub
End Class
