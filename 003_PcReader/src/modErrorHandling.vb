''' <summary>
''' The suite's logs, written beside the program: the error log, the program's own log and the
''' RALDANEX log. Each line starts with the date and time.
''' </summary>
Module modErrorHandling
    Public Enum LogDestination
        Program_Log
        RALDANEX_Log
    End Enum

    ''' <summary>
    ''' Appends one line to ErrorLog.txt: module, procedure, line number and message.
    ''' </summary>
    Public Sub WriteToErrorLog(sModule As String, sProcedure As String, sMessage As String, iLine As Integer)
        AppendToLog("ErrorLog.txt", sModule & "." & sProcedure & ", line " & iLine & ": " & sMessage)
    End Sub

    ''' <summary>
    ''' modREST's name for WriteToErrorLog.
    ''' </summary>
    Public Sub WriteToLog(sModule As String, sProcedure As String, sMessage As String, iLine As Integer)
        WriteToErrorLog(sModule, sProcedure, sMessage, iLine)
    End Sub

    ''' <summary>
    ''' Appends the text to the program's own log or to the RALDANEX log. The callers pass True
    ''' where a step starts, which puts a separator line before it.
    ''' </summary>
    Public Sub WriteToProgramLog(sText As String, bStartsStep As Boolean, Destination As LogDestination)
        Dim sFile As String = IIf(Destination = LogDestination.RALDANEX_Log, "RALDANEX_Log.txt", My.Application.Info.AssemblyName & "_Log.txt")
        If bStartsStep Then AppendToLog(sFile, New String("-"c, 40))
        AppendToLog(sFile, sText)
    End Sub

    Private Sub AppendToLog(sFileName As String, sText As String)
        Try
            IO.File.AppendAllText(IO.Path.Combine(My.Application.Info.DirectoryPath, sFileName), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & sText & vbCrLf)
        Catch
            ' A log that cannot be written must not stop the program.
        End Try
    End Sub
End Module
