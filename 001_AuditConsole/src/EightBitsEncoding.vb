Module EightBitsEncoding
    'This was done to manipulate the lar / utf-16 data stored in the XML docs on W98 agents

    Public Function GetBytesFromString(ByVal iString As String) As Byte()
        ' Maps each character to one byte by its code; Bytes(StrLen) declares StrLen + 1 elements,
        ' so the result ends with an extra zero byte, e.g. "AB" gives 65, 66, 0.
        Dim i As Integer
        Dim StrLen As Integer = iString.Length
        Dim Bytes(StrLen) As Byte
        Dim charWord As Char
        Try
            For i = 0 To StrLen - 1
                charWord = iString.Chars(i)
                Bytes(i) = Convert.ToByte(charWord)
            Next
        Catch ex As Exception
            ' A character above 255 makes Convert.ToByte throw; after the message box the bytes
            ' converted so far are returned and the rest stay zero.
            MessageBox.Show(ex.Message)
        End Try
        Return Bytes
    End Function
    'Overloaded function to copy only selected bytes
    Public Sub GetBytesFromString(ByVal iString As String, _
                                  ByVal charIndx As Integer, ByVal charCount As Integer, _
                                  ByVal Bytes() As Byte, ByVal offset As Integer)
        ' Copies charCount + 1 bytes, the selected characters plus the trailing zero added by the
        ' other overload, so Bytes needs room through offset + charCount.
        Dim tmpStr As String
        Dim tmpBytes() As Byte
        Dim i As Integer

        tmpStr = iString.Substring(charIndx, charCount)
        tmpBytes = GetBytesFromString(tmpStr)

        For i = 0 To charCount
            Bytes(i + offset) = tmpBytes(i)
        Next
    End Sub


    ''' <summary>
    ''' Turns each byte into the character with that code and stops at the first zero byte or at the
    ''' end of the array.
    ''' </summary>
    Public Function GetStringFromBytes(ByVal iBytes() As Byte) As String
        Dim ByteLen As Integer = iBytes.Length
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder

        For i = 0 To ByteLen - 1
            If iBytes(i) <> 0 Then
                sb.Append(Convert.ToChar(iBytes(i)))
            Else
                Exit For
            End If
        Next
        Return sb.ToString()
    End Function
    'Added to return the bytes as a string till Length irrespective of nulls
    'Added to return the bytes as a string till Length if nulls not to be ignored

    Public Function GetStringFromBytes(ByVal iBytes() As Byte, ByVal Offset As Integer, ByVal Length As Integer, ByVal KeepNulls As Boolean) As String
        ' With KeepNulls all Length bytes from Offset are read, zeros included; otherwise reading
        ' stops at the first zero. Offset + Length must stay within the array.
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder

        i = 0
        If KeepNulls Then
            Do While (i < Length)
                sb.Append(Convert.ToChar(iBytes(i + Offset)))
                i = i + 1
            Loop
        Else
            Do While (i < Length) AndAlso (iBytes(i + Offset) <> 0)
                sb.Append(Convert.ToChar(iBytes(i + Offset)))
                i = i + 1
            Loop

        End If
        Return sb.ToString()
    End Function

End Module
