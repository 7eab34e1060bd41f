Partial Module modMikrotik

    ''' <summary>
    ''' One PPP secret row; oListToStructure fills every field here from the matching hyphenated
    ''' response word.
    ''' </summary>
    Public Structure PPP_Secret_Structure
        Dim id As String
        Dim name As String
        Dim service As String
        Dim password As String
        Dim profile As String
        Dim local_address As String
        Dim remote_address As String
        Dim routes As String
    End Structure
End Module
