Public Class Decode_class
    Private msModuleName As String = "Decode_class"
    Private mArray As Object
    Private miOffset As Integer


    ''' <summary>
    ''' KeyOffset is converted to Integer. KeyArray must hold at least KeyOffset + 15 bytes.
    ''' </summary>
    Public Sub New(KeyArray As Object, KeyOffset As Object)
        mArray = KeyArray
        miOffset = KeyOffset
    End Sub
    ''' <summary>
    ''' Returns an empty string on failure; errors are logged, not thrown.
    ''' </summary>
    Public Function DecodeMyArray() As String
        Dim sDecodeArray As String = ""
        Try
            sDecodeArray = DecodeProductKey2()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DecodeMyArray", ex.Message, Erl())
        End Try
        Return sDecodeArray
    End Function
    Public Sub Dispose()
        mArray = Nothing
        miOffset = Nothing
        MyBase.Finalize()
    End Sub
    Private Function DecodeProductKey2() As String
        Dim iLastOne As Integer
        Dim sChars As String = ""
        Dim sKeyOutput As String = ""
        DecodeProductKey2 = ""

        Try
            If Not IsArray(mArray) Then Exit Try

            'Offset 0x34 contains the extra high bit
            Dim iLastHighBit As Object = BitShiftRight(mArray(miOffset + 14), 3) And 1
            mArray(miOffset + 14) = (mArray(miOffset + 14) And &HF7) Or BitShiftLeft(iLastHighBit And 2, 2)

            ' Counts down from 24 to 0, giving 25 characters.
            Dim iCharIndex As Integer = 24
            sChars = "BCDFGHJKMPQRTVWXY2346789"
            sKeyOutput = ""
            Do While iCharIndex > -1
                Dim intTemp As Integer = 0
                ' The 15 bytes form one number with byte 14 most significant. Each pass divides it
                ' by 24 in place, and the remainder picks the next character from the right. This
                ' overwrites the caller's array, so decode each copy once.
                For iPos As Integer = 14 To 0 Step -1
                    intTemp = BitShiftLeft(intTemp, 8)
                    intTemp = mArray(iPos + miOffset) + intTemp
                    mArray(iPos + miOffset) = Int(intTemp / 24)
                    intTemp = intTemp Mod 24
                Next
                iCharIndex = iCharIndex - 1
                sKeyOutput = Mid(sChars, intTemp + 1, 1) & sKeyOutput
                iLastOne = intTemp
            Loop
            'Insert N on the first place in the sequence, because BZCD Algorithm can't deliver result of 0
            If iLastHighBit = 1 Then
                ' Drops the first character and puts N after the first iLastOne characters. For
                ' example, iLastOne = 3 keeps characters 2-4, then N, then the last 21, so the
                ' length stays 25.
                sKeyOutput = Mid(sKeyOutput, 2, iLastOne) & "N" & Right(sKeyOutput, Len(sKeyOutput) - (iLastOne + 1))
            End If
            'Insert Dashes
            sKeyOutput = Mid(sKeyOutput, 1, 5) & "-" & Mid(sKeyOutput, 6, 5) & "-" & Mid(sKeyOutput, 11, 5) & "-" & Mid(sKeyOutput, 16, 5) & "-" & Mid(sKeyOutput, 21, 5)
            DecodeProductKey2 = sKeyOutput
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadMyVersion", ex.Message, Erl())
        End Try
    End Function
    Private Function BitShiftLeft(intValue As Object, intShift As Object) As Object
        BitShiftLeft = Nothing
        Try
            BitShiftLeft = intValue * 2 ^ intShift
        Catch ex As Exception

        End Try
    End Function

    Private Function BitShiftRight(intValue As Object, intShift As Object) As Object
        BitShiftRight = Nothing
        Try
            BitShiftRight = Int(intValue / (2 ^ intShift))
        Catch ex As Exception

        End Try
    End Function
End Class
