''' <summary>
''' The suite's password encryption, shared by MikroRead and RALDANEX so that both read the
''' passwords stored in the INI file.
''' </summary>
Module modCrypt
    Private msModuleName As String = "modCrypt"
    ''' <summary>
    ''' Each call builds a fresh Crypt_class from this key. A stored password decrypts only with the
    ''' key it was encrypted with.
    ''' </summary>
    Public sEncryptionKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

    Public Function EncryptString(sStringToEncrypt As String) As String
        Dim sReturn As String = ""
        Try
            Dim myCrypt As New Crypt_class(sEncryptionKey)
            sReturn = myCrypt.EncryptData(sStringToEncrypt)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "EncryptString", ex.Message, Erl)
        End Try
        Return sReturn
    End Function
    Public Function DecryptString(sStringToDecrypt As String) As String
        Dim sReturn As String = ""
        Try
            Select Case sStringToDecrypt
                ' An empty input is returned as is, without creating Crypt_class.
                Case ""
                    sReturn = sStringToDecrypt
                Case Else
                    Dim myCrypt As New Crypt_class(sEncryptionKey)
                    sReturn = myCrypt.DecryptData(sStringToDecrypt)
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DecryptString", ex.Message, Erl)
        End Try


        Return sReturn
    End Function
End Module
