Partial Module modMikrotik

    ''' <summary>
    ''' One interface row; id becomes ".id" when the structure is turned into parameters.
    ''' </summary>
    Public Structure Interface_Structure
        Dim id As String
        Dim name As String
        Dim type As String
        Dim disabled As String
        Dim comment As String

    End Structure

End Module
