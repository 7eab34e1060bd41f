''' <summary>
''' The suite's settings: one plain-text INI file beside the program, shared by all three
''' programs when they are installed in one folder. Sections and keys ignore case.
''' </summary>
Module modIni
    Public gsIniFileName As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Settings.ini")

    ''' <summary>
    ''' The stored value of the key, else the default.
    ''' </summary>
    Public Function ReadIni(sFile As String, sSection As String, sKey As String, oDefault As Object) As String
        Try
            Dim sLines As String() = IniLines(sFile)
            Dim iLine As Integer = FindKey(sLines, sSection, sKey)
            If iLine >= 0 Then Return sLines(iLine).Substring(sLines(iLine).IndexOf("=") + 1)
        Catch ex As Exception
            WriteToErrorLog("modIni", "ReadIni", ex.Message, Erl)
        End Try
        Return CStr(oDefault)
    End Function

    ''' <summary>
    ''' Stores the value, creating the file, the section or the key as needed.
    ''' </summary>
    Public Function WriteIni(sFile As String, sSection As String, sKey As String, oValue As Object) As Boolean
        Try
            Dim myLines As New List(Of String)(IniLines(sFile))
            Dim sLine As String = sKey & "=" & CStr(oValue).Replace(vbCr, " ").Replace(vbLf, " ")
            Dim iLine As Integer = FindKey(myLines.ToArray, sSection, sKey)
            If iLine >= 0 Then
                myLines(iLine) = sLine
            Else
                Dim iSection As Integer = myLines.FindIndex(Function(s) s.Trim.Equals("[" & sSection & "]", StringComparison.OrdinalIgnoreCase))
                If iSection < 0 Then
                    myLines.Add("[" & sSection & "]")
                    myLines.Add(sLine)
                Else
                    ' After the section's last line.
                    Dim iEnd As Integer = iSection + 1
                    While iEnd < myLines.Count AndAlso Not myLines(iEnd).Trim.StartsWith("[")
                        iEnd += 1
                    End While
                    myLines.Insert(iEnd, sLine)
                End If
            End If
            IO.File.WriteAllLines(sFile, myLines)
            Return True
        Catch ex As Exception
            WriteToErrorLog("modIni", "WriteIni", ex.Message, Erl)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' WriteIni on the suite's INI file.
    ''' </summary>
    Public Function WriteIniValue(sSection As String, sKey As String, oValue As Object) As Boolean
        Return WriteIni(gsIniFileName, sSection, sKey, oValue)
    End Function

    Private Function IniLines(sFile As String) As String()
        If IO.File.Exists(sFile) Then Return IO.File.ReadAllLines(sFile)
        Return New String() {}
    End Function

    ''' <summary>
    ''' The index of the key's line inside the section, or -1.
    ''' </summary>
    Private Function FindKey(sLines As String(), sSection As String, sKey As String) As Integer
        Dim bInSection As Boolean = False
        For i As Integer = 0 To sLines.Length - 1
            Dim sLine As String = sLines(i).Trim
            If sLine.StartsWith("[") Then
                bInSection = sLine.Equals("[" & sSection & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso sLine.Contains("=") AndAlso sLine.Substring(0, sLine.IndexOf("=")).Trim.Equals(sKey, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function
End Module
