' Counts words, characters with and without separators, and from them lines and pages, for one
' file at a time, then prices rows in the file list. One routine drives a late-bound automation
' object that is created once and kept in _publisherApp for reuse on later calls. The other loads
' a document with PDFBox and reads its text through a caller-supplied stripper object in chunks of
' up to 100 pages. Both start with ResetFileCounts, add onto the shared Counted fields, then call
' ComputeLinesAndPages and AddCountsToTotals; on failure they write the message into column 4 of
' _currentItem and set _hasError. The remaining helpers multiply a chosen count by txtRate into
' column 7 and marshal control reads and writes onto the UI thread.
Imports Automation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Nothing until the first file of this kind is counted, then is kept so the automation
    ''' object is not created again for each file.
    ''' </summary>
    Private _publisherApp As Object

    Private Sub CountPublisherFile()
        ' The counts below only add onto the fields, so each file has to start from the state
        ' ResetFileCounts leaves.
        ResetFileCounts()
        Try
            If (_publisherApp Is Nothing) Then
                ' Created only on first use, so the setting written on the next line is applied
                ' once, at creation, and later calls inherit it.
                _publisherApp = CreateObject(StringTable.GetString903(), StringTable.GetString37())
                CallByName(CallByName(_publisherApp, StringTable.GetString871(), CallType.Get), StringTable.GetString822(), CallType.Let, False)
            End If
            ' Opens _currentFile through the automation object; the same GetString847 property
            ' chain is used below to reach its pages and, at the end, to close it.
            CallByName(_publisherApp, StringTable.GetString824(), CallType.Method, _currentFile, True, False, 3)
            Dim pageCount As Integer = CInt(CallByName(CallByName(CallByName(_publisherApp, StringTable.GetString847(), CallType.Get), StringTable.GetString158(), CallType.Get), StringTable.GetString821(), CallType.Get))
            ' Pages are addressed from 1; a count of zero runs no iterations and leaves the counts
            ' at their reset values.
            For pageIndex As Integer = 1 To pageCount
                Dim page As Object = CallByName(CallByName(_publisherApp, StringTable.GetString847(), CallType.Get), StringTable.GetString158(), CallType.Get, pageIndex)
                For Each shape As Object In CallByName(page, StringTable.GetString848(), CallType.Get)
                    ' Only shapes whose type property is 1 or 17 are read through this two-level
                    ' text path; type 15 uses the one-level path below, and any other type adds
                    ' nothing.
                    If (CallByName(shape, StringTable.GetString853(), CallType.Get) = 1 Or CallByName(shape, StringTable.GetString853(), CallType.Get) = 17) Then
                        ' Words are the drop in length when every GetString856 occurrence is
                        ' replaced by the GetString37 string, plus one for each matching shape
                        ' whatever its text holds.
                        CountedWords = CountedWords + Len(CallByName(CallByName(CallByName(shape, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get), StringTable.GetString855(), CallType.Get)) -
                            Len(Replace(CallByName(CallByName(CallByName(shape, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37())) + 1
                        CountedChars = CountedChars + Len(Replace(CallByName(CallByName(CallByName(shape, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37()))
                        CountedCharsSp = CountedCharsSp + Len(CallByName(CallByName(CallByName(shape, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get), StringTable.GetString855(), CallType.Get))
                    End If
                    ' Same three counts as above, read through the shorter property path used by
                    ' type 15 shapes.
                    If (CallByName(shape, StringTable.GetString853(), CallType.Get) = 15) Then
                        CountedWords = CountedWords + Len(CallByName(CallByName(shape, StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get)) -
                            Len(Replace(CallByName(CallByName(shape, StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37())) + 1
                        CountedChars = CountedChars + Len(Replace(CallByName(CallByName(shape, StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37()))
                        CountedCharsSp = CountedCharsSp + Len(CallByName(CallByName(shape, StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get))
                    End If
                Next
            Next
            ' Lines and pages are derived only after every shape has been added, so
            ' ComputeLinesAndPages works on the whole file's totals.
            ComputeLinesAndPages()
            AddCountsToTotals(StringTable.GetString757())
            CallByName(CallByName(_publisherApp, StringTable.GetString847(), CallType.Get), StringTable.GetString79(), CallType.Method)
        Catch ex As Exception
            ' SetCellValue moves this write onto the UI thread if needed, since counting may run
            ' elsewhere.
            SetCellValue(lstFiles, _currentItem.SubItems(4), ex.Message)
            _hasError = True
            ' A publication that was opened is closed here too, so it does not stay open in the
            ' reused automation object.
            Try
                CallByName(CallByName(_publisherApp, StringTable.GetString847(), CallType.Get), StringTable.GetString79(), CallType.Method)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The stripper is driven only through late binding: it gets a page range through two calls,
    ''' then is asked for the text of the loaded document.
    ''' </summary>
    Private Sub CountPdfFile(ByRef stripper As Object)
        Dim text As String = StringTable.GetString37()
        Dim document As org.pdfbox.pdmodel.PDDocument = Nothing

        ResetFileCounts()
        Try
            ' If load throws, document stays Nothing, so the Finally block skips close.
            document = org.pdfbox.pdmodel.PDDocument.load(_currentFile)
            Dim pageCount As Integer = document.getNumberOfPages()
            Dim page As Integer = 0
            ' Pages are read in chunks of up to 100: for 250 pages the ranges passed are 1–100,
            ' 101–200 and 201–250, after which page equals pageCount and the loop stops.
            While page < pageCount
                page = page + 1
                CallByName(stripper, StringTable.GetString904(), CallType.Method, page)
                If page + 100 > pageCount Then
                    page = pageCount
                Else
                    page = page + 99
                End If
                CallByName(stripper, StringTable.GetString905(), CallType.Method, page)
                text = CallByName(stripper, StringTable.GetString906(), CallType.Get, document)
                ' Character 160 is turned into the separator string so it is counted as a word
                ' break and left out of CountedChars.
                text = Replace(text, Chr(160), StringTable.GetString856())
                ' The plus one is applied once per chunk, so the 250-page example adds 3 in total
                ' on top of its separators.
                CountedWords = CountedWords + Len(text) - Len(Replace(text, StringTable.GetString856(), StringTable.GetString37())) + 1
                ' This is the character count without separators, while CountedCharsSp below counts
                ' every character.
                CountedChars = CountedChars + Len(Replace(text, StringTable.GetString856(), StringTable.GetString37()))
                CountedCharsSp = CountedCharsSp + Len(text)
            End While
            ComputeLinesAndPages()
            AddCountsToTotals(StringTable.GetString758())
        Catch ex As Exception
            SetCellValue(lstFiles, _currentItem.SubItems(4), ex.Message)
            _hasError = True
        Finally
            ' The loaded document is closed whether the count succeeded or failed.
            If document IsNot Nothing Then document.close()
        End Try
    End Sub

    ''' <summary>
    ''' Re-prices an existing row from its displayed cell text; the text and txtRate are multiplied
    ''' through implicit conversion, so a non-numeric value throws and is shown in a message box
    ''' instead of updating column 7.
    ''' </summary>
    Private Sub RecalculateRow(ByVal item As Windows.Forms.ListViewItem)
        Dim mode As String = GetText(cmbRatingUnit)
        Try
            ' A mode that matches no case leaves column 7 unchanged.
            Select Case mode
                Case StringTable.GetString155()
                    SetCellValue(item.ListView, item.SubItems(7), item.SubItems(2).Text * txtRate.Text)
                Case StringTable.GetString182()
                    SetCellValue(item.ListView, item.SubItems(7), item.SubItems(6).Text * txtRate.Text)
                Case StringTable.GetString183()
                    SetCellValue(item.ListView, item.SubItems(7), item.SubItems(8).Text * txtRate.Text)
                Case StringTable.GetString156()
                    SetCellValue(item.ListView, item.SubItems(7), item.SubItems(3).Text * txtRate.Text)
                Case StringTable.GetString158()
                    SetCellValue(item.ListView, item.SubItems(7), item.SubItems(5).Text * txtRate.Text)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prices the row found by key from the current file's counted fields rather than from the
    ''' displayed cells.
    ''' </summary>
    Private Sub UpdateTotalColumn(ByVal listView As Windows.Forms.ListView, ByVal key As String)
        Dim mode As String = GetText(cmbRatingUnit)
        Try
            ' The mode order must match RecalculateRow, with each field lining up with its column
            ' there: CountedWords→2, CountedChars→6, CountedCharsSp→8, CountedLines→3, CountedPages→5.
            Select Case mode
                Case StringTable.GetString155()
                    ' The product is made a string, passed as SetSubItemValue's Double parameter,
                    ' and written back to the cell as text.
                    SetSubItemValue(listView, key, 7, CStr(CountedWords * txtRate.Text))
                Case StringTable.GetString182()
                    SetSubItemValue(listView, key, 7, CStr(CountedChars * txtRate.Text))
                Case StringTable.GetString183()
                    SetSubItemValue(listView, key, 7, CStr(CountedCharsSp * txtRate.Text))
                Case StringTable.GetString156()
                    SetSubItemValue(listView, key, 7, CStr(CountedLines * txtRate.Text))
                Case StringTable.GetString158()
                    SetSubItemValue(listView, key, 7, CStr(CountedPages * txtRate.Text))
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the property read through GetString759 is true, the call is re-run on the UI thread
    ''' through Invoke; that inner call stores the value in _lastResult, which is how it reaches the
    ''' caller since Invoke's return value is not used.
    ''' </summary>
    Private Function GetText(ByVal control As Object) As String
        If CallByName(control, StringTable.GetString759(), CallType.Get) Then
            Dim handler As New GetTextHandler(AddressOf GetText)
            Invoke(handler, control)
        Else
            _lastResult = CallByName(control, StringTable.GetString855(), CallType.Get)
        End If
        ' _lastResult is a shared field, so this returns whatever the most recent completed read
        ' stored.
        Return _lastResult
    End Function

    ''' <summary>
    ''' Same marshalling pattern as GetText, but the value is set on target while control only
    ''' decides which thread runs the write.
    ''' </summary>
    Private Sub SetCellValue(ByVal control As Object, ByVal target As Object, ByVal value As String)
        If CallByName(control, StringTable.GetString759(), CallType.Get) Then
            Dim callback As New ItemCallback(AddressOf SetCellValue)
            Invoke(callback, control, target, value)
        Else
            CallByName(target, StringTable.GetString907(), CallType.Let, value)
        End If
    End Sub

    ''' <summary>
    ''' Items is looked up by key, so a key not in the list makes this throw; UpdateTotalColumn
    ''' catches that and shows the message.
    ''' </summary>
    Private Sub SetSubItemValue(ByVal listView As Windows.Forms.ListView, ByVal key As String, ByVal index As Integer, ByVal value As Double)
        If listView.InvokeRequired Then
            Dim action As New ListViewValueAction(AddressOf SetSubItemValue)
            Invoke(action, listView, key, index, value)
        Else
            listView.Items(key).SubItems(index).Text = value
        End If
    End Sub

    ''' <summary>
    ''' Matches SetSubItemValue except that the value stays a string throughout.
    ''' </summary>
    Private Sub SetSubItemText(ByVal listView As Windows.Forms.ListView, ByVal key As String, ByVal index As Integer, ByVal value As String)
        If listView.InvokeRequired Then
            Dim action As New ListViewAction(AddressOf SetSubItemText)
            Invoke(action, listView, key, index, value)
        Else
            listView.Items(key).SubItems(index).Text = value
        End If
    End Sub

End Class
