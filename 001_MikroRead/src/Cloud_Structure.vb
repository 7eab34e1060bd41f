Partial Module modMikrotik
    ''' <summary>
    ''' Holds /ip/cloud values as text; it has no id field, so WriteToMikrotik needs UseIDField
    ''' False.
    ''' </summary>
    Public Structure Cloud_Structure
        Dim ddns_enabled As String
        Dim ddns_update_interval As String
        Dim update_time As String
        Dim public_address As String
        Dim dns_name As String
        Dim status As String

    End Structure
End Module
