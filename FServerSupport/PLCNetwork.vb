''' <summary>
''' Turns a string into a scrambled string three times its length by mapping each character to
''' positions in a fixed 78-entry byte table. Each character's code minus 32 becomes a table index,
''' halved until below 77 and raised to at least 1. The bytes at that index and at its two
''' neighbours fill three equal blocks of the result. An empty input gives an empty string.
''' </summary>
Public Class PLCNetwork
    ' Substitution table of 78 key bytes.
    Dim keyTable() As Byte = New Byte(77) {42, 89, 59, 103, 100, 113, 96, 93, 53, 111, 65, 40, 110,
        39, 92, 97, 72, 106, 85, 73, 37, 88, 105, 50, 77, 49,
        51, 125, 95, 57, 86, 36, 115, 121, 62, 47, 71, 46, 66,
        79, 84, 117, 119, 56, 35, 82, 69, 98, 61, 114, 43, 122,
        83, 41, 34, 55, 76, 126, 60, 78, 44, 67, 63, 91, 45,
        123, 120, 116, 75, 33, 81, 112, 38, 54, 94, 80, 64, 109}
    Public Function encrypt(ByVal instr As String) As String
        Dim keyIndex As Integer, charCode As Integer
        Dim charIndex As Integer
        Dim msglen As Integer
        msglen = instr.Length
        Dim result(0 To msglen * 3 - 1) As Byte
        For charIndex = 0 To msglen - 1
            charCode = Asc(instr(charIndex))
            keyIndex = charCode - 32
            ' Halving uses "/" then stores to Integer, rounding halves to even: code 200 gives
            ' 168, then 84, then 42. The bound keeps keyIndex + 1 inside the table.
            While keyIndex >= keyTable.Length() - 1
                keyIndex = keyIndex / 2
            End While
            ' Codes at or below 33 all map to index 1, so keyIndex - 1 never goes below zero.
            If keyIndex < 1 Then
                keyIndex = 1
            End If
            result(charIndex) = keyTable(keyIndex)
            result(charIndex + msglen) = keyTable(keyIndex - 1)
            result(charIndex + msglen * 2) = keyTable(keyIndex + 1)
        Next
        Return System.Text.Encoding.ASCII.GetString(result)
    End Function
End Class
