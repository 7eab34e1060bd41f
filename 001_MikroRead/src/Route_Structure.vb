Partial Module modMikrotik
    ''' <summary>
    ''' One route row; pref_src and dst_address are sent hyphenated to the router.
    ''' </summary>
    Public Structure Route_Structure
        Dim id As String
        Dim dst_address As String
        Dim pref_src As String
        Dim gateway As String
        Dim distance As String

    End Structure
End Module
