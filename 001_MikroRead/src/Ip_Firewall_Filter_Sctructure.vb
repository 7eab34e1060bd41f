Partial Module modMikrotik
    ''' <summary>
    ''' One firewall filter rule, every value kept as text; StructureToStringArray sends only fields
    ''' that are not Nothing, so unset fields are left out of add and set commands.
    ''' </summary>
    Public Structure Ip_Firewall_Filter_Sctructure
        Dim id As String
        Dim disabled As String
        Dim comment As String
        Dim chain As String
        Dim action As String
        Dim protocol As String
        Dim src_address_list As String
        Dim src_address As String
        Dim dst_address As String
        Dim dst_port As String
        Dim log As String
        Dim log_prefix As String
        Dim in_interface As String
        Dim connection_state As String
        Dim connection_nat_state As String
        Dim in_interface_list As String
        Dim out_interface_list As String
        Dim ipsec_policy As String
    End Structure

End Module
