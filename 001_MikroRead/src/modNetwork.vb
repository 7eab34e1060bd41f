Imports System.Net

''' <summary>
''' This machine's network addresses, shared by MikroRead and PcReader.
''' </summary>
Module modNetwork
    Private msModuleName As String = "modNetwork"

    Public Function GetIPv4Addresses() As String
        Dim st As String = ""
        Try
            Dim iCount As Integer = 0
            ' Get the Host Name  
            Dim strHostName As String = Net.Dns.GetHostName()

            ' Get the Local IP Address Information  
            Dim iphe As IPHostEntry = Net.Dns.GetHostEntry(strHostName)

            ' Enumerate IP Address list and display only IPv4 addresses  
            For Each hostaddress As Net.IPAddress In iphe.AddressList
                ' Only IPv4 addresses are kept. IPv6 entries are skipped.
                If hostaddress.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    If iCount = 0 Then
                        st = hostaddress.ToString
                    Else
                        st = st & ", " & hostaddress.ToString
                    End If
                    iCount += 1
                End If
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetIPv4Addresses", ex.Message, Erl)
        End Try

        Return st
    End Function
End Module
