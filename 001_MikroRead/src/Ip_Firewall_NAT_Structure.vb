Partial Module modMikrotik
    ''' <summary>
    ''' One NAT rule as text fields; WriteToMikrotik turns each field that is not Nothing into a
    ''' name/value pair, for example to_ports becomes "to-ports", and an empty id leads to an add.
    ''' </summary>
    Public Structure Ip_Firewall_NAT_Structure
        Dim id As String
        Dim chain As String
        Dim action As String
        Dim comment As String
        Dim from_addresses As String
        Dim to_addresses As String
        Dim from_ports As String
        Dim to_ports As String
        Dim protocol As String
        Dim src_address As String
        Dim dst_address As String
        Dim src_address_list As String
        Dim dst_address_list As String
        Dim in_Interface_list As String
        Dim out_Interface_list As String
        Dim dst_port As String
        Dim src_port As String
        Dim log As String
        Dim log_prefix As String
    End Structure
End Module
