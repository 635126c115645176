' Stand-in for the PLC webserver, a device that this machine lacks. It serves the client's login
' and its RI and IR commands on 127.0.0.1, one connection after another, until it is stopped.
' Usage: PLCWebserver.exe [port] [username] [password] [input channel bytes, two hex digits each]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports FServerSupport

Module PLCWebserver

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 9080)
        Dim usr As String = If(args.Length > 1, args(1), "samples")
        Dim pw As String = If(args.Length > 2, args(2), "1234")
        Dim channels As String = If(args.Length > 3, args(3).ToUpper, "00")

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), usr, New PLCNetwork().encrypt(pw), channels)
                Catch ex As IOException
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Sub Serve(ByVal stream As NetworkStream, ByVal usr As String, ByVal encryptedPW As String, ByVal channels As String)
        Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
        reader.ReadLine() ' the request, "GET /TLcomm"
        ' Or, not OrElse: all three lines are read before a refusal, so none is left unread at close.
        If reader.ReadLine() <> usr Or reader.ReadLine() <> encryptedPW Then
            Send(stream, "NG Login refused")
            Return
        End If
        Send(stream, "OK-1")

        Dim command As String = reader.ReadLine()
        Do While command IsNot Nothing
            Dim reply As String = Answer(command, channels)
            If reply IsNot Nothing Then Send(stream, reply)
            command = reader.ReadLine()
        Loop
    End Sub

    Sub Send(ByVal stream As NetworkStream, ByVal line As String)
        Dim buffer As Byte() = Text.Encoding.ASCII.GetBytes(line & vbCrLf)
        stream.Write(buffer, 0, buffer.Length)
    End Sub

    ' A frame is "@", two hex ID digits, a two-letter header, data, the FCS (the XOR of all that
    ' as two hex digits) and "*". Frames whose FCS fails, and commands it does not know, get no reply.
    Function Answer(ByVal frame As String, ByVal channels As String) As String
        Dim star As Integer = frame.IndexOf("*"c)
        If star < 7 OrElse FCS(frame.Substring(0, star - 2)) <> frame.Substring(star - 2, 2) Then
            Return Nothing
        End If
        Dim header As String = frame.Substring(0, 5)
        Dim data As String
        Select Case frame.Substring(3, 2)
            Case "RI"
                Dim channel As Integer
                If Not Integer.TryParse(frame.Substring(5, star - 7), Globalization.NumberStyles.HexNumber, Nothing, channel) _
                    OrElse channel * 2 + 2 > channels.Length Then
                    Return Nothing
                End If
                data = channels.Substring(channel * 2, 2)
            Case "IR"
                data = channels
            Case Else
                Return Nothing
        End Select
        Return header & data & FCS(header & data) & "*"
    End Function

    Function FCS(ByVal text As String) As String
        Dim xor8 As Integer = 0
        For Each c As Char In text
            xor8 = xor8 Xor AscW(c)
        Next
        Return xor8.ToString("X2")
    End Function
End Module
