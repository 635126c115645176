Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports WindowsApplication1
Imports Xunit

' Starts the PLC webserver stand-in on a free port of this machine, with the user samples, the
' password 1234 and the input channels 3C and A5, or the channels given.
Public Class PLCWebserverFixture
    Implements IDisposable

    ''' <summary>
    ''' Picked once for each fixture: the stub is started on this port, and the tests reach it
    ''' through the fixture.
    ''' </summary>
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly server As Process

    Public Sub New()
        Me.New("3CA5")
    End Sub

    Friend Sub New(ByVal channels As String)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PLCWebserver.exe")
        ' The stub runs under mono with the port, user, password and channels as its four
        ' arguments, the same login that the tests type into the form.
        server = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {Port} samples 1234 {channels}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stub prints this line only after its listener has started, so waiting for it keeps
        ' the first connection from being refused.
        server.StandardOutput.ReadLine() ' "Listening on ...", once it takes connections
    End Sub

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the system pick an unused port, which is read back and then released for the
        ' caller.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.Dispose()
    End Sub
End Class

Public Class Form1Tests
    Implements IClassFixture(Of PLCWebserverFixture)

    Private ReadOnly server As PLCWebserverFixture

    Public Sub New(ByVal server As PLCWebserverFixture)
        Me.server = server
    End Sub

    ' Fills in the form's fields as a user would, clicks Connect and returns the log box.
    Private Shared Function Connect(ByVal port As Integer, ByVal password As String) As String
        Using form As New Form1
            form.Show()
            form.Controls("IPAddr").Text = "127.0.0.1"
            form.Controls("PortNo").Text = port.ToString
            form.Controls("password").Text = password
            ' The click is handled before PerformClick returns, so the log is complete when it is
            ' read, and it is read before Using disposes the form.
            CType(form.Controls("Button1"), Button).PerformClick()
            Return form.Controls("TextBox1").Text
        End Using
    End Function

    <Fact>
    Public Sub ConnectLogsInAndReadsThePLC()
        Dim log As String = Connect(server.Port, "1234")
        Assert.Contains("Received:OK-1", log)
        ' The characters of @01RI00 XOR to 5A, as do those of @01IR; XOR with 3 and C gives 2A,
        ' and XOR with A and 5 after that gives 5E.
        Assert.Contains("Sent:@01RI005A*" & vbCrLf & "Received:@01RI3C2A*", log)
        Assert.Contains("Sent:@01IR5A*" & vbCrLf & "Received:@01IR3CA55E*", log)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedAndNoCommandIsSent()
        ' The stub reads both login lines before it sends NG, and after that reply the form must
        ' send no command.
        Dim log As String = Connect(server.Port, "1235")
        Assert.Contains("Received:NG Login refused", log)
        Assert.DoesNotContain("Sent:", log)
    End Sub

    <Fact>
    Public Sub NoServerShowsTheSocketException()
        ' The port was just released, so nothing listens on it and the connection fails.
        Assert.Contains("SocketException", Connect(PLCWebserverFixture.FreePort(), "1234"))
    End Sub

    <Fact>
    Public Sub ReplyLongerThanOneReadIsReadWhole()
        ' 70 channels make a 150-byte IR reply, which takes both of sendOnce's reads.
        Dim channels As String = "3CA5" & New String("0"c, 136)
        Using longServer As New PLCWebserverFixture(channels)
            ' The 136 zeros cancel out in pairs under XOR, so the FCS stays 5E, as in the short
            ' reply.
            Assert.Contains("Received:@01IR" & channels & "5E*", Connect(longServer.Port, "1234"))
        End Using
    End Sub

    <Fact>
    Public Sub FrameCheckSequence()
        Dim form As New Form1
        Assert.Equal("@01IR5A*", form.appendFCS(1, "IR"))
        Assert.True(form.verifyFCS("@01IR3CA55E*"))
        ' Changing 5 to 4 makes the data XOR to 5F, so the trailing 5E no longer matches.
        Assert.False(form.verifyFCS("@01IR3CA45E*"))
    End Sub
End Class
