Imports FServerSupport
Imports Xunit

Public Class PLCNetworkTests

    <Fact>
    Public Sub EncryptTellsPasswordsOfOneLengthApart()
        Dim plc As New PLCNetwork
        Dim right As String = plc.encrypt("1234")
        Dim wrong As String = plc.encrypt("1235")

        Assert.NotEqual(right, wrong)
        For Each encrypted As String In {right, wrong}
            Assert.Equal(12, encrypted.Length)
            ' Codes 33 to 126 are the printable ASCII characters other than space, so no encrypted
            ' password holds a line break that would split its login line.
            Assert.All(encrypted, Sub(c) Assert.InRange(AscW(c), 33, 126))
        Next
    End Sub
End Class
