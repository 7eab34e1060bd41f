Partial Module modMikrotik

    ''' <summary>
    ''' One PPP profile row; StructureToStringArray turns each field that is not Nothing into a
    ''' hyphenated API name, so a field left unset is not sent to the router at all.
    ''' </summary>
    Public Structure PPP_Profile_Structure
        Dim id As String
        Dim name As String
        Dim change_tcp_mss As String
        Dim local_address As String
        Dim remote_address As String
        Dim bridge_learning As String
        Dim use_mpls As String
        Dim use_compression As String
        Dim use_encryption As String
        Dim only_one As String
        Dim hange_tcp_mss As String
        Dim use_upnp As String
        Dim address_list As String
        Dim on_up As String
        Dim on_down As String

    End Structure

End Module
