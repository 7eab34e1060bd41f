''' <summary>
''' Microsoft Office's version and product key from its registration in the registry.
''' </summary>
Module modOffice
    Private msModuleName As String = "modOffice"

    ''' <summary>
    ''' Looks under SOFTWARE\Microsoft\Office\&lt;version&gt;\Registration\&lt;product&gt;, in the
    ''' Wow6432Node place where 32-bit Office registers on 64-bit Windows when b32bit is True. The
    ''' first product with a DigitalProductID gives its ProductName (else the version number) and
    ''' its decoded key; True when one is found.
    ''' </summary>
    Public Function GetOfficeInfo(ByRef sVersion As String, ByRef sCode As String, b32bit As Boolean) As Boolean
        GetOfficeInfo = False
        Try
            Using myOffice As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(IIf(b32bit, "SOFTWARE\Wow6432Node\Microsoft\Office", "SOFTWARE\Microsoft\Office"))
                If myOffice Is Nothing Then Return False
                For Each sOfficeVersion As String In myOffice.GetSubKeyNames
                    Using myRegistration As Microsoft.Win32.RegistryKey = myOffice.OpenSubKey(sOfficeVersion & "\Registration")
                        If myRegistration Is Nothing Then Continue For
                        For Each sProduct As String In myRegistration.GetSubKeyNames
                            Using myProduct As Microsoft.Win32.RegistryKey = myRegistration.OpenSubKey(sProduct)
                                Dim myDigitalProductID As Object = myProduct.GetValue("DigitalProductID")
                                If myDigitalProductID Is Nothing Then Continue For
                                ' Office 2013 (15.0) and later keep the key at 0x328, earlier ones at 0x34.
                                sCode = New Decode_class(myDigitalProductID, IIf(Val(sOfficeVersion) >= 15, &H328, &H34)).DecodeMyArray
                                sVersion = myProduct.GetValue("ProductName", sOfficeVersion)
                                Return True
                            End Using
                        Next
                    End Using
                Next
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetOfficeInfo", ex.Message, Erl)
        End Try
    End Function
End Module
