Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions


Module modREST
    ''' <summary>
    ''' Passed as the first argument to every log call in this module, so each entry names the
    ''' module it came from.
    ''' </summary>
    Dim msModuleName As String = "modREST"

    Public gbWebService As Boolean = True
    ''' <summary>
    ''' Base address that the endpoint methods join to a script name, such as bigget.php or
    ''' check.php. It must therefore end with a slash.
    ''' </summary>
    Public gsWebServicePath As String = "https://crm.example/sugarcrm/rest/"
    ''' <summary>
    ''' Copied into ServicePointManager.SecurityProtocol before each request. SystemDefault lets the
    ''' operating system choose the TLS version.
    ''' </summary>
    Public goSecurityProtocolType As SecurityProtocolType = SecurityProtocolType.SystemDefault
    ' A JSON record, and one "name":value pair in it: commas and brackets inside quoted text stay
    ' in their value.
    Private Const JsonRecordPattern As String = "\{(?:""(?:[^""\\]|\\.)*""|[^{}""])*\}"
    ''' <summary>
    ''' An unquoted value runs up to the next comma or closing brace, so it keeps any whitespace
    ''' before it. For example, "n": 5 matches with the value text " 5".
    ''' </summary>
    Private Const JsonPairPattern As String = """(?:[^""\\]|\\.)*""\s*:\s*(?:""(?:[^""\\]|\\.)*""|[^,}]*)"
    ''' <summary>
    ''' Turned into an HTTP verb string by MethodName for RESTRequest. OPTION_e maps to "OPTIONS".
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
    ''' <summary>
    ''' Version is the first member, so its value is 0, which is the Case that ModuleFileName tests.
    ''' </summary>
    Public Enum RestModule_enum
        Version
    End Enum

    ''' <summary>
    ''' Returns the server script for a module. Version (0) gives "get.php", and any other value
    ''' gives an empty string.
    ''' </summary>
    Private Function ModuleFileName(MyModule As RestModule_enum) As String
        Dim sReturn As String = ""
        Try
            Select Case MyModule
                Case 0
                    sReturn = "get.php"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SqlStatementForMyModule", ex.Message, Erl)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Writes only the cell values, not the column names. Cells are joined with "^%^%" and rows
    ''' with "^^%^". For example, rows (a,b) and (c,d) give "a^%^%b^^%^c^%^%d". An empty table
    ''' returns "".
    ''' </summary>
    Public Function DataTableToText(ByRef dt As DataTable) As String
        Dim sReturn As String = ""
        Try
            If dt.Rows.Count > 0 Then
                Dim sLine As String = ""
                For i = 0 To dt.Rows.Count - 1
                    For cnt = 0 To dt.Columns.Count - 1
                        sLine = sLine & dt.Rows(i).Item(cnt).ToString & "^%^%"
                    Next
                    ' Each cut removes the four-character separator left after the last cell or
                    ' row. A table with rows but no columns makes the length negative, so the
                    ' throw is caught and "" is returned.
                    sLine = sLine.Substring(0, Len(sLine) - 4)
                    sLine = sLine & "^^%^"
                Next
                sLine = sLine.Substring(0, Len(sLine) - 4)
                sReturn = sLine
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DataTableToText", ex.Message, Erl)
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Posts the statement text as the form field sSelect to bigget.php. It decodes the reply as
    ''' UTF-8 and parses it with TextToDataTable, which treats the first segment as column names.
    ''' Any failure is logged and an empty DataTable is returned.
    ''' </summary>
    Public Function RESTBigGet(sSQL As String) As DataTable
        Dim sJsonString As String = ""
        Dim dtReturn As New DataTable
        Try
            Dim url As String = gsWebServicePath + "bigget.php"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim postData As New Specialized.NameValueCollection
                postData.Add("sSelect", sSQL)
                ' UploadValues sends the collection as a URL-encoded form body and returns the raw
                ' response bytes.
                Dim responseBytes = client.UploadValues(url, "POST", postData)
                sJsonString = Encoding.UTF8.GetString(responseBytes)
                dtReturn = TextToDataTable(sJsonString)
            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTBigGet", ex.Message, Erl)
        End Try
        Return dtReturn
    End Function
    ''' <summary>
    ''' The first four parameters line up with the certificate validation callback's arguments, and
    ''' the optional ones are never read. The certificate passes only when sslPolicyErrors is an
    ''' SslPolicyErrors value equal to None. Any other value or type returns False.
    ''' </summary>
    Public Function ValidateRemoteCertificate(sender As Object, certificate As Object, chain As Object, sslPolicyErrors As Object, Optional Object1 As Object = Nothing, Optional Object2 As Object = Nothing, Optional Object3 As Object = Nothing, Optional Object4 As Object = Nothing, Optional Object5 As Object = Nothing, Optional Object6 As Object = Nothing) As Boolean
        If TypeOf sslPolicyErrors Is Global.System.Net.Security.SslPolicyErrors Then
            Return CType(sslPolicyErrors, Global.System.Net.Security.SslPolicyErrors) = Global.System.Net.Security.SslPolicyErrors.None
        End If
        Return False
    End Function

    ''' <summary>
    ''' Calls check.php and treats an exact body of "2" as success. On any other body or an
    ''' exception, it retries by calling itself and decrements the shared iCheck counter. Starting
    ''' from 5, it makes at most five attempts. After the fifth failure it resets iCheck to 5 and
    ''' returns False.
    ''' </summary>
    Public Function RESTCheck() As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim url As String = gsWebServicePath + "check.php"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim sResponse As String = client.DownloadString(url)
                ' The comparison is exact, so "2" followed by a newline or spaces counts as a
                ' failure.
                If sResponse = "2" Then
                    ' Resetting to 5 on success gives the next caller a full set of attempts.
                    iCheck = 5
                    bReturn = True

                Else
                    iCheck -= 1

                    If iCheck <= 0 Then
                        iCheck = 5
                        ' Exit Function returns the function's default value, False, because
                        ' Return bReturn is never reached.
                        Exit Function
                    End If

                    bReturn = RESTCheck()

                End If
            End Using

        Catch ex As Exception
            iCheck -= 1

            If iCheck <= 0 Then
                iCheck = 5
                Exit Function
            End If

            bReturn = RESTCheck()
            ' This line runs after the retry returns, so messages from inner attempts are logged
            ' before outer ones.
            WriteToLog(msModuleName, "RESTCheck", ex.Message, 0)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Builds an INSERT statement in which keys become column names and values become quoted
    ''' literals. Quotes and backslashes in values are doubled. It posts the statement to insert.php
    ''' and returns the server's reply text. For example, Name=O'Neil gives " INSERT INTO T  (Name)
    ''' VALUES ('O''Neil') ". An empty collection makes the trimming throw, and the method returns
    ''' "".
    ''' </summary>
    Public Function RESTInsert(sTableName As String, NamesAndValues As Specialized.NameValueCollection) As String
        Dim sReturn As String = ""
        Try
            Dim url As String = gsWebServicePath + "insert.php"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim sNames As String = ""
                Dim sValues As String = ""


                For Each key In NamesAndValues.Keys

                    sNames = sNames & key & ", "
                    ' Debug.Print runs only in builds where DEBUG is defined.
                    Debug.Print(NamesAndValues.Item(key).ToString)
                    sValues = sValues & "'" & NamesAndValues.Item(key).ToString.Replace("'", "''").Replace("\", "\\") & "', "
                Next
                ' Removes the trailing ", " left after the last name and the last value.
                sNames = sNames.Substring(0, Len(sNames) - 2)
                sValues = sValues.Substring(0, Len(sValues) - 2)
                Dim sSelect As String = ""
                sSelect = sSelect & " INSERT INTO " & sTableName & " "
                sSelect = sSelect & " (" & sNames & ")  "
                sSelect = sSelect & " VALUES (" & sValues & ") "
                Dim postData As New Specialized.NameValueCollection
                postData.Add("sSelect", sSelect)
                Dim responseBytes = client.UploadValues(url, "POST", postData)
                sReturn = Encoding.UTF8.GetString(responseBytes)
            End Using

        Catch ex As Exception
            WriteToLog(msModuleName, "RESTPost", ex.Message, 0)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Builds an UPDATE whose SET list pairs each key with its escaped value. The row is chosen by
    ''' IdFieldName (default "ID") equal to the string form of ID, placed inside quotes. For
    ''' example, RESTUpdate("T", 7, {A:"x"}) gives " UPDATE T SET  A = 'x'  WHERE ID = '7'".
    ''' </summary>
    Public Function RESTUpdate(sTableName As String, ID As Object, NamesAndValues As Specialized.NameValueCollection, Optional IdFieldName As String = "ID") As String
        Dim sReturn As String = ""
        Try
            Dim url As String = gsWebServicePath + "update.php"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim sNamesValue As String = ""


                For Each key In NamesAndValues.Keys

                    sNamesValue = sNamesValue & key & " = " & "'" & NamesAndValues.Item(key).ToString.Replace("'", "''").Replace("\", "\\") & "', "
                Next
                sNamesValue = sNamesValue.Substring(0, Len(sNamesValue) - 2)


                Dim sSelect As String = ""
                sSelect = sSelect & " UPDATE " & sTableName & " SET "
                sSelect = sSelect & " " & sNamesValue & " "
                sSelect = sSelect & " WHERE " & IdFieldName & " = '" & ID & "'"
                Dim postData As New Specialized.NameValueCollection
                postData.Add("sSelect", sSelect)
                Dim responseBytes = client.UploadValues(url, "POST", postData)
                sReturn = Encoding.UTF8.GetString(responseBytes)
            End Using

        Catch ex As Exception
            WriteToLog(msModuleName, "RESTPost", ex.Message, 0)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Sends a statement the caller has already built, unchanged, to the same update.php script
    ''' that RESTUpdate uses.
    ''' </summary>
    Public Function RESTUpdateFromStatement(UpdateStatement As String) As String
        Dim sReturn As String = ""
        Try
            Dim url As String = gsWebServicePath + "update.php"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim postData As New Specialized.NameValueCollection
                postData.Add("sSelect", UpdateStatement)
                Dim responseBytes = client.UploadValues(url, "POST", postData)
                sReturn = Encoding.UTF8.GetString(responseBytes)
            End Using

        Catch ex As Exception
            WriteToLog(msModuleName, "RESTPost", ex.Message, 0)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Uploads the file as multipart form data to the given URL rather than to gsWebServicePath.
    ''' The raw reply is returned through sResponse. The result is True only if the reply contains
    ''' "SUCCESS" in any letter case.
    ''' </summary>
    Public Function UploadMyFile(ByVal MyFile As String, ByVal sHttpURL As String, Optional ByRef sResponse As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Using Client As New WebClient
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim ResponseByteArray As Byte() = Client.UploadFile(sHttpURL, "POST", MyFile)
                sResponse = System.Text.Encoding.UTF8.GetString(ResponseByteArray, 0, ResponseByteArray.Length)
                bReturn = sResponse.ToUpper.Contains("SUCCESS")
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "UploadMyFile", ex.Message, Erl)
        End Try
        Return bReturn
    End Function


    ''' <summary>
    ''' Counts the attempts RESTCheck has left. It is held at module level, so it is shared by all
    ''' calls and persists between them.
    ''' </summary>
    Private iCheck As Integer = 5
    Public WithEvents MyWC As WebClient
    ''' <summary>
    ''' Reads the format that bigget.php returns. Rows are split on "^^%^" and cells on "^%^%", and
    ''' the first row supplies the column names. For example, "A^%^%B^^%^1^%^%2" gives columns A and
    ''' B with one row (1, 2). A row with more cells than there are columns throws, which is logged,
    ''' and the table built so far is returned.
    ''' </summary>
    Private Function TextToDataTable(sText As String) As DataTable
        Dim dtReturn As New DataTable
        Try
            Dim sRows() As String = sText.Split(New String() {"^^%^"}, StringSplitOptions.None)
            ' Split always returns at least one element, so this test always passes, even for
            ' empty text.
            If sRows.Length > 0 Then
                For i = 0 To sRows.Length - 1
                    Dim sColumns() As String = sRows(i).Split(New String() {"^%^%"}, StringSplitOptions.None)
                    If i = 0 Then

                        For cnt = 0 To sColumns.Length - 1
                            dtReturn.Columns.Add(sColumns(cnt))
                        Next
                    Else
                        dtReturn.Rows.Add(sColumns)
                    End If
                Next
            End If
        Catch ex As Exception
            WriteToLog(msModuleName, "TextToDataTable", ex.Message, 0)
        End Try
        Return dtReturn
    End Function


    Public Function MethodName(MyMethod As Method_enum) As String
        Dim sReturn As String = ""
        Try
            Select Case MyMethod
                Case Method_enum.DELETE_e
                    sReturn = "DELETE"
                Case Method_enum.GET_en
                    sReturn = "GET"
                Case Method_enum.HEAD_e
                    sReturn = "HEAD"
                Case Method_enum.OPTION_e
                    sReturn = "OPTIONS"
                Case Method_enum.PATCH_e
                    sReturn = "PATCH"
                Case Method_enum.POST_en
                    sReturn = "POST"
                Case Method_enum.PUT_e
                    sReturn = "PUT"
            End Select
        Catch ex As Exception
            WriteToLog(msModuleName, "MethodName", ex.Message, 0)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Sends jsonDataBytes as an application/json body using the chosen verb and returns the reply
    ''' body as text. It does not set the ServicePointManager options itself, so it relies on
    ''' whatever the other methods last set. Errors are logged and give "".
    ''' </summary>
    Public Function RESTRequest(uri As Uri, jsonDataBytes As Byte(), MyMethod As Method_enum) As String
        Dim sReturn As String = ""
        Try

            Dim ContentType As String = "application/json"
            Dim request As WebRequest = WebRequest.Create(uri)


            request.ContentType = ContentType
            request.Method = MethodName(MyMethod)
            ' ContentLength has to be set before GetRequestStream is called and must equal the
            ' number of bytes written.
            request.ContentLength = jsonDataBytes.Length
            Dim stream = request.GetRequestStream
            stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            stream.Close()

            Dim oResponseStream As Stream = request.GetResponse.GetResponseStream()
            Dim oResponseReader As New StreamReader(oResponseStream)
            Dim sResult As String = oResponseReader.ReadToEnd()
            oResponseReader.Close()
            oResponseStream.Close()
            sReturn = sResult


        Catch ex As Exception
            WriteToLog(msModuleName, "SendRequest", ex.Message, 0)
        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Downloads JSON from sURL, using a built-in info address when sURL is empty, and converts it
    ''' with ConvertJSONToDataTable. Any exception, including a failed column-name parse, is logged
    ''' and an empty table is returned.
    ''' </summary>
    Public Function RESTGetToDataTable(sURL As String) As DataTable
        Dim dtReturn As New DataTable
        Try
            If sURL = "" Then sURL = "http://crm.example/rest/info.php?uid=1"
            Using client As New WebClient
                ' server certificates are validated by ValidateRemoteCertificate
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = goSecurityProtocolType
                ServicePointManager.ServerCertificateValidationCallback =
                    AddressOf ValidateRemoteCertificate
                Dim sJsonString = client.DownloadString(sURL)

                dtReturn = ConvertJSONToDataTable(sJsonString)
            End Using
        Catch ex As Exception
            WriteToLog(msModuleName, "RESTGetToDataTable", ex.Message, 0)
        End Try
        Return dtReturn
    End Function
    ''' <summary>
    ''' Works in two passes. The names in the first record alone define the columns. Then every
    ''' record becomes a row, and pairs whose name is not a column are skipped silently. All values
    ''' are stored as strings.
    ''' </summary>
    Private Function ConvertJSONToDataTable(jsonString As String) As DataTable
        Dim dataTable As New DataTable()

        ' Only objects that contain no nested braces match. For example, [{"a":"1"},{"a":"2"}]
        ' gives two records and so two rows.
        Dim records As String() = Regex.Matches(jsonString, JsonRecordPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray
        Dim columnNames As New List(Of String)()

        For Each record As String In records
            Dim attributes As String() = Regex.Matches(record, JsonPairPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray
            For Each attribute As String In attributes
                Try
                    Dim separatorIndex As Integer = attribute.IndexOf(":")
                    ' The text before the first colon, less one character, is taken as the name,
                    ' which drops the closing quote. For example, "id":"5" gives "id once sliced
                    ' and id after the quotes are removed.
                    Dim columnName As String = attribute.Substring(0, separatorIndex - 1)
                    If Not columnNames.Contains(columnName) Then
                        columnNames.Add(columnName.Replace("\""", """").Replace("""", ""))
                    End If
                Catch ex As Exception
                    Throw New Exception($"Error Parsing Column Name : {attribute}")
                End Try
            Next
            ' Stops after the first record, so keys that first appear in later records get no
            ' column.
            Exit For
        Next
        For Each columnName As String In columnNames
            dataTable.Columns.Add(columnName)
        Next

        For Each record As String In records
            Dim attributes As String() = Regex.Matches(record, JsonPairPattern).Cast(Of Match).Select(Function(m) m.Value).ToArray
            Dim dataRow As DataRow = dataTable.NewRow()
            For Each attribute As String In attributes
                Try
                    Dim separatorIndex As Integer = attribute.IndexOf(":")
                    Dim columnName As String = attribute.Substring(0, separatorIndex - 1).Replace("\""", """").Replace("""", "")
                    ' The value has all quotes removed and \/ turned into /. For example,
                    ' "u":"a\/b" stores a/b.
                    Dim columnValue As String = attribute.Substring(separatorIndex + 1).Replace("\""", """").Replace("""", "").Replace("\/", "/")
                    dataRow(columnName) = columnValue
                Catch ex As Exception

                End Try
            Next
            ' Records with no matching pairs, such as {}, add no row.
            If attributes.Length > 0 Then
                dataTable.Rows.Add(dataRow)
            End If
        Next

        Return dataTable
    End Function

End Module
