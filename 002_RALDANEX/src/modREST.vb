Imports System.Text.RegularExpressions

''' <summary>
''' Runs SQL and HTTP calls against a remote web service and turns the replies into text or
''' DataTables. SQL text goes as the form field "sSelect" to PHP endpoints under gsWebServicePath.
''' Replies come back either as delimited text (rows split by "^^%^", fields by "^%^%", first row
''' naming the columns) or as JSON records read with regular expressions. Every network method first
''' sets process-wide ServicePointManager options, including a certificate check that passes only
''' when there are no SSL policy errors. Failures are logged and swallowed, so callers get "" or an
''' empty table. RESTCheck keeps a retry budget in iCheck that persists between calls.
''' </summary>
Module modREST
    Private msModuleName As String = "modREST"
    ''' <summary>
    ''' Endpoint file names are appended directly to this base URL, so it must end with "/".
    ''' </summary>
    Public gsWebServicePath As String = "https://crm.example/monitorme/rest/"
    ''' <summary>
    ''' Retry budget for RESTCheck, shared by all its calls; it starts at 10 and is reset to 5 after
    ''' a success or when it runs out.
    ''' </summary>
    Private iCheck As Integer = 10
    ' A JSON record, and one "name":value pair in it: commas and brackets inside quoted text stay
    ' in their value.
    Private Const JsonRecordPattern As String = "\{(?:""(?:[^""\\]|\\.)*""|[^{}""])*\}"
    ''' <summary>
    ''' An unquoted value such as a number, true or null runs up to the next comma or closing brace,
    ''' including any trailing whitespace.
    ''' </summary>
    Private Const JsonPairPattern As String = """(?:[^""\\]|\\.)*""\s*:\s*(?:""(?:[^""\\]|\\.)*""|[^,}]*)"

    ''' <summary>
    ''' Only Version is mapped, to "get.php"; any other value returns "".
    ''' </summary>
    Private Function ModuleFileName(MyModule As RestModule_enum) As String
        Dim sRet As String = ""
        Try


            Select Case MyModule
                Case RestModule_enum.Version
                    sRet = "get.php"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ModuleFileName", ex.Message, Erl())
        End Try
        Return sRet
    End Function
    ''' <summary>
    ''' Writes only the data rows, with no header row, so the result is not in the layout
    ''' TextToDataTable reads. Example: rows {a,b} and {c,d} give "a^%^%b^^%^c^%^%d". A table with
    ''' no rows gives "".
    ''' </summary>
    Public Function DataTableToText(ByRef dt As DataTable) As String
        Dim sRet As String = ""

        Try
            If dt.Rows.Count > 0 Then
                Dim sText As String = ""
                For i As Integer = 0 To dt.Rows.Count - 1
                    For j As Integer = 0 To dt.Columns.Count - 1
                        sText += dt.Rows(i).Item(j).ToString & "^%^%"
                    Next
                    ' Removes the trailing 4-character field separator. With rows but no columns
                    ' the length would go negative; that exception is logged and "" is returned.
                    sText = sText.Substring(0, Len(sText) - 4)
                    sText += "^^%^"
                Next
                ' Removes the final 4-character row separator, so the text neither ends nor begins
                ' with an empty row.
                sText = sText.Substring(0, Len(sText) - 4)
                sRet = sText
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DataTableToText", ex.Message, Erl())
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' Posts the SQL to bigget.php, decodes the reply as UTF-8 and parses it with TextToDataTable.
    ''' On any failure the empty table created above is returned.
    ''' </summary>
    Public Function RESTBigGet(ByVal sSQL As String) As DataTable
        Dim sRet As String = ""
        Dim dt As New DataTable

        Try

            Dim sUrlCheck As String = gsWebServicePath & "bigget.php"

            Using webClient As New Net.WebClient
                ' These ServicePointManager settings are static, so they affect every later
                ' request in the process, not only this WebClient.
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim values As New Collections.Specialized.NameValueCollection From {
                    {"sSelect", sSQL}
                }
                Dim response = webClient.UploadValues(sUrlCheck, "POST", values)
                sRet = (New Text.UTF8Encoding).GetString(response)
                dt = TextToDataTable(sRet)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTBigGet", ex.Message, Erl())
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Taking Object parameters lets this method bind to the certificate validation callback
    ''' through relaxed delegate conversion. The optional parameters are never read. It returns True
    ''' only when sslPolicyErrors is None.
    ''' </summary>
    Public Function ValidateRemoteCertificate(sender As Object, certificate As Object, chain As Object, sslPolicyErrors As Object, Optional Object1 As Object = Nothing, Optional Object2 As Object = Nothing, Optional Object3 As Object = Nothing, Optional Object4 As Object = Nothing, Optional Object5 As Object = Nothing, Optional Object6 As Object = Nothing) As Boolean
        Return CType(sslPolicyErrors, Net.Security.SslPolicyErrors) = Net.Security.SslPolicyErrors.None
    End Function


    ''' <summary>
    ''' Sends a GET to check.php and treats the exact reply "2" as success. Any other reply or
    ''' exception costs one unit of iCheck and makes a recursive retry. From a fresh start (iCheck =
    ''' 10), ten failing attempts run: the tenth takes iCheck from 1 to 0, resets it to 5 and
    ''' returns False. A later call then gets only five attempts.
    ''' </summary>
    Public Function RESTCheck(Optional WebSeriveURL As String = "") As Boolean
        Dim bRet As Boolean = False
        Try

            ' An empty argument falls back to gsWebServicePath. The resolved URL is passed on, so
            ' retries hit the same address.
            If WebSeriveURL = "" Then
                WebSeriveURL = gsWebServicePath
            End If

            Dim sUrlCheck As String = WebSeriveURL & "check.php"

            Using webClient As New Net.WebClient
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim sResponse As String = webClient.DownloadString(sUrlCheck)
                ' The match is exact, so a reply with surrounding whitespace or a newline counts
                ' as a failure.
                If sResponse = "2" Then
                    iCheck = 5
                    bRet = True
                Else
                    iCheck -= 1
                    If iCheck <= 0 Then
                        iCheck = 5
                        ' Leaves bRet False after the budget is spent.
                        Exit Try
                    Else
                        bRet = RESTCheck(WebSeriveURL)
                    End If
                End If
            End Using

        Catch ex As Exception
            ' Exceptions draw on the same budget as wrong replies. When the budget runs out here,
            ' Exit Try skips the log call, so that final exception is not logged.
            iCheck -= 1
            If iCheck <= 0 Then
                iCheck = 5
                Exit Try
            End If
            bRet = RESTCheck(WebSeriveURL)
            ' Logging comes after the recursive retry returns, so errors are written from the last
            ' attempt back to the first.
            WriteToErrorLog(msModuleName, "RESTCheck", ex.Message, Erl())
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Builds an INSERT from the name/value pairs and returns the raw reply text. Each value is
    ''' quoted as a string with single quotes doubled; the table and column names are used as given.
    ''' Example: {Name:"O'Neil", Age:"5"} gives INSERT INTO T (Name, Age) VALUES ('O''Neil', '5').
    ''' An empty collection makes the trims below throw, which is logged, and "" is returned.
    ''' </summary>
    Public Function RESTInsert(ByVal sTableName As String, ByVal NamesAndValues As Collections.Specialized.NameValueCollection) As String

        Dim sRet As String = ""
        Try

            Dim sUrlInsert As String = gsWebServicePath & "insert.php"

            Using webClient As New Net.WebClient
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

                Dim sNames As String = ""
                Dim sValues As String = ""
                For Each key In NamesAndValues.Keys
                    sNames += key & ", "
                    sValues += "'" & NamesAndValues.Item(key).ToString.Replace("'", "''") & "', "
                Next
                ' Removes the trailing ", " from both lists.
                sNames = sNames.Substring(0, Len(sNames) - 2)
                sValues = sValues.Substring(0, Len(sValues) - 2)

                Dim sSQL As String = ""

                sSQL += " INSERT INTO " & sTableName & " "
                sSQL += " (" & sNames & ")  "
                sSQL += " VALUES (" & sValues & ") "

                Dim values As New Collections.Specialized.NameValueCollection From {
                    {"sSelect", sSQL}
                }
                Dim response = webClient.UploadValues(sUrlInsert, "POST", values)
                sRet = (New Text.UTF8Encoding).GetString(response)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTInsert", ex.Message, Erl())
        End Try

        Return sRet

    End Function
    ''' <summary>
    ''' Builds "UPDATE t SET a = 'x', b = 'y' WHERE ID = 'id'", with single quotes in the values and
    ''' the ID doubled the same way as in RESTInsert. The reply text is returned as is.
    ''' </summary>
    Public Function RESTUpdate(ByVal sTableName As String, ID As String, ByVal NamesAndValues As Collections.Specialized.NameValueCollection) As String

        Dim sRet As String = ""
        Try

            Dim sUrlUpdate As String = gsWebServicePath & "update.php"

            Using webClient As New Net.WebClient
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

                Dim sUpdate As String = ""
                For Each key In NamesAndValues.Keys
                    sUpdate += key & " = " & "'" & NamesAndValues.Item(key).ToString.Replace("'", "''") & "', "
                Next
                ' Removes the trailing ", "; with no pairs this throws, which is logged, and "" is
                ' returned.
                sUpdate = sUpdate.Substring(0, Len(sUpdate) - 2)

                Dim sSQL As String = ""

                sSQL += " UPDATE " & sTableName & " SET "
                sSQL += " " & sUpdate & " "
                sSQL += " WHERE ID = '" & Replace(ID, "'", "''") & "'"

                Dim values As New Collections.Specialized.NameValueCollection From {
                    {"sSelect", sSQL}
                }
                Dim response = webClient.UploadValues(sUrlUpdate, "POST", values)
                sRet = (New Text.UTF8Encoding).GetString(response)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTUpdate", ex.Message, Erl())
        End Try

        Return sRet

    End Function
    ''' <summary>
    ''' Posts the caller's statement unchanged to the same update.php endpoint that RESTUpdate uses.
    ''' </summary>
    Public Function RESTUpdateFromQuery(ByVal sQuery As String) As String

        Dim sRet As String = ""
        Try

            Dim sUrlUpdate As String = gsWebServicePath & "update.php"

            Using webClient As New Net.WebClient
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim values As New Collections.Specialized.NameValueCollection From {
                    {"sSelect", sQuery}
                }
                Dim response = webClient.UploadValues(sUrlUpdate, "POST", values)
                sRet = (New Text.UTF8Encoding).GetString(response)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTUpdateFromQuery", ex.Message, Erl())
        End Try

        Return sRet

    End Function
    ''' <summary>
    ''' The first "^^%^" segment holds the column names and each later segment holds one row. An
    ''' empty reply still splits into one segment, giving one column and no rows. A row with more
    ''' fields than columns, or a repeated column name, throws. That is logged and the rows loaded
    ''' so far are returned. A row with fewer fields leaves the remaining columns null.
    ''' </summary>
    Private Function TextToDataTable(sText As String) As DataTable
        Dim dt As New DataTable

        Try
            Dim arr() As String = sText.Split(New String() {"^^%^"}, StringSplitOptions.None)
            ' Split always returns at least one element, so this test never fails.
            If arr.Length > 0 Then
                For rows As Integer = 0 To arr.Length - 1
                    Dim arrColumns() As String = arr(rows).Split(New String() {"^%^%"}, StringSplitOptions.None)
                    If rows = 0 Then
                        '-- Load the column names
                        For i As Integer = 0 To arrColumns.Length - 1
                            dt.Columns.Add(arrColumns(i))
                        Next
                    Else

                        dt.Rows.Add(arrColumns)
                    End If
                Next
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TextToDataTable", ex.Message, Erl())
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Maps the enum to the HTTP verb text; an unlisted value gives "".
    ''' </summary>
    Public Function MethodName(MyMethod As Method_enum) As String
        Dim sRet As String = ""
        Try
            Select Case MyMethod
                Case Method_enum.DELETE_e
                    sRet = "DELETE"
                Case Method_enum.GET_en
                    sRet = "GET"
                Case Method_enum.HEAD_e
                    sRet = "HEAD"
                Case Method_enum.OPTION_e
                    sRet = "OPTIONS"
                Case Method_enum.PATCH_e
                    sRet = "PATCH"
                Case Method_enum.POST_en
                    sRet = "POST"
                Case Method_enum.PUT_e
                    sRet = "PUT"
            End Select

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MethodName", ex.Message, Erl())
        End Try
        Return sRet

    End Function

    ''' <summary>
    ''' Sends the bytes as the request body with the chosen verb and returns the response body. An
    ''' HTTP error status makes GetResponse throw a WebException; it is logged and "" is returned.
    ''' </summary>
    Public Function RESTRequest(ByVal uri As System.Uri, ByVal jsonDataBytes As Byte(), ByVal MyMethod As Method_enum) As String
        Dim sRet As String = ""
        Try
            Dim contentType As String = "application/json"

            Net.ServicePointManager.Expect100Continue = True
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(uri)
            request.ContentType = contentType
            request.Method = MethodName(MyMethod)
            ' ContentLength must be set before GetRequestStream is called and must match the
            ' number of bytes written.
            request.ContentLength = jsonDataBytes.Length
            Dim requestStream As System.IO.Stream = request.GetRequestStream()
            requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            requestStream.Close()
            Dim responseStream As System.IO.Stream = request.GetResponse().GetResponseStream()
            Dim reader As New System.IO.StreamReader(responseStream)
            Dim sResult As String = reader.ReadToEnd()
            reader.Close()
            responseStream.Close()

            sRet = sResult
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTRequest", ex.Message, Erl())
        End Try
        Return sRet

    End Function

    ''' <summary>
    ''' Downloads JSON, falls back to a fixed URL when sURL is empty, and parses the result into a
    ''' table. Parse exceptions from ConvertJSONToDataTable are caught here, so the caller gets an
    ''' empty table.
    ''' </summary>
    Public Function RESTGetToDataTable(ByVal sURL As String) As DataTable
        Dim dtRet As New DataTable

        Try
            If sURL = "" Then sURL = "http://crm.example/rest/info.php?uid=1"

            Using webClient As New Net.WebClient
                Net.ServicePointManager.Expect100Continue = True
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim json As String = webClient.DownloadString(sURL)
                dtRet = ConvertJSONToDataTable(json)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTGetToDataTable", ex.Message, Erl())
        End Try

        Return dtRet

    End Function
    ''' <summary>
    ''' Makes two passes. The first takes column names from the first record only; the second fills
    ''' one row per record. Example: [{"id":"1","name":"A"},{"id":"2","x":"y"}] gives columns id and
    ''' name. The second row has id = 2 and name null, and x is dropped.
    ''' </summary>
    Private Function ConvertJSONToDataTable(jsonString As String) As DataTable
        Dim dtResult As New DataTable()

        ' Split JSON string into its records
        Dim parts() As String = Regex.Matches(jsonString, JsonRecordPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray
        Dim columnNames As New List(Of String)

        ' Extract column names
        For Each part As String In parts
            Dim keyValues() As String = Regex.Matches(part, JsonPairPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray

            For Each keyValue As String In keyValues
                Try
                    Dim separatorIndex As Integer = keyValue.IndexOf(":")
                    ' Cutting at separatorIndex - 1 drops the character before the colon, usually
                    ' the key's closing quote. For "id":"1" the colon is at index 4, so this takes
                    ' the first 3 characters, a quote and id, and the quote is removed next.
                    Dim sKey As String = keyValue.Substring(0, separatorIndex - 1)
                    ' Contains compares the raw key, which still holds its quote, with cleaned
                    ' names. A key repeated in the first record is therefore added twice, and
                    ' Columns.Add then throws.
                    If Not columnNames.Contains(sKey) Then columnNames.Add(sKey.Replace("\""", """").Replace("""", ""))

                Catch ex As Exception
                    ' Propagates out of this function to the caller's catch.
                    Throw New Exception($"Error Parsing Column Name : {keyValue}")
                End Try
            Next

            ' Stops after the first record, so later records add no columns.
            Exit For
        Next

        ' Add columns to DataTable
        For Each colName As String In columnNames
            dtResult.Columns.Add(colName)
        Next

        ' Parse data rows
        For Each part As String In parts
            Dim keyValues() As String = Regex.Matches(part, JsonPairPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray
            Dim dr As DataRow = dtResult.NewRow()

            For Each keyValue As String In keyValues
                Try
                    Dim separatorIndex As Integer = keyValue.IndexOf(":")
                    Dim sKey As String = keyValue.Substring(0, separatorIndex - 1).Replace("\""", """").Replace("""", "")
                    ' Takes everything after the first colon and removes every quote, including
                    ' escaped quotes inside the text. It turns "\/" into "/" but leaves other
                    ' escapes such as \n as literal text. A space after the colon stays at the
                    ' start of the value.
                    Dim sValue As String = keyValue.Substring(separatorIndex + 1).Replace("\""", """").Replace("""", "").Replace("\/", "/")

                    ' A key that is not a column throws; the empty catch drops just that pair.
                    dr(sKey) = sValue
                Catch ex As Exception
                End Try
            Next

            ' A record such as {} matches no pairs and adds no row.
            If keyValues.Length > 0 Then
                dtResult.Rows.Add(dr)
            End If
        Next

        Return dtResult
    End Function

    ''' <summary>
    ''' Passes straight through to RESTBigGet. RESTBigGet already catches its own errors, so this
    ''' catch rarely sees one.
    ''' </summary>
    Public Function DataTableFromSelectStatement(ByVal sSelect As String) As DataTable
        Dim dtRet As New DataTable

        Try

            dtRet = RESTBigGet(sSelect)

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DataTableFromSelectStatement", ex.Message, Erl())
        End Try

        Return dtRet

    End Function

    Public Enum RestModule_enum
        Version
    End Enum
    ''' <summary>
    ''' MethodName maps these members by name, not by their numeric order.
    ''' </summary>
    Public Enum Method_enum
        GET_en
        POST_en
        PUT_e
        PATCH_e
        DELETE_e
        HEAD_e
        OPTION_e
    End Enum
End Module
