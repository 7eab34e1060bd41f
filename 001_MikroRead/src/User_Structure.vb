Partial Module modMikrotik

    ''' <summary>
    ''' One user row; the set command sends group and password but not name.
    ''' </summary>
    Public Structure User_Structure
        Dim id As String
        Dim name As String
        Dim group As String
        Dim password As String

    End Structure
End Module
