' Stands in for the tik4net library (not served by the package registry): only the members
' modMikrotik and frmMicroRead call, speaking the RouterOS API over TCP port 8728.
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
    ''' <summary>
    ''' The connection type argument is ignored, so every call returns the same plain API
    ''' connection; tik4net instead builds a different connection class for each type.
    ''' </summary>
    Public Shared Function CreateConnection(connectionType As TikConnectionType) As ITikConnection
        Return New TikConnection
    End Function
End Class

Friend Class TikConnection
    Implements ITikConnection
    Private Const ApiPort As Integer = 8728
    Private moClient As Net.Sockets.TcpClient
    Private mbLoggedIn As Boolean = False

    Public ReadOnly Property IsOpened As Boolean Implements ITikConnection.IsOpened
        Get
            Return mbLoggedIn AndAlso moClient.Connected
        End Get
    End Property

    ''' <summary>
    ''' Connects and logs in; a refused connection throws the socket's message, a refused log-in
    ''' the router's.
    ''' </summary>
    Public Sub Open(host As String, user As String, password As String) Implements ITikConnection.Open
        mbLoggedIn = False
        If moClient IsNot Nothing Then moClient.Close()
        moClient = New Net.Sockets.TcpClient
        moClient.Connect(host, ApiPort)
        Try
            Talk(New List(Of String) From {"/login", "=name=" & user, "=password=" & password})
        Catch
            moClient.Close()
            Throw
        End Try
        mbLoggedIn = True
    End Sub

    ''' <summary>
    ''' A print sends its name/value pairs as queries, other commands as attributes; a pair with
    ''' an empty name is skipped.
    ''' </summary>
    Public Function CreateCommandAndParameters(commandText As String, ParamArray parameterNamesAndValues As String()) As ITikCommand Implements ITikConnection.CreateCommandAndParameters
        Dim sPrefix As String = IIf(commandText.EndsWith("/print"), "?", "=")
        Dim myWords As New List(Of String) From {commandText}
        For i As Integer = 0 To parameterNamesAndValues.Length - 2 Step 2
            If parameterNamesAndValues(i) <> "" Then myWords.Add(sPrefix & parameterNamesAndValues(i) & "=" & parameterNamesAndValues(i + 1))
        Next
        Return New TikCommand(Me, myWords)
    End Function

    ''' <summary>
    ''' Sends one sentence and gathers the !re replies up to !done; a !trap throws its message.
    ''' </summary>
    Friend Function Talk(sWords As List(Of String)) As List(Of ITikReSentence)
        Dim oStream As IO.Stream = moClient.GetStream
        WriteSentence(oStream, sWords)
        Dim myRows As New List(Of ITikReSentence)
        Dim sTrap As String = Nothing
        Do
            Dim sReply As List(Of String) = ReadSentence(oStream)
            If sReply Is Nothing Then Throw New IO.EndOfStreamException("The router closed the connection")
            If sReply.Count = 0 Then Continue Do
            Dim oRow As New TikReSentence(sReply)
            Select Case sReply(0)
                Case "!re"
                    myRows.Add(oRow)
                ' A !trap or !fatal reply surfaces here as a plain Exception that carries only the
                ' router's message text; tik4net instead raises its own trap and fatal exception
                ' types.
                Case "!trap"
                    sTrap = oRow.GetResponseField("message")
                Case "!fatal"
                    Throw New Exception(String.Join(" ", sReply.Skip(1)))
                Case "!done"
                    If sTrap IsNot Nothing Then Throw New Exception(sTrap)
                    Return myRows
            End Select
        Loop
    End Function
End Class

Friend Class TikCommand
    Implements ITikCommand
    Private moConnection As TikConnection
    Private msWords As List(Of String)

    Public Sub New(oConnection As TikConnection, sWords As List(Of String))
        moConnection = oConnection
        msWords = sWords
    End Sub

    Public Function ExecuteList() As List(Of ITikReSentence) Implements ITikCommand.ExecuteList
        Return moConnection.Talk(msWords)
    End Function

    Public Sub ExecuteNonQuery() Implements ITikCommand.ExecuteNonQuery
        moConnection.Talk(msWords)
    End Sub
End Class

Friend Class TikReSentence
    Implements ITikReSentence
    Private moWords As New Dictionary(Of String, String)

    ''' <summary>
    ''' Keeps the "=name=value" words of a reply.
    ''' </summary>
    Public Sub New(sReply As List(Of String))
        For Each sWord As String In sReply
            Dim iEquals As Integer = sWord.IndexOf("=", 1)
            If sWord.StartsWith("=") AndAlso iEquals > 0 Then moWords(sWord.Substring(1, iEquals - 1)) = sWord.Substring(iEquals + 1)
        Next
    End Sub

    Public ReadOnly Property Words As Dictionary(Of String, String) Implements ITikReSentence.Words
        Get
            Return moWords
        End Get
    End Property

    Public Function GetResponseField(fieldName As String) As String Implements ITikReSentence.GetResponseField
        Dim sValue As String = Nothing
        moWords.TryGetValue(fieldName, sValue)
        Return sValue
    End Function

    Public Function GetId() As String Implements ITikReSentence.GetId
        Return GetResponseField(".id")
    End Function
End Class
