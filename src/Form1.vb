' Resolves a list of shortened web addresses to their final targets and shows each pair in
' DataGridView1. On Go!, the lines of txttoshorten are queued in listtodo, and a background thread
' takes them one by one from the front. Addresses containing "y.vu" are read with adfly, which
' parses the page body; all others go to redirecturl, which follows HTTP redirects. Each result is
' handed back to the UI thread through fillgrid, and Timer1 watches for the thread's end to reset
' the button. The grid can be saved as plain text or as a semicolon-separated file, and one update
' check runs shortly after the form loads.
Imports System.Net
Imports System.IO

Public Class Form1

    ''' <summary>
    ''' Has the same signature as fillgrid, so the worker thread can pass fillgrid to Invoke.
    ''' </summary>
    Public Delegate Sub fillgriddelegate(ByVal url As String, ByVal unshortenedurl As String)

    ''' <summary>
    ''' btnunshorten_Click fills this on the UI thread, and searchloop empties it from index 0. A
    ''' stopped run leaves its remaining items here, ahead of any lines queued by the next Go!.
    ''' </summary>
    Dim listtodo As New ArrayList
    ''' <summary>
    ''' Holds the current worker; searchloop compares itself with it to tell whether its run is
    ''' still the live one.
    ''' </summary>
    Dim searchthread As Threading.Thread
    ''' <summary>
    ''' Set by the Stop! click and read by searchloop between items.
    ''' </summary>
    Dim closesearchloop As Boolean

    ''' <summary>
    ''' If the number fetched in tmrupdate_Tick is larger than this, an update is offered.
    ''' </summary>
    Dim known_version As Integer = 40
    Public Function redirecturl(ByVal url As String) As String

        ' GetResponse follows redirects by default, so ResponseUri is the final address after the
        ' whole redirect chain. Error statuses throw, and searchloop catches them and stores an
        ' empty result. The response is closed, or it keeps one of the host's few connections.
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        request.UserAgent = "\Mozilla"

        Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            Return response.ResponseUri.ToString()
        End Using
    End Function

    Public Function adfly(ByVal url As String) As String
        Dim response_from_url As String
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)

        Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

        Dim myStream As Stream = response.GetResponseStream()
        Dim readStream As StreamReader = New StreamReader(myStream)
        response_from_url = readStream.ReadToEnd()
        readStream.Close()


        Dim response_from_urlpart As Integer = response_from_url.IndexOf(Chr(34) & "url" & Chr(34))

        ' Keeps the text from the key's opening quote onward.
        response_from_url = Microsoft.VisualBasic.Right(response_from_url, (response_from_url.Length - response_from_urlpart))
        ' The value's opening quote is the first one after the 5 characters of the key "url".
        response_from_urlpart = response_from_url.IndexOf(Chr(34), 5)

        ' The extra 1 also drops that opening quote, so the text now starts at the address itself.
        response_from_url = Microsoft.VisualBasic.Right(response_from_url, response_from_url.Length - response_from_urlpart - 1)


        response_from_urlpart = response_from_url.IndexOf(Chr(34))

        ' Everything before the closing quote is the address.
        Dim link As String = Microsoft.VisualBasic.Left(response_from_url, response_from_urlpart)

        Return link

    End Function

    Private Sub btnload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnload.Click
        ' A cancelled dialog falls back to "result.txt" (FileName's first value), not to the file
        ' chosen last time, and the File.Exists check decides whether a file is read.
        If opnfldlg.ShowDialog() <> DialogResult.OK Then opnfldlg.FileName = "result.txt"
        Dim openfilename As String = opnfldlg.FileName

        If File.Exists(openfilename) Then
            Dim objReader As IO.TextReader
            objReader = New IO.StreamReader(openfilename)
            Dim loadedline As String
            Do
                loadedline = objReader.ReadLine()
                If loadedline Is Nothing Then
                    Exit Do
                End If

                ' A newline goes only before lines after the first, so an empty box gets no
                ' leading blank line. Loaded lines are added to what is already in the box.
                If (txttoshorten.Lines.Length > 0) Then
                    txttoshorten.AppendText(System.Environment.NewLine + loadedline)
                Else
                    txttoshorten.AppendText(loadedline)
                End If

            Loop
            objReader.Close()
            objReader = Nothing
        End If
    End Sub


    ''== Create the result file
    Private Sub SaveDataGridViewToCSV(ByVal filename As String, _
        ByVal TheDataGridView As DataGridView, _
        ByVal IncludeHeaders As Boolean, _
        ByVal QualifierCharacter As String)

        ''== open a File to write to
        Dim SW As StreamWriter = System.IO.File.CreateText(filename)
        ' Although the parameter is named as a qualifier, it is used as the field separator. Any
        ' copy of it inside a value is removed rather than quoted, so a field can never split into
        ' two.
        Dim Delimiter As String = QualifierCharacter

        ''== Calculate the number of columns 
        Dim drColumnCount As Integer = TheDataGridView.Columns.Count - 1

        ''== String to hold each row
        Dim StrRow As String = String.Empty

        ''== Add the column headers if told to
        If IncludeHeaders Then
            For x As Integer = 0 To drColumnCount
                ' The IIf puts the separator after every column but the last, so two columns A and
                ' B give "A;B".
                StrRow &= Replace(TheDataGridView.Columns(x).Name, Delimiter, String.Empty) & IIf(x < drColumnCount, Delimiter, String.Empty)
            Next
            SW.WriteLine(StrRow)
        End If

        ''== Loop through the Rows collection
        For y As Integer = 0 To TheDataGridView.Rows.Count - 1
            StrRow = String.Empty
            For x As Integer = 0 To drColumnCount
                StrRow &= Replace(TheDataGridView.Rows(y).Cells(x).Value, Delimiter, String.Empty) & IIf(x < drColumnCount, Delimiter, String.Empty)
            Next
            SW.WriteLine(StrRow)
        Next
        '' == Close the file
        SW.Close()
    End Sub


    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        Try
            svfldlg.Filter = "(*.Txt)|*.txt"
            ' Clearing the name first means a cancelled dialog leaves it empty, which the check
            ' below takes as "don't save".
            svfldlg.FileName = String.Empty
            svfldlg.ShowDialog()

            Dim savefilename As String = svfldlg.FileName

            If savefilename <> String.Empty Then
                If File.Exists(savefilename) Then
                    File.Delete(savefilename)
                End If

                Dim writerz As New StreamWriter(savefilename)
                Dim rowtodo As Integer
                For rowtodo = 0 To DataGridView1.Rows.Count - 1
                    Try

                        ' Only the second column, the resolved address, is written, one per line.
                        ' A row whose write throws is skipped, and the rest are still written.
                        writerz.WriteLine(DataGridView1.Rows.Item(rowtodo).Cells(1).Value)
                    Catch ex As Exception

                    End Try

                Next
                writerz.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub btnsave2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave2.Click

        svfldlg.Filter = "(*.csv)|*.csv"
        svfldlg.FileName = String.Empty
        svfldlg.ShowDialog()

        Dim savefilename As String = svfldlg.FileName


        If File.Exists(savefilename) Then
            File.Delete(savefilename)
        End If
        Try
            If savefilename <> String.Empty Then
                ' Writes the header row, then every grid row, with ";" between fields.
                SaveDataGridViewToCSV(savefilename, DataGridView1, True, ";")
            End If
        Catch ex As Exception
            MsgBox("No Data given or problem with something")
        End Try


    End Sub

    Private Sub btnclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.Click
        DataGridView1.Rows.Clear()
    End Sub

    Private Sub fillgrid(ByVal url As String, ByVal unshortenedurl As String)

        ' searchloop calls this from the worker thread. Invoke re-enters fillgrid on the UI thread
        ' and blocks the worker until the row is added, so rows appear in processing order.
        If DataGridView1.InvokeRequired Then
            Me.Invoke(New fillgriddelegate(AddressOf fillgrid), New Object() {url, unshortenedurl})
        Else
            Dim n As Integer = DataGridView1.Rows.Add()
            DataGridView1.Rows(n).Cells(0).Value = url
            DataGridView1.Rows(n).Cells(1).Value = unshortenedurl
        End If




    End Sub


    Private Sub btnunshorten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnunshorten.Click
        ' The button caption doubles as the run state: "Go!" means idle.
        If btnunshorten.Text = "Go!" Then
            If txttoshorten.Text = String.Empty Then
                MsgBox("You forgot to load url's in the url textform")
                Exit Sub
            End If

            ' Every line is queued, blank ones included. A blank line fails inside the request and
            ' yields a row with an empty result.
            For i As Integer = 0 To txttoshorten.Lines.Length - 1 'loop to all the lines of the list
                listtodo.Add(txttoshorten.Lines(i))
            Next i


            closesearchloop = False
            btnunshorten.Text = "Stop!"
            ' Each Go! starts a new thread. Replacing searchthread makes any older worker leave
            ' its loop.
            searchthread = New Threading.Thread(AddressOf searchloop)
            searchthread.IsBackground = True
            searchthread.Start()
            Timer1.Start()

        Else
            ' Only the flag is set, so the worker stops after its current item and the caption is
            ' reset at once.
            closesearchloop = True
            btnunshorten.Text = "Go!"
            Timer1.Stop()
        End If
    End Sub

    Private Sub searchloop()
        Dim finished As Boolean = False
        ' The stop flag is checked only between items, so a request already in progress still
        ' finishes and adds its row. A thread of a stopped run that Go! has replaced ends there too.
        While finished = False And closesearchloop = False And searchthread Is Threading.Thread.CurrentThread
            Try
                ' The outer Try also absorbs any failure here, so the loop carries on with the
                ' next check.
                Dim url As String = listtodo(0).ToString
                listtodo.RemoveAt(0)

                ' The substring test chooses between reading the page body and following
                ' redirects.
                If url.IndexOf("y.vu") <> -1 Then


                    Dim result As String = String.Empty
                    Try
                        result = adfly(url)
                    Catch ex As Exception

                    End Try

                    fillgrid(url, result)

                Else

                    ''' End of the adfly part'''
                    ''' Begin of the urlunrediect part''''
                    Dim result As String = String.Empty
                    Try
                        result = redirecturl(url)
                    Catch ex As Exception

                    End Try

                    fillgrid(url, result)

                End If
            Catch ex As Exception
            End Try
            ' The run ends once the item just handled emptied the queue.
            If listtodo.Count = 0 Then
                finished = True
            End If

        End While

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Resets the caption when the worker ends by itself after draining the queue.
        If searchthread.IsAlive = False Then
            Timer1.Stop()
            btnunshorten.Text = "Go!"
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The tick handler stops the timer at once, so the update check runs a single time after
        ' loading.
        tmrupdate.Start()
    End Sub

    Private Sub tmrupdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrupdate.Tick
        tmrupdate.Stop()

        Try
            Dim tofetch As String = "http://www.splinterware.com/cgi-bin/count_all_links.cgi?URL=http://update.example/upload.php"
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(tofetch), HttpWebRequest)
            Dim response As WebResponse = request.GetResponse()
            Dim strmReceiveStream As Stream = response.GetResponseStream()
            Dim receivestream As New StreamReader(strmReceiveStream)
            Dim content As String = receivestream.ReadToEnd()
            Dim serverversion As Integer
            ' The response body must be an integer. Anything else makes CInt throw, and the empty
            ' Catch drops the check without any message.
            serverversion = CInt(content)
            If serverversion > known_version Then
                Dim result As MsgBoxResult
                result = MsgBox("A new version is available do you want download it ?", MsgBoxStyle.YesNo, "New version launch ?")

                If result = MsgBoxResult.Yes Then
                    If Not File.Exists(My.Application.Info.DirectoryPath & "\Updater.exe") Then
                        MsgBox("The updater is missing you need to manually update")
                    Else
                        ' Passes the executable's name to Updater.exe, then closes this form so
                        ' the updater can replace it.
                        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\Updater.exe", "Urlunshortener.exe")
                        Me.Close()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


End Class
