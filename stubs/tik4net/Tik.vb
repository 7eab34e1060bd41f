Public Enum TikConnectionType
    Api_v2
End Enum

Public Interface ITikConnection
    ReadOnly Property IsOpened As Boolean
    Sub Open(host As String, user As String, password As String)
    Function CreateCommandAndParameters(commandText As String, ParamArray parameterNamesAndValues As String()) As ITikCommand
End Interface

Public Interface ITikCommand
    Function ExecuteList() As List(Of ITikReSentence)
    Sub ExecuteNonQuery()
End Interface

Public Interface ITikReSentence
    ReadOnly Property Words As Dictionary(Of String, String)
    Function GetResponseField(fieldName As String) As String
    Function GetId() As String
End Interface

Public Class ConnectionFactory
    Public Shared Function CreateConnection(connectionType As TikConnectionType) As ITikConnection
        Return Nothing
    End Function
End Class
