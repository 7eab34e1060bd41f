Partial Module modMikrotik
    ''' <summary>
    ''' One DHCP network row; dns_server is sent to the router as "dns-server".
    ''' </summary>
    Public Structure Ip_DhcpServer_Network_Structure
        Dim id As String
        Dim address As String
        Dim gateway As String
        Dim dns_server As String

    End Structure
End Module
