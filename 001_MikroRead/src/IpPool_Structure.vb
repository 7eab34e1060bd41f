Partial Module modMikrotik

    ''' <summary>
    ''' One pool row; an empty or unset id makes WriteToMikrotik add instead of set.
    ''' </summary>
    Public Structure IpPool_Structure
        Dim id As String
        Dim name As String
        Dim ranges As String
        Dim comment As String
    End Structure

End Module
