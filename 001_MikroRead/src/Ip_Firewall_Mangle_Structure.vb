Partial Module modMikrotik
    ''' <summary>
    ''' One mangle rule; each field name maps to its API word by replacing underscores with hyphens.
    ''' </summary>
    Public Structure Ip_Firewall_Mangle_Structure
        Dim id As String
        Dim chain As String
        Dim action As String
        Dim comment As String
        Dim new_packet_mark As String
        Dim passthrough As String
        Dim protocol As String
        Dim src_port As String
        Dim dst_port As String

    End Structure
End Module
