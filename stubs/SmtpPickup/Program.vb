' Stand-in for the mail server (SMTP) that 005_TTS eLib.SendMail sends to: the host comes from
' tblEmailServerInfo (127.0.0.1), and Mono's SmtpClient does not apply Web.config's pickup-folder
' delivery. Plain SMTP on 127.0.0.1 (port from the first argument, default 25); each message
' received is written, as sent, into a file <guid>.eml in the folder of the second argument
' (default /tmp/DalmeNex/mail), the folder that Web.config's specifiedPickupDirectory names.
Module Program

    Sub Main(ByVal args As String())
        Dim intPort As Integer = If(args.Length > 0, CInt(args(0)), 25)
        Dim strFolder As String = If(args.Length > 1, args(1), "/tmp/DalmeNex/mail")
        Directory.CreateDirectory(strFolder)
        Dim objListener As New TcpListener(IPAddress.Loopback, intPort)
        objListener.Start()
        Console.WriteLine("SMTP stand-in on 127.0.0.1:" & intPort & ", mail into " & strFolder)
        Do
            Dim objClient As TcpClient = objListener.AcceptTcpClient()
            Threading.Tasks.Task.Run(Sub() Serve(objClient, strFolder))
        Loop
    End Sub

    Private Sub Serve(ByVal objClient As TcpClient, ByVal strFolder As String)
        Try
            Using objClient
                Dim objStream As NetworkStream = objClient.GetStream()
                Dim objReader As New StreamReader(objStream, Encoding.ASCII)
                Dim objWriter As New StreamWriter(objStream, Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
                objWriter.WriteLine("220 localhost SMTP stand-in")
                Dim sbHeader As New StringBuilder
                Do
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim strCommand As String = strLine.ToUpperInvariant()
                    If strCommand.StartsWith("EHLO") OrElse strCommand.StartsWith("HELO") Then
                        objWriter.WriteLine("250 localhost")
                    ElseIf strCommand.StartsWith("MAIL FROM:") OrElse strCommand.StartsWith("RCPT TO:") Then
                        sbHeader.Append("X-" & strLine.Substring(0, 4).ToUpperInvariant() & ": " & strLine.Substring(strLine.IndexOf(":"c) + 1).Trim() & vbCrLf)
                        objWriter.WriteLine("250 OK")
                    ElseIf strCommand = "DATA" Then
                        objWriter.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                        Dim sbData As New StringBuilder(sbHeader.ToString())
                        Do
                            Dim strData As String = objReader.ReadLine()
                            If strData Is Nothing OrElse strData = "." Then Exit Do
                            sbData.Append(If(strData.StartsWith(".."), strData.Substring(1), strData) & vbCrLf)
                        Loop
                        File.WriteAllText(Path.Combine(strFolder, Guid.NewGuid().ToString() & ".eml"), sbData.ToString())
                        sbHeader.Clear()
                        objWriter.WriteLine("250 OK queued")
                    ElseIf strCommand = "RSET" Then
                        sbHeader.Clear()
                        objWriter.WriteLine("250 OK")
                    ElseIf strCommand = "QUIT" Then
                        objWriter.WriteLine("221 Bye")
                        Exit Do
                    ElseIf strCommand = "NOOP" Then
                        objWriter.WriteLine("250 OK")
                    Else
                        objWriter.WriteLine("502 Command not implemented")
                    End If
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
End Module
