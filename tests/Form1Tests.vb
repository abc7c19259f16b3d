' The jobs of Form1, run as a user runs them: its buttons are pressed and its dialogs answered.
' Every test's web is the stand-in, answering from the test's own table.
Public Class Form1Tests

    ''' <summary>
    ''' The update-counter address requested when the form opens. Tests pair it with a reply in the
    ''' table: "41" is expected to prompt for an update, while "40" or a non-number is expected to
    ''' stay silent.
    ''' </summary>
    Const Counter As String = "http://www.splinterware.com/cgi-bin/count_all_links.cgi?URL=http://update.example/upload.php"

    <Fact>
    Public Sub StartOpensTheMainWindow()
        ' An empty table makes WebStandIn answer 404 to every address sent through the default
        ' proxy, which is set before the program's entry point runs.
        Serve()
        ' The entry point runs on its own thread because it does not return while its window is
        ' open. This thread only watches and closes the window.
        Dim start As New Threading.Thread(Sub() GetType(Urlunshortener.Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
        start.Start()
        Dim window As Form = Nothing
        ' Polls for up to ten seconds. The Visible filter waits until the window is actually
        ' shown, not only created.
        Pump(10, Function()
                     window = Application.OpenForms.OfType(Of Urlunshortener.Form1)().FirstOrDefault(Function(f) f.Visible)
                     Return window IsNot Nothing
                 End Function)
        Assert.NotNull(window)
        ' The window belongs to the start thread, so Close goes through Invoke. Closing the main
        ' window should let the entry point return, which Join then expects within ten seconds.
        window.Invoke(Sub() window.Close())
        Assert.True(start.Join(10000))
    End Sub

    <Fact>
    Public Sub LoadAppendsEachLineOfTheChosenFile()
        Dim file As String = Path.Combine(TempFolder(), "links.txt")
        ' The lines are joined with vbLf alone. The box is expected to split them into exactly two
        ' lines.
        IO.File.WriteAllText(file, "http://bit.ly/one" & vbLf & "http://bit.ly/two")
        Using form As Urlunshortener.Form1 = Open()
            ' The answer is armed before the press because PerformClick opens a modal dialog and
            ' does not return until it closes. The timer acts from inside that dialog's loop.
            Answer(Sub(dialog) Choose(dialog, file))
            Press(form, "btnload")
            Assert.Equal({"http://bit.ly/one", "http://bit.ly/two"}, Find(Of RichTextBox)(form, "txttoshorten").Lines)
        End Using
    End Sub

    <Fact>
    Public Sub CancelledLoadReadsResultTxtInTheCurrentFolder()
        Dim before As String = Environment.CurrentDirectory
        ' The form is expected to read a relative result.txt, so the current folder is moved to a
        ' fresh one. Finally restores it so later tests see the old folder.
        Environment.CurrentDirectory = TempFolder()
        IO.File.WriteAllText("result.txt", "http://bit.ly/result")
        IO.File.WriteAllText("chosen.txt", "http://bit.ly/chosen")
        Try
            Using form As Urlunshortener.Form1 = Open()
                Answer(Sub(dialog) Choose(dialog, Path.GetFullPath("chosen.txt")))
                Press(form, "btnload")
                ' The second load is cancelled. The expected lines show result.txt appended after
                ' the line from the first, chosen file.
                Answer(Sub(dialog) dialog.CancelButton.PerformClick())
                Press(form, "btnload")
                Assert.Equal({"http://bit.ly/chosen", "http://bit.ly/result"}, Find(Of RichTextBox)(form, "txttoshorten").Lines)
            End Using
        Finally
            Environment.CurrentDirectory = before
        End Try
    End Sub

    <Fact>
    Public Sub UnshortenResolvesEachLineInOrder()
        ' tinyurl.com/chain redirects (301) to bit.ly/example, which redirects again to the
        ' landing page. y.vu gets a page holding "url". nope.example has no entry, so it gets 404
        ' and is expected to leave an empty resolved cell.
        Using form As Urlunshortener.Form1 = Open("http://tinyurl.com/chain http://bit.ly/example",
                                                  "http://bit.ly/example http://example.org/landing",
                                                  "http://y.vu/abc http://example.com/from-y-vu")
            ' Three lines end on one host, more than its two connections.
            Find(Of RichTextBox)(form, "txttoshorten").Text = "http://tinyurl.com/chain" & vbLf & "http://bit.ly/example" & vbLf & "http://bit.ly/example" & vbLf &
                                                              "http://y.vu/abc" & vbLf & "http://nope.example/x"
            Dim go As Button = Find(Of Button)(form, "btnunshorten")
            go.PerformClick()
            ' "Stop!" right after the click shows that the run goes on in the background. Pump
            ' then waits up to 20 seconds for "Go!".
            Assert.Equal("Stop!", go.Text)
            Pump(20, Function() go.Text = "Go!")

            Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
            Assert.Equal("Go!", go.Text)
            ' Cells reads only columns 0 and 1. Row 1, the repeated bit.ly line, is not checked.
            Assert.Equal({"http://tinyurl.com/chain", "http://example.org/landing"}, Cells(grid, 0))
            Assert.Equal({"http://bit.ly/example", "http://example.org/landing"}, Cells(grid, 2))
            Assert.Equal({"http://y.vu/abc", "http://example.com/from-y-vu"}, Cells(grid, 3))
            Assert.Equal({"http://nope.example/x", ""}, Cells(grid, 4))
        End Using
    End Sub

    <Fact>
    Public Sub GoAfterStopLeavesTheNewListToTheNewRun()
        ' The test answers the addresses on this listener itself, when it chooses.
        Dim held As New Sockets.TcpListener(IPAddress.Loopback, 0)
        held.Start()
        ' Port 0 lets the system pick a free port, read back from LocalEndpoint.
        Dim host As String = "http://127.0.0.1:" & CType(held.LocalEndpoint, IPEndPoint).Port
        Using form As Urlunshortener.Form1 = Open("http://bit.ly/example http://example.org/landing")
            Dim box As RichTextBox = Find(Of RichTextBox)(form, "txttoshorten")
            Dim go As Button = Find(Of Button)(form, "btnunshorten")
            box.Text = host & "/first"
            go.PerformClick()
            ' The first run's connection is accepted but not answered, so that run stays waiting
            ' on it.
            Dim first As Sockets.TcpClient = Accept(held)
            ' The second click stops the run. The third starts a new run on the new list.
            go.PerformClick()
            box.Text = host & "/second" & vbLf & "http://bit.ly/example"
            go.PerformClick()
            Dim second As Sockets.TcpClient = Accept(held)
            ' The stopped run's request ends while the new run still waits on its first line.
            Reply(first)
            ' One second of pumping lets the stopped run's finished request be handled before the
            ' new run's first line is answered.
            Pump(1)
            Reply(second)
            Pump(10, Function() go.Text = "Go!")
            Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
            ' Row 0 keeps the stopped run's address. Rows 1 and 2 hold the new list in order.
            Assert.Equal({host & "/first", host & "/second", "http://bit.ly/example"}, Enumerable.Range(0, 3).Select(Function(row) grid.Rows(row).Cells(0).Value))
        End Using
    End Sub

    <Fact>
    Public Sub UnshortenWithAnEmptyBoxAsksForLinks()
        Using form As Urlunshortener.Form1 = Open()
            Dim messages As New List(Of String)
            ' The box must be answered by a timer armed before the press, since a message box
            ' blocks the click.
            AnswerBoxes(messages, "OK")
            Press(form, "btnunshorten")
            Assert.Equal({"You forgot to load url's in the url textform"}, messages)
            Assert.Equal("Go!", Find(Of Button)(form, "btnunshorten").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheResolvedColumnAsText()
        ' The resolved column is written as plain text, so the semicolon in the second value
        ' stays.
        Assert.Equal({"http://example.org/landing", "http://example.org/a;b"}, SaveGrid("btnsave", "saved.txt").Take(2))
    End Sub

    <Fact>
    Public Sub SaveAsCsvWritesTheHeaderAndStripsTheDelimiter()
        ' Expected: a header line, ";" between the columns, and the semicolon inside "a;b"
        ' removed, giving "ab".
        Assert.Equal({"Shortened;Unshortened", "http://bit.ly/example;http://example.org/landing", "http://bit.ly/semi;http://example.org/ab"},
                     SaveGrid("btnsave2", "saved.csv").Take(3))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheGrid()
        Using form As Urlunshortener.Form1 = Open()
            Fill(form)
            Press(form, "btnclear")
            ' Once cleared, every remaining row must be the grid's placeholder row for new
            ' entries.
            Assert.All(Find(Of DataGridView)(form, "DataGridView1").Rows.Cast(Of DataGridViewRow)(), Sub(row) Assert.True(row.IsNewRow))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheckPromptsForANewerVersion()
        Using form As Urlunshortener.Form1 = Open(Counter & " 41")
            Dim messages As New List(Of String)
            AnswerBoxes(messages, "Yes", "OK")
            ' No button starts the update check, so the test waits up to ten seconds for both
            ' boxes.
            Pump(10, Function() messages.Count = 2)
            Assert.Equal({"A new version is available do you want download it ?", "The updater is missing you need to manually update"}, messages)
        End Using
    End Sub

    <Theory>
    <InlineData("40")>
    <InlineData("not a number")>
    Public Sub UpdateCheckStaysSilentWithoutANewerNumber(ByVal reply As String)
        Using form As Urlunshortener.Form1 = Open(Counter & " " & reply)
            Dim messages As New List(Of String)
            ' Disposing the timer after three seconds keeps "No" from answering a box in a later
            ' test.
            Using AnswerBoxes(messages, "No")
                Pump(3)
            End Using
            Assert.Empty(messages)
        End Using
    End Sub

    ' The program's window as it starts, with the web stand-in as its proxy.
    Private Function Open(ByVal ParamArray table As String()) As Urlunshortener.Form1
        ' Serving first makes the form's startup requests go to this table.
        Serve(table)
        Dim form As New Urlunshortener.Form1()
        ' Show starts no message loop of its own. The tests drive events through Pump.
        form.Show()
        Return form
    End Function

    ' The web stand-in, answering from the table, as the proxy of every request.
    Private Sub Serve(ByVal ParamArray table As String())
        ' Each call starts a new listener on a free port. Its serving thread is a background
        ' thread, so it ends with the process.
        Dim standIn As Sockets.TcpListener = WebStandIn.Start(0, table)
        ' DefaultWebProxy is process-wide, so each test's Serve replaces the previous test's
        ' proxy.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(standIn.LocalEndpoint, IPEndPoint).Port)
    End Sub

    Private Sub Fill(ByVal form As Form)
        Dim grid As DataGridView = Find(Of DataGridView)(form, "DataGridView1")
        grid.Rows.Add("http://bit.ly/example", "http://example.org/landing")
        ' The second resolved value holds the delimiter used by the CSV save.
        grid.Rows.Add("http://bit.ly/semi", "http://example.org/a;b")
    End Sub

    ' Fills the grid, presses the save button and chooses a new file in the dialog; returns its lines.
    Private Function SaveGrid(ByVal button As String, ByVal name As String) As String()
        ' The file name is new, in a fresh folder. The form is disposed before the file is read.
        Dim file As String = Path.Combine(TempFolder(), name)
        Using form As Urlunshortener.Form1 = Open()
            Fill(form)
            Answer(Sub(dialog) Choose(dialog, file))
            Press(form, button)
        End Using
        Return IO.File.ReadAllLines(file)
    End Function

    Private Function Accept(ByVal listener As Sockets.TcpListener) As Sockets.TcpClient
        ' Pending is polled through Pump so the window keeps working while the test waits. If
        ' nothing arrives within ten seconds, AcceptTcpClient blocks.
        Pump(10, Function() listener.Pending())
        Return listener.AcceptTcpClient()
    End Function

    ' Reads the request and answers it with an empty page.
    Private Sub Reply(ByVal client As Sockets.TcpClient)
        Dim reader As New StreamReader(client.GetStream())
        ' VB compares Nothing as equal to String.Empty, so the loop also ends if the stream closes
        ' before a blank line.
        Do While reader.ReadLine() <> String.Empty
        Loop
        Dim answer As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
        client.GetStream().Write(answer, 0, answer.Length)
        ' Content-Length 0 plus closing the connection ends the response.
        client.Close()
    End Sub

    Private Function TempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    Private Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Searches nested controls too. A missing name throws on the (0) index.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Private Sub Press(ByVal form As Form, ByVal name As String)
        Find(Of Button)(form, name).PerformClick()
    End Sub

    Private Function Cells(ByVal grid As DataGridView, ByVal row As Integer) As Object()
        Return {grid.Rows(row).Cells(0).Value, grid.Rows(row).Cells(1).Value}
    End Function

    Private Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        ' With no condition, the loop runs the full time. DoEvents handles queued messages,
        ' including timer ticks and Invoke calls.
        Do While Date.Now < until AndAlso (done Is Nothing OrElse Not done())
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ' Mono's dialogs are forms in Application.OpenForms: a timer on this thread answers the next one
    ' from inside the dialog's own loop.
    Private Function Answer(ByVal respond As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' The one modal open form is taken to be the dialog. The timer is disposed before
                ' responding so that it answers only once.
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                If dialog IsNot Nothing Then
                    timer.Dispose()
                    respond(dialog)
                End If
            End Sub
        timer.Start()
        Return timer
    End Function

    ' The file dialog opens with its file name box focused, as a user types into it.
    Private Sub Choose(ByVal dialog As Form, ByVal file As String)
        ' ActiveControl is the focused file name box when the dialog opens.
        dialog.ActiveControl.Text = file
        dialog.AcceptButton.PerformClick()
    End Sub

    ' Answers the next message boxes in turn, one button each, and keeps what they said; Mono's
    ' message box draws its text, which stands in a field of its form.
    Private Function AnswerBoxes(ByVal messages As List(Of String), ByVal ParamArray buttons As String()) As Timer
        Return Answer(
            Sub(box)
                messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
                ' The next answer is armed before this click, because the next box may open from
                ' inside the click and block.
                If buttons.Length > 1 Then AnswerBoxes(messages, buttons.Skip(1).ToArray())
                ' The button text must match exactly. First throws if no button on the box has
                ' that text.
                box.Controls.OfType(Of Button)().First(Function(b) b.Text = buttons(0)).PerformClick()
            End Sub)
    End Function

End Class
