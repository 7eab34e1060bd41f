Partial Module modMikrotik
    ''' <summary>
    ''' Serves both L2TP and PPTP client rows; oListToStructure fills it by matching this exact type
    ''' name.
    ''' </summary>
    Public Structure Interface_L2TP_Or_PPTP_Client
        Dim id As String
        Dim name As String
        Dim user As String
        Dim comment As String
        Dim connect_to As String
        Dim password As String
        Dim profile As String
    End Structure
End Module
