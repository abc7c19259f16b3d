' A stand-in for the web that the program talks to (the short-link services, the y.vu pages and the
' update counter), which can't be reached here. It is not part of the program. Started with
' "WebStandIn.exe PORT TABLEFILE", it listens on 127.0.0.1:PORT as the HTTP proxy that the program is
' given (http_proxy), so every request line holds the whole address. Each line of the table is
' "address answer": an address on a y.vu host gets a page that holds "url":"answer", an http(s) answer
' is a 301 redirect to it, any other answer is sent as the page's text; an address that is some
' entry's answer gets a short page, and any other address 404.
Public Module WebStandIn

    Sub Main(ByVal args As String())
        Start(CInt(args(0)), File.ReadAllLines(args(1)))
        Console.WriteLine("Web stand-in on 127.0.0.1:" & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Function Start(ByVal port As Integer, ByVal table As String()) As Sockets.TcpListener
        Dim answers As New Dictionary(Of String, String)
        For Each line As String In table
            Dim parts As String() = line.Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 2 Then
                Dim answer As String = parts(1).Trim()
                If IsAddress(answer) Then answer = New Uri(answer).AbsoluteUri
                answers(New Uri(parts(0)).AbsoluteUri) = answer
            End If
        Next

        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Do
                    Using client As Sockets.TcpClient = listener.AcceptTcpClient()
                        Answer(client.GetStream(), answers)
                    End Using
                Loop
            End Sub)
        serve.IsBackground = True
        serve.Start()
        Return listener
    End Function

    Private Sub Answer(ByVal stream As Stream, ByVal answers As Dictionary(Of String, String))
        Dim reader As New StreamReader(stream)
        ' The request line of a proxy request: "GET http://host/path HTTP/1.1"; the headers are skipped.
        Dim address As New Uri(reader.ReadLine().Split(" "c)(1))
        Do While reader.ReadLine() <> String.Empty
        Loop

        Dim status As String = "200 OK"
        Dim header As String = String.Empty
        Dim text As String = String.Empty
        Dim answer As String = Nothing
        If answers.TryGetValue(address.AbsoluteUri, answer) Then
            If address.Host = "y.vu" OrElse address.Host.EndsWith(".y.vu") Then
                text = "{""url"":""" & answer & """}"
            ElseIf IsAddress(answer) Then
                status = "301 Moved Permanently"
                header = "Location: " & answer & vbCrLf
            Else
                text = answer
            End If
        ElseIf answers.ContainsValue(address.AbsoluteUri) Then
            text = "Landed on " & address.AbsoluteUri
        Else
            status = "404 Not Found"
        End If

        Dim writer As New StreamWriter(stream)
        writer.Write("HTTP/1.0 " & status & vbCrLf & header & "Content-Length: " & System.Text.Encoding.UTF8.GetByteCount(text) & vbCrLf &
                     "Connection: close" & vbCrLf & vbCrLf & text)
        writer.Flush()
    End Sub

    Private Function IsAddress(ByVal answer As String) As Boolean
        Return answer.StartsWith("http://") OrElse answer.StartsWith("https://")
    End Function

End Module
