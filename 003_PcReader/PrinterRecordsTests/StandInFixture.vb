' Starts the WebStandIn (crm.example and ip.example on 127.0.0.1:443, through the hosts entries) for
' the tests and stops it afterwards. stubs/install.sh has started MariaDB and loaded the schema.
Public Class StandInFixture
    Implements IDisposable

    Private ReadOnly mStandIn As Process

    Public Sub New()
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebStandIn.exe") & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.RedirectStandardError = True
        mStandIn = Process.Start(start)
        ' It prints one line once it listens, then a line per request: read on so it never blocks.
        Dim firstLine = mStandIn.StandardOutput.ReadLineAsync()
        If Not firstLine.Wait(30000) OrElse firstLine.Result Is Nothing Then
            If Not mStandIn.HasExited Then mStandIn.Kill()
            Throw New InvalidOperationException("WebStandIn did not start: " & mStandIn.StandardError.ReadToEnd())
        End If
        Threading.Tasks.Task.Run(Function() mStandIn.StandardOutput.ReadToEnd())
        Threading.Tasks.Task.Run(Function() mStandIn.StandardError.ReadToEnd())
    End Sub

    ' Runs a query on the CRM database directly, as the stand-in's user.
    Public Function Query(sql As String, ParamArray values() As Object) As List(Of Object())
        Dim rows As New List(Of Object())
        Using connection As New MySqlConnection(WebStandIn.Crm.ConnectionString), command As New MySqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Using reader = command.ExecuteReader()
                Do While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                Loop
            End Using
        End Using
        Return rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mStandIn.HasExited Then mStandIn.Kill()
        mStandIn.WaitForExit(10000)
        mStandIn.Dispose()
    End Sub
End Class
