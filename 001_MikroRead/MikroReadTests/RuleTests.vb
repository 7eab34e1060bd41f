' The rules MikroRead's jobs rest on: the INI file and the password encryption.
<Collection("Router")>
Public Class RuleTests

    <Fact>
    Public Sub Ini_ReadsDefaultWhenMissing_CreatesSections_ReplacesValues()
        ' A fresh GUID-named file in the temp folder keeps this test away from the program's
        ' Settings.ini.
        Dim sIni As String = IO.Path.Combine(IO.Path.GetTempPath, "MikroReadTests_" & Guid.NewGuid.ToString("N") & ".ini")
        Try
            ' A file that does not exist yet gives the default rather than an error.
            Assert.Equal("none", ReadIni(sIni, "Mikrotik", "IP", "none"))

            Assert.True(WriteIni(sIni, "Mikrotik", "IP", "127.0.0.1"))
            Assert.True(WriteIni(sIni, "Other", "Key", "other value"))
            ' The lowercase "mikrotik" still finds [Mikrotik], so User joins the first section
            ' instead of creating a third one.
            Assert.True(WriteIni(sIni, "mikrotik", "User", "admin"))
            ' "ip" replaces the IP entry in place, and the line takes the new key's case, as the
            ' file check below shows.
            Assert.True(WriteIni(sIni, "Mikrotik", "ip", "127.0.0.2"))

            Assert.Equal("127.0.0.2", ReadIni(sIni, "Mikrotik", "IP", "none"))
            Assert.Equal("admin", ReadIni(sIni, "Mikrotik", "User", "none"))
            Assert.Equal("other value", ReadIni(sIni, "Other", "Key", "none"))
            Assert.Equal("none", ReadIni(sIni, "Other", "User", "none"))
            ' Sections and keys keep the order in which they were first written.
            Assert.Equal({"[Mikrotik]", "ip=127.0.0.2", "User=admin", "[Other]", "Key=other value"}, IO.File.ReadAllLines(sIni))
        Finally
            ' Finally removes the temp file even when an assertion fails.
            IO.File.Delete(sIni)
        End Try
    End Sub

    <Fact>
    Public Sub Crypt_EncryptedPasswordDecryptsBack()
        Dim sEncrypted As String = EncryptString("standin")
        Assert.NotEqual("standin", sEncrypted)
        Assert.Equal(sEncrypted, New Crypt_class(sEncryptionKey).EncryptData("standin"))
        Assert.Equal("standin", DecryptString(sEncrypted))
        Assert.Equal("", DecryptString(""))
    End Sub
End Class
