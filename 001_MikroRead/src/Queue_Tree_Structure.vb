Partial Module modMikrotik
    ''' <summary>
    ''' One queue tree row kept as text, so limits and times are passed to the router exactly as
    ''' written, with no numeric parsing.
    ''' </summary>
    Public Structure Queue_Tree_Structure
        Dim id As String
        Dim name As String
        Dim parent As String
        Dim packet_mark As String
        Dim limit_at As String
        Dim queue As String
        Dim priority As String
        Dim max_limit As String
        Dim burst_limit As String
        Dim burst_threshold As String
        Dim burst_time As String
        Dim bucket_size As String
        Dim comment As String

    End Structure
End Module
