Imports Automation

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Counts _currentFile through Word: Word files and every type without a counter of its own come
    ''' here from RouteByFileType. The main text is always counted; text frames, headers, footers,
    ''' footnotes, endnotes and comments only when their Word option is checked. A story that the
    ''' document lacks adds nothing.
    ''' </summary>
    Private Sub CountWordFile()
        Dim doc As Object = Nothing
        ResetFileCounts()
        Try
            ' Created once and reused for later files, like the other counters' objects.
            If _wordApp Is Nothing Then
                _wordApp = CreateObject(StringTable.GetString798(), StringTable.GetString37())
                CallByName(_wordApp, StringTable.GetString822(), CallType.Let, False)
            End If
            ' FileName, ConfirmConversions, ReadOnly.
            doc = CallByName(CallByName(_wordApp, "Documents", CallType.Get), StringTable.GetString824(), CallType.Method, _currentFile, False, True)

            ' Word's story types: 1 main text, 5 text frames, 6 7 10 headers (even, primary, first
            ' page), 8 9 11 footers (even, primary, first page), 2 footnotes, 3 endnotes, 4 comments.
            AddStoryCounts(CStr(CallByName(CallByName(CallByName(doc, "StoryRanges", CallType.Get), "Item", CallType.Method, 1), StringTable.GetString855(), CallType.Get)))
            Dim parts As New List(Of Integer)
            If chkTextFrame.Checked Then parts.Add(5)
            If chkHeader.Checked Then parts.AddRange(New Integer() {6, 7, 10})
            If chkFooter.Checked Then parts.AddRange(New Integer() {8, 9, 11})
            If chkFootNote.Checked Then parts.Add(2)
            If chkEndNote.Checked Then parts.Add(3)
            If chkComment.Checked Then parts.Add(4)
            For Each storyType As Integer In parts
                AddStoryCounts(ReadStoryText(doc, storyType))
            Next

            ComputeLinesAndPages()
            ' _currentTypeKey is the file's key: .do lands in the Word list, anything else that
            ' comes here (no other counter takes it) lands in Other.
            AddCountsToTotals(_currentTypeKey)

            CallByName(doc, StringTable.GetString79(), CallType.Method, False)
            doc = Nothing
        Catch ex As Exception
            ' Error text to column 4 of the row, as the sibling counters do.
            SetCellValue(lstFiles, _currentItem.SubItems(4), ex.Message)
            _hasError = True
            ' The type list's row gets the message too; a failure here must not hide the first one.
            Try : ReportFailure(_currentTypeKey, ex.Message) : Catch ex2 As Exception : End Try
            ' A document left open by a failure after Open is closed without saving.
            If doc IsNot Nothing Then
                Try : CallByName(doc, StringTable.GetString79(), CallType.Method, False) : Catch ex3 As Exception : End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The text of one story, or the empty text when the document lacks it (reading it throws).
    ''' </summary>
    Private Function ReadStoryText(ByVal doc As Object, ByVal storyType As Integer) As String
        Try
            Return CStr(CallByName(CallByName(CallByName(doc, "StoryRanges", CallType.Get), "Item", CallType.Method, storyType), StringTable.GetString855(), CallType.Get))
        Catch ex As Exception
            Return StringTable.GetString37()
        End Try
    End Function

    ''' <summary>
    ''' Adds one text to the totals: CountedWords words, CountedChars characters without spaces,
    ''' CountedCharsSp characters with spaces. Paragraph marks, line feeds, tabs, Chr(160) and Word's other
    ''' control marks (cell ends, breaks) become the separator first. Runs of separators make no extra
    ''' words; the separators at both ends are not counted.
    ''' </summary>
    Private Sub AddStoryCounts(ByVal text As String)
        If String.IsNullOrEmpty(text) Then Return
        Dim separator As String = StringTable.GetString856()
        Dim sepChar As Char = CChar(separator)
        Dim normal As String = New String(text.Select(Function(c) If(Char.IsControl(c) OrElse c = ChrW(160), sepChar, c)).ToArray()).Trim(sepChar)
        CountedWords += normal.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries).Length
        CountedChars += Len(Replace(normal, separator, StringTable.GetString37()))
        CountedCharsSp += Len(normal)
    End Sub

    ''' <summary>
    ''' The report of one list: a header row, one row a file (columns 0, 2, 3, 5, 6, 8, 7, 4) and a
    ''' totals row with the totals passed in; written through Word (flag False) or Excel (flag True)
    ''' automation and shown to the user.
    ''' </summary>
    Private Sub AppendListRecord(ByVal flag As Boolean, ByVal list As ListView, ByVal amount As String, ByVal words As String, ByVal lines As String, ByVal pages As String, ByVal chars As String, ByVal charsSp As String)
        Try
            Dim columns As Integer() = {0, 2, 3, 5, 6, 8, 7, 4}
            Dim rows As Integer = list.Items.Count + 2
            Dim cells(rows - 1, columns.Length - 1) As String
            Dim header As String() = {"File", StringTable.GetString155(), StringTable.GetString156(), StringTable.GetString158(), StringTable.GetString182(), StringTable.GetString183(), StringTable.GetString809() & cmbCurrency.Text & StringTable.GetString810(), "Status"}
            Dim totals As String() = {"Total", words, lines, pages, chars, charsSp, amount, StringTable.GetString37()}
            For c As Integer = 0 To columns.Length - 1
                cells(0, c) = header(c)
                For r As Integer = 1 To list.Items.Count
                    Dim item As ListViewItem = list.Items(r - 1)
                    cells(r, c) = If(columns(c) < item.SubItems.Count, item.SubItems(columns(c)).Text, StringTable.GetString37())
                Next
                cells(rows - 1, c) = totals(c)
            Next

            Dim app As Object
            If flag Then
                app = CreateObject(StringTable.GetString865(), StringTable.GetString37())
                Dim workbook As Object = CallByName(CallByName(app, StringTable.GetString868(), CallType.Get), StringTable.GetString761(), CallType.Method)
                Dim sheet As Object = CallByName(workbook, StringTable.GetString874(), CallType.Get)
                For r As Integer = 0 To rows - 1
                    For c As Integer = 0 To columns.Length - 1
                        CallByName(CallByName(CallByName(sheet, StringTable.GetString876(), CallType.Get), StringTable.GetString889(), CallType.Get, r + 1, c + 1), "Value", CallType.Let, cells(r, c))
                    Next
                Next
            Else
                app = CreateObject(StringTable.GetString798(), StringTable.GetString37())
                Dim doc As Object = CallByName(CallByName(app, "Documents", CallType.Get), StringTable.GetString761(), CallType.Method)
                Dim table As Object = CallByName(CallByName(doc, "Tables", CallType.Get), StringTable.GetString761(), CallType.Method, CallByName(doc, "Content", CallType.Get), rows, columns.Length)
                For r As Integer = 0 To rows - 1
                    For c As Integer = 0 To columns.Length - 1
                        CallByName(CallByName(CallByName(table, StringTable.GetString901(), CallType.Method, r + 1, c + 1), "Range", CallType.Get), StringTable.GetString855(), CallType.Let, cells(r, c))
                    Next
                Next
            End If
            ' Left open for the user to read and save.
            CallByName(app, StringTable.GetString822(), CallType.Let, True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The cleaner (panelRC): removes from every list the rows of lstFiles whose count failed
    ''' (optRemoveErrorRC: the status is neither done nor empty) or that hold no words
    ''' (optRemoveZeroRC), lowering the totals as Remove Selected does. The rows are collected first
    ''' and removed after.
    ''' </summary>
    Private Sub RemoveFailedOrEmptyRows()
        Dim doomed As New List(Of ListViewItem)
        For Each item As ListViewItem In lstFiles.Items
            If item.SubItems.Count < 5 Then Continue For
            Dim status As String = item.SubItems(4).Text
            Dim wordCount As String = item.SubItems(2).Text
            If optRemoveErrorRC.Checked AndAlso status <> StringTable.GetString807() AndAlso status <> StringTable.GetString37() Then
                doomed.Add(item)
            ElseIf optRemoveZeroRC.Checked AndAlso IsNumeric(wordCount) AndAlso CDbl(wordCount) = 0 Then
                doomed.Add(item)
            End If
        Next
        For Each item As ListViewItem In doomed
            SubtractItemTotals(item)
            RemoveItemFromList(item.SubItems(1).Text, item.Name)
            lstFiles.Items.RemoveByKey(item.Name)
        Next
        lblFiles.Text = CStr(lstFiles.Items.Count)
        panelRC.Visible = False
    End Sub

End Class
