Partial Module modMikrotik
    Public Structure Script_Structure
        Dim id As String
        Dim name As String
        Dim owner As String
        Dim policy As String
        Dim dont_require_permissions As String
        ''' <summary>
        ''' The only non-text field; StructureToStringArray always skips it, so it is never sent to
        ''' the router.
        ''' </summary>
        Dim run_count As Integer
        Dim source As String
        Dim Comment As String

    End Structure
End Module
