Partial Module modMikrotik
    ''' <summary>
    ''' Settings of the single L2TP server entry, one text field per API word; underscores in field
    ''' names become hyphens when sent, and with no id field WriteToMikrotik needs UseIDField False.
    ''' </summary>
    Public Structure Interface_L2tp_Server_Server_Structure
        Dim enabled As String
        Dim max_mtu As String
        Dim max_mru As String
        Dim mrru As String
        Dim authentication As String
        Dim keepalive_timeout As String
        Dim max_sessions As String
        Dim default_profile As String
        Dim use_ipsec As String
        Dim ipsec_secret As String
        Dim caller_id_type As String
        Dim one_session_per_host As String
        Dim allow_fast_path As String
    End Structure
End Module
