''' <summary>
''' Conversion, formatting and lookup helpers that share no state beyond the module name and the
''' Random kept by GetRandomNumber. Most routines catch their own exceptions, log them through
''' WriteToErrorLog with the routine name and Erl(), and fall back to a default result.
''' </summary>
Module modValidate
    Private msModuleName As String = "modValidate"
    Function MakeZeroIfNull(oValue As Object, Optional ValueIfNull As Object = "") As Double
        Dim dReturnValue As Double = 0
        Try
            If oValue Is Nothing Then
            Else
                ' Commas and spaces are stripped first, so "1, 234" becomes "1234" and passes
                ' IsNumeric.
                oValue = oValue.ToString.Replace(",", "").Replace(" ", "")
            End If
            If IsNumeric(oValue) Then
                dReturnValue = oValue
            Else
                ' Non-numeric input gives 0 unless a non-empty fallback was passed, and that
                ' fallback is then converted to Double.
                If ValueIfNull <> "" Then
                    dReturnValue = ValueIfNull
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MakeZeroIfNull", ex.Message, Erl())
        End Try
        Return dReturnValue
    End Function
    Public Enum UpToUnit
        Weeks = 0
        Days = 1
        Hours = 2
        Minutes = 3
    End Enum
    Function SecondsToText(lSeconds As Long, ShowUpTo As UpToUnit) As String
        Dim sResult As String = ""
        Try
            Dim lTempUpTime As Long
            lTempUpTime = lSeconds
            Dim lUnits As Long
            ' Each unit is shown only when ShowUpTo is below its threshold, so Weeks shows all
            ' units and the largest unit shown absorbs everything above it. Example: 90061 with
            ' Days gives 1 d, then 1 h from the remaining 3661, then 1 m, 1 s.
            If ShowUpTo < 1 Then
                lUnits = lTempUpTime \ 604800
                lTempUpTime = lTempUpTime - (lUnits * 604800)
                sResult = sResult & lUnits & " w, "
            End If
            If ShowUpTo < 2 Then
                lUnits = lTempUpTime \ 86400
                lTempUpTime = lTempUpTime - (lUnits * 86400)
                sResult = sResult & lUnits & " d, "
            End If
            If ShowUpTo < 3 Then
                lUnits = lTempUpTime \ 3600
                lTempUpTime = lTempUpTime - (lUnits * 3600)
                sResult = sResult & lUnits & " h, "
            End If
            If ShowUpTo < 4 Then
                ' Minutes are not subtracted here; the Mod 60 below still gives the leftover
                ' seconds. For example, 3700 with Minutes gives "61 m, 40 s".
                lUnits = lTempUpTime \ 60
                sResult = sResult & lUnits & " m, "
            End If
            lUnits = lTempUpTime Mod 60
            sResult = sResult & lUnits & " s"
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "UpTimeInText", ex.Message, Erl())
        Finally
        End Try
        Return sResult
    End Function
    Public Function CountCharacter(value As String, ch As Char) As Integer
        Dim cnt As Integer = 0
        For Each c As Char In value
            If c = ch Then cnt += 1
        Next
        Return cnt
    End Function
    Function GetRandomNumber(Min As Integer, Max As Integer) As Integer
        ' Static keeps one Random across calls, so repeated calls do not each start from a new
        ' time-based seed; Max is exclusive.
        Static Generator As System.Random = New System.Random()
        Return Generator.Next(Min, Max)
    End Function
    Private Function ListItemExists(ByRef MyListView As ListView, sText As String, ColumnNumber As Integer, IndexToIgnore As Integer) As Boolean
        Dim bRes As Boolean = False
        Try
            For Each item1 As ListViewItem In MyListView.Items
                ' Pass -1 to check every row; otherwise the row at IndexToIgnore, for example the
                ' one being edited, is skipped. Text is compared trimmed and case-insensitively.
                If item1.Index <> IndexToIgnore Then
                    If item1.SubItems(ColumnNumber).Text.ToUpper.Trim = sText.Trim.ToUpper Then
                        bRes = True
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ListItemExists", ex.Message, Erl())
        Finally
        End Try
        Return bRes
    End Function
    Sub ShowOrHidePassword(MyControl As Object)
        Try

            ' New Char() is the null character, which means no mask, so the field toggles between
            ' masked with '*' and unmasked.
            If MyControl.PasswordChar = New Char() Then
                MyControl.PasswordChar = "*"
            Else
                MyControl.PasswordChar = ""
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SowOrHidePassword", ex.Message, Erl())
        Finally
        End Try
        Return
    End Sub

    Public Function ReturnString(oBoject As Object) As String
        Dim sRes As String = ""
        Try
            If oBoject Is Nothing Then Return sRes
            sRes = oBoject.ToString()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReturnString", ex.Message, Erl())
        End Try
        Return sRes
    End Function

End Module
