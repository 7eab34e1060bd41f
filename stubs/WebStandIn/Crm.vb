' Stand-in for the CRM web service at https://crm.example/sugarcrm/rest/ that modREST calls:
' check.php answers "2"; bigget.php, insert.php and update.php run the posted sSelect on the local
' MariaDB (loaded with 003_PcReader/sql/schema.sql) and answer as modREST reads them.

Public Module Crm
    ' The local-only database user made by stubs/install.sh; UseAffectedRows: update.php counts the
    ' rows changed, not the rows matched.
    Public Const ConnectionString As String =
        "Server=/run/mysqld/mysqld.sock;Protocol=Unix;User ID=standin;Password=standin;UseAffectedRows=True"

    Public Function Answer(pathOnly As String, form As Dictionary(Of String, String)) As String
        Select Case pathOnly.ToLowerInvariant()
            Case "/sugarcrm/rest/check.php"
                Return "2"
            Case "/sugarcrm/rest/bigget.php"
                Return Run(form("sSelect"), AddressOf RowsAsText)
            Case "/sugarcrm/rest/insert.php"
                Return Run(form("sSelect"), Function(command)
                                                command.ExecuteNonQuery()
                                                Return command.LastInsertedId.ToString()
                                            End Function)
            Case "/sugarcrm/rest/update.php"
                Return Run(form("sSelect"), Function(command) command.ExecuteNonQuery().ToString())
        End Select
        Return Nothing
    End Function

    Private Function Run(sql As String, work As Func(Of MySqlCommand, String)) As String
        Using connection As New MySqlConnection(ConnectionString), command As New MySqlCommand(sql, connection)
            connection.Open()
            Return work(command)
        End Using
    End Function

    ' The first row the column names; rows joined by "^^%^", columns by "^%^%".
    Private Function RowsAsText(command As MySqlCommand) As String
        Dim rows As New List(Of String)
        Using reader As MySqlDataReader = command.ExecuteReader()
            Dim columns(reader.FieldCount - 1) As String
            For i As Integer = 0 To reader.FieldCount - 1
                columns(i) = reader.GetName(i)
            Next
            rows.Add(String.Join("^%^%", columns))
            Do While reader.Read()
                For i As Integer = 0 To reader.FieldCount - 1
                    Dim value As Object = reader.GetValue(i)
                    columns(i) = If(TypeOf value Is Date, CDate(value).ToString("yyyy-MM-dd HH:mm:ss"), value.ToString())
                Next
                rows.Add(String.Join("^%^%", columns))
            Loop
        End Using
        Return String.Join("^^%^", rows)
    End Function
End Module
