' Not part of the router: the start script's helper for MikroRead's auto mode.
' RouterStandIn.exe seed PATH\MikroRead.exe writes this router's log-in into [Mikrotik] of the INI
' beside that program (IP 127.0.0.1, User, Password encrypted by the program's own modCrypt),
' only when no Password is stored there yet.
Module StartHelper
    Public Sub SeedIni(sProgram As String, myUser As Dictionary(Of String, String))
        Dim oProgram As Reflection.Assembly = Reflection.Assembly.LoadFrom(sProgram)
        Dim sIni As String = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(sProgram)), "Settings.ini")
        Dim oIni As Type = oProgram.GetType("MikroRead.modIni", True)
        If oIni.GetMethod("ReadIni").Invoke(Nothing, {sIni, "Mikrotik", "Password", ""}) <> "" Then Return
        Dim sPassword As String = oProgram.GetType("MikroRead.modCrypt", True).GetMethod("EncryptString").Invoke(Nothing, {myUser("password")})
        For Each sKeyValue As String() In {({"IP", "127.0.0.1"}), ({"User", myUser("name")}), ({"Password", sPassword})}
            oIni.GetMethod("WriteIni").Invoke(Nothing, {sIni, "Mikrotik", sKeyValue(0), sKeyValue(1)})
        Next
        Console.WriteLine("Seeded [Mikrotik] in " & sIni)
    End Sub
End Module
