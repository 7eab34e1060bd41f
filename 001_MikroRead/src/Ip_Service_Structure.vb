Partial Module modMikrotik

    ''' <summary>
    ''' One service row; UpdateIpServiceEntry sends only address and disabled, keyed by id.
    ''' </summary>
    Public Structure Ip_Service_Structure
        Dim id As String
        Dim name As String
        Dim address As String
        Dim disabled As String
    End Structure
End Module
