Imports System.Net.Sockets
Imports System.Text
Imports FServerSupport

Public Class Form1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim client As TcpClient = Nothing
        Try

            'open connection to remote hosts
            TextBox1.AppendText("Contacting PLC Webserver: " & IPAddr.Text & ":" _
                                & PortNo.Text & vbCrLf)
            client = New TcpClient(IPAddr.Text, PortNo.Text)
            Dim stream As NetworkStream = client.GetStream

            ' check response time of > 1 second
            stream.ReadTimeout = 1000
            ' Open connection to PLC
            Dim cmd As String
            Dim response As String

            response = ConnectToServer(stream, username.Text, password.Text)
            TextBox1.AppendText("Received:" & response & vbCrLf)

            If response.Length >= 4 Then
                ' Commands are sent only after the login reply starts with "OK-1".
                If response.Substring(0, 4) = "OK-1" Then
                    cmd = appendFCS(1, "RI00")
                    response = sendCommand(stream, cmd)
                    TextBox1.AppendText("Sent:" & cmd & vbCrLf)
                    TextBox1.AppendText("Received:" & response & vbCrLf)

                    cmd = appendFCS(1, "IR")
                    response = sendCommand(stream, cmd)
                    TextBox1.AppendText("Sent:" & cmd & vbCrLf)
                    TextBox1.AppendText("Received:" & response & vbCrLf)
                End If
            End If

        Catch ex As SocketException
            Console.WriteLine("SocketException: {0}", ex)
            TextBox1.AppendText(ex.ToString)
        Finally
            ' Closing the client closes its stream too.
            If client IsNot Nothing Then client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Connect to the PLC server and log in with username and encrypted password
    ''' </summary>
    ''' <param name="stream">network TCP stream return network for full duplex connections</param>
    ''' <param name="usr">Username</param>
    ''' <param name="pw">Plain text password</param>
    ''' <returns>returns error string or return string from server - OK-1 if valid</returns>
    ''' <remarks>DO NOT issue commands until ConnectToServer has returned a valid reply. 
    ''' Only after a valid reply should commands be sent.
    ''' </remarks>
    Function ConnectToServer(ByRef stream As NetworkStream, ByVal usr As String, ByVal pw As String) As String
        Dim cmd As String
        Dim reply As String
        Dim firstRead As Integer

        Try
            ' Request raw TCP stream
            ' encrypt password
            Dim PLCConnection As New PLCNetwork
            ' The login frame is three CRLF-terminated lines: request, username and encrypted
            ' password.
            cmd = "GET /TLcomm" & vbCrLf & usr & vbCrLf & PLCConnection.encrypt(pw) & vbCrLf
            Dim writebuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(cmd)

            ' send TCP 
            Dim readbuffer(127) As Byte
            stream.Write(writebuffer, 0, writebuffer.Length)
            firstRead = stream.Read(readbuffer, 0, readbuffer.Length)
            reply = System.Text.Encoding.ASCII.GetString(readbuffer, 0, firstRead)

            ' Read past the second authentication string, which is not checked
            If stream.DataAvailable Then
                stream.Read(readbuffer, 0, readbuffer.Length)
            End If

            Return reply
        Catch ex As IO.IOException
            Dim err As String = "No response from server"
            Console.WriteLine(err)
            Return err
        End Try
    End Function

    ''' <summary>
    ''' Call SendOnce up to three times and return valid reply if connection was 
    ''' successful and checksum was verified
    ''' </summary>
    ''' <param name="stream">Network TCP stream</param>
    ''' <param name="command">command string that has a valid FCS</param>
    ''' <returns>Return response matching original command, or empty string if no valid reply</returns>
    Function sendCommand(ByRef stream As NetworkStream, ByVal command As String) As String
        ' Each attempt writes the command again. A timeout reply ("No response from server") fails
        ' the prefix check, so it is retried.
        For i As Integer = 1 To 3
            Dim responseCmd = sendOnce(stream, command)
            If responseCmd.Length > 5 Then
                ' The first five characters ("@", the two hex ID digits and two command
                ' characters) must match, which ties the reply to this command. For "@01RI00..."
                ' that prefix is "@01RI".
                If (responseCmd.Substring(0, 5) = command.Substring(0, 5) And verifyFCS(responseCmd)) Then
                    Return responseCmd
                End If
            End If
        Next
        ' An empty string means none of the three attempts returned a matching, verified frame.
        Return ""
    End Function

    ''' <summary>
    ''' SendOnce - Attempts to send a command to the server. Will write and read single buffer
    ''' twice. Sequence is: Write; Read; Read. Allows for 1 second timeout on readin each buffer.
    ''' </summary>
    ''' <remarks>Does not check for FCS.</remarks>
    Function sendOnce(ByRef stream As NetworkStream, ByVal command As String) As String
        Dim firstRead, secondRead As Integer

        Try
            Dim readbuffer(127) As Byte
            Dim readbuffer2(127) As Byte

            Dim writebuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(command & vbCrLf)
            stream.Write(writebuffer, 0, writebuffer.Length)

            firstRead = stream.Read(readbuffer, 0, readbuffer.Length)
            If firstRead = 0 Then
                Return ""
            End If

            ' A reply that does not end in a line feed gets one more read. Only two reads are ever
            ' made, so a longer reply arrives cut short.
            If readbuffer(firstRead - 1) <> &HA Then
                secondRead = stream.Read(readbuffer2, 0, readbuffer2.Length)
            End If

            ' secondRead stays 0 when the second read was skipped, so this loop only runs to append
            ' the second chunk after the first, once readbuffer has room for both.
            ReDim Preserve readbuffer(firstRead + secondRead - 1)
            For i As Integer = 0 To secondRead - 1
                readbuffer(firstRead + i) = readbuffer2(i)
            Next
            Return System.Text.Encoding.ASCII.GetString(readbuffer, 0, firstRead + secondRead)

        Catch ex As IO.IOException
            Dim err As String = "No response from server"
            Console.WriteLine(err)
            Return err
        End Try

    End Function

    ''' <summary>
    ''' appendFCS
    ''' Append frame check string to a PLC command string. Returns command string
    ''' with appended FCS. Creates 8-bit header. Computes 8-bit XOR of the
    ''' characters of the command string.
    ''' </summary>
    ''' <param name="ID">8-bit command ID for tracking response messages</param>
    ''' <param name="cmd">ascii command string</param>
    ''' <returns>returns cmd with appended FCS. Must be ASCII encoded!</returns>
    ''' <remarks>Expects ID as a HEX byte converted to base 10</remarks>
    Function appendFCS(ByRef ID As Short, ByRef cmd As String) As String
        ' Pads the ID to two hex digits, so 1 becomes "01". IDs above &HFF give more than two
        ' digits.
        Dim str As String = Hex(ID)
        If Len(str) = 1 Then
            str = "0" & str
        End If
        cmd = "@" & str & cmd

        ' The checksum covers "@", the ID and the command, but not the "*". For "@01IR" it is 40
        ' xor 30 xor 31 xor 49 xor 52 = 5A (hex), giving "@01IR5A*".
        str = Hex(computeFCS(cmd))
        If Len(str) = 1 Then
            str = "0" & str
        End If
        cmd = cmd & str & "*"
        Return cmd
    End Function

    ''' <summary>
    ''' computeFCS
    ''' Compute exclusive OR of the first character of cmd and the next character in cmd,
    ''' XOR the result with the next character in cmd and iterate until the end
    ''' of cmd.
    ''' </summary>
    ''' <param name="cmd">Command string</param>
    ''' <returns>returns 8 bits XOR</returns>
    Function computeFCS(ByRef cmd As String) As Integer
        Dim cmdLen As Short = Len(cmd)
        ' cmd must not be empty, because Asc of an empty string throws.
        Dim xor8 As Short = Asc(Mid(cmd, 1, 1))
        For i As Short = 2 To cmdLen
            xor8 = xor8 Xor Asc(Mid(cmd, i, 1))
        Next

        Return xor8
    End Function

    ''' <summary>
    ''' verifyFCS
    ''' Verify FCS of response from PLC
    ''' </summary>
    ''' <param name="str">FCS-appended PLC response</param>
    ''' <returns>Return <true>True</true> if FCS is valid</returns>
    Function verifyFCS(ByRef str As String) As Boolean
        ' Only the first "*" counts. The two characters before it are the hex checksum, and
        ' everything before those is checked.
        Dim starPos As Integer = str.IndexOf("*"c)
        If starPos < 2 Then
            Return False
        End If
        Dim beforeStar As String = str.Substring(0, starPos)
        Dim xor8 As Integer = Val("&h" & beforeStar.Substring(beforeStar.Length - 2, 2))

        If xor8 = computeFCS(beforeStar.Substring(0, beforeStar.Length - 2)) Then
            Return True
        End If
        Return False
    End Function
End Class
