' Not part of the console: the start script's helper for RALDANEX.
' ConsoleStandIn.exe seed PATH/RALDANEX.exe PORT VERSION points [RALDANEX] of the INI beside that
' program at this console (address and version) and, when no password is stored there yet, writes
' this console's log-on with the password encrypted by the program's own modCrypt.
Module StartHelper
    Public Sub SeedIni(sProgram As String, sPort As String, sVersion As String, sUser As String, sPassword As String)
        Dim oProgram As Reflection.Assembly = Reflection.Assembly.LoadFrom(sProgram)
        Dim sIni As String = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(sProgram)), "Settings.ini")
        Dim oIni As Type = oProgram.GetType("RALDANEX.modIni", True)
        Dim mySettings As New Dictionary(Of String, String) From {{"txtRALDANEXAddress", "http://127.0.0.1:" & sPort}, {"cboiLoVersion", "raldaNex " & sVersion}}
        If oIni.GetMethod("ReadIni").Invoke(Nothing, {sIni, "RALDANEX", "txtRALDANEXPassword", ""}) = "" Then
            mySettings("txtRALDANEXUser") = sUser
            mySettings("txtRALDANEXPassword") = oProgram.GetType("RALDANEX.modCrypt", True).GetMethod("EncryptString").Invoke(Nothing, {sPassword})
        End If
        For Each myPair As KeyValuePair(Of String, String) In mySettings
            oIni.GetMethod("WriteIni").Invoke(Nothing, {sIni, "RALDANEX", myPair.Key, myPair.Value})
        Next
        Console.WriteLine("Pointed [RALDANEX] in " & sIni & " at this console")
    End Sub
End Module
