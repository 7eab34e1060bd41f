Partial Module modMikrotik


    ''' <summary>
    ''' Holds /tool/e-mail settings; it lacks an id field, so WriteToMikrotik needs UseIDField False
    ''' here.
    ''' </summary>
    Public Structure Email_Structure
        Dim address As String
        Dim port As String
        Dim start_tls As String
        Dim from As String
        Dim user As String
        Dim password As String
        Dim last_status As String
        Dim last_address As String
    End Structure
End Module
