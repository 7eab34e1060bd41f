Partial Module modMikrotik
    ''' <summary>
    ''' One scheduler row; InsertOrUpdateSchedulerEntry adds it when id is Nothing and otherwise
    ''' sets it by id.
    ''' </summary>
    Public Structure Schedule_Structure
        Dim id As String
        Dim name As String
        Dim start_date As String
        Dim start_time As String
        Dim interval As String
        Dim on_event As String
        Dim run_count As String
        Dim disabled As String
        Dim comment As String
    End Structure

End Module
