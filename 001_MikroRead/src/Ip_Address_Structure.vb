Partial Module modMikrotik

    Public Structure Ip_Address_Structure
        Dim id As String
        Dim address As String
        Dim network As String
        Dim comment As String
        ''' <summary>
        ''' The "_æ" suffix is stripped when the field becomes a parameter, so it is sent as
        ''' "interface".
        ''' </summary>
        Dim Interface_æ As String
        Dim actual_Interface As String
    End Structure
End Module
