Public Class PLCNetwork
    ' Substitution table of 78 key bytes.
    Dim code1() As Byte = New Byte(77) {42, 89, 59, 103, 100, 113, 96, 93, 53, 111, 65, 40, 110,
        39, 92, 97, 72, 106, 85, 73, 37, 88, 105, 50, 77, 49,
        51, 125, 95, 57, 86, 36, 115, 121, 62, 47, 71, 46, 66,
        79, 84, 117, 119, 56, 35, 82, 69, 98, 61, 114, 43, 122,
        83, 41, 34, 55, 76, 126, 60, 78, 44, 67, 63, 91, 45,
        123, 120, 116, 75, 33, 81, 112, 38, 54, 94, 80, 64, 109}
    Public Function encrypt(ByVal instr As String) As String
        Dim retstr As String
        Dim zbyte As Integer, intd As Integer
        Dim zIndex As Integer
        Dim msglen As Integer
        msglen = instr.Length
        Dim result(0 To msglen * 3 - 1) As Byte
        For zIndex = 0 To msglen - 1
            intd = Asc(instr(zIndex))
            zbyte = intd - 32
            While zbyte >= code1.Length() - 1
                zbyte = zbyte / 2
            End While
            If zbyte < 1 Then
                zbyte = 1
            End If
            result(zIndex) = code1(zbyte)
            result(zIndex + msglen) = code1(zbyte - 1)
            result(zIndex + msglen * 2) = code1(zbyte + 1)
        Next
        retstr = System.Text.Encoding.ASCII.GetString(result)
        Return retstr
    End Function
End Class
