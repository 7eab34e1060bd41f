Partial Module modMikrotik

    Public Structure System_Clock_Structure
        Dim time As String
        ''' <summary>
        ''' Sent as "date" once the "_æ" suffix is stripped; with no id field, WriteToMikrotik needs
        ''' UseIDField False.
        ''' </summary>
        Dim Date_æ As String
        Dim time_zone_autodetect As String
        Dim time_zone_name As String
        Dim gmt_offset As String
        Dim dst_active As String

    End Structure
End Module
