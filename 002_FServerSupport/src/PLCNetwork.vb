Public Class PLCNetwork
    ' Substitution table of 78 key bytes; supply the key values here.
    Dim code1() As Byte = New Byte(77) {}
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
