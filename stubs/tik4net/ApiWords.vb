' Stands in for tik4net's wire layer: the words and sentences of the RouterOS API. Also linked
' into RouterStandIn, which answers with the same words.
Friend Module ApiWords

    ''' <summary>
    ''' Writes the words, each after its length, and the empty word that ends the sentence.
    ''' </summary>
    Public Sub WriteSentence(oStream As IO.Stream, sWords As IEnumerable(Of String))
        Dim myBytes As New List(Of Byte)
        For Each sWord As String In sWords
            Dim bWord As Byte() = Text.Encoding.UTF8.GetBytes(sWord)
            myBytes.AddRange(EncodeLength(bWord.Length))
            myBytes.AddRange(bWord)
        Next
        myBytes.Add(0)
        oStream.Write(myBytes.ToArray, 0, myBytes.Count)
        oStream.Flush()
    End Sub

    ''' <summary>
    ''' Reads the words up to the empty one; Nothing when the other side has closed.
    ''' </summary>
    Public Function ReadSentence(oStream As IO.Stream) As List(Of String)
        Dim myWords As New List(Of String)
        Do
            Dim iLength As Integer = ReadLength(oStream)
            If iLength < 0 Then Return Nothing
            If iLength = 0 Then Return myWords
            myWords.Add(Text.Encoding.UTF8.GetString(ReadBytes(oStream, iLength)))
        Loop
    End Function

    ' Below 0x80 one byte; then 2, 3 and 4 bytes with 10, 110 and 1110 on top; else 0xF0 and 4 bytes.
    Private Function EncodeLength(iLength As Integer) As Byte()
        Dim bLength As Byte() = BitConverter.GetBytes(CUInt(iLength))
        Array.Reverse(bLength)
        If iLength < &H80 Then Return {bLength(3)}
        If iLength < &H4000 Then Return {bLength(2) Or &H80, bLength(3)}
        If iLength < &H200000 Then Return {bLength(1) Or &HC0, bLength(2), bLength(3)}
        If iLength < &H10000000 Then Return {bLength(0) Or &HE0, bLength(1), bLength(2), bLength(3)}
        Return {&HF0, bLength(0), bLength(1), bLength(2), bLength(3)}
    End Function

    Private Function ReadLength(oStream As IO.Stream) As Integer
        Dim iFirst As Integer = oStream.ReadByte()
        If iFirst < 0 Then Return -1
        Dim iMore As Integer
        If (iFirst And &H80) = 0 Then
            Return iFirst
        ElseIf (iFirst And &HC0) = &H80 Then
            iMore = 1 : iFirst = iFirst And &H3F
        ElseIf (iFirst And &HE0) = &HC0 Then
            iMore = 2 : iFirst = iFirst And &H1F
        ElseIf (iFirst And &HF0) = &HE0 Then
            iMore = 3 : iFirst = iFirst And &HF
        Else
            iMore = 4 : iFirst = 0
        End If
        Dim iLength As Integer = iFirst
        For Each bNext As Byte In ReadBytes(oStream, iMore)
            iLength = (iLength << 8) Or bNext
        Next
        Return iLength
    End Function

    Private Function ReadBytes(oStream As IO.Stream, iCount As Integer) As Byte()
        Dim bRead(iCount - 1) As Byte
        Dim iDone As Integer = 0
        While iDone < iCount
            Dim iNow As Integer = oStream.Read(bRead, iDone, iCount - iDone)
            If iNow <= 0 Then Throw New IO.EndOfStreamException("The router closed the connection")
            iDone += iNow
        End While
        Return bRead
    End Function
End Module
