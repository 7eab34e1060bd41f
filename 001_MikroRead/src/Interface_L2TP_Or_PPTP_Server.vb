Partial Module modMikrotik
    ''' <summary>
    ''' Serves both server menus; oListToStructure copies only these four words into it.
    ''' </summary>
    Public Structure Interface_L2TP_Or_PPTP_Server
        Dim id As String
        Dim name As String
        Dim user As String
        Dim comment As String
    End Structure
End Module
