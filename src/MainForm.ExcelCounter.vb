' Fills the CountedWords, CountedChars and CountedCharsSp totals for the file named by
' _currentFile by driving a late-bound COM object through CallByName and reflection, with every
' member name taken from StringTable. CountExcelFile resets the counts, swaps the thread culture,
' creates the object only when _excelApp is Nothing, and invokes a named-argument method that is
' passed the file path. When a property of the object is not Nothing, it calls CountWorkbookText
' and then AddCountsToTotals. CountWorkbookText adds per-sheet results and, when chkExcelShapes is
' checked, shape text, then calls ComputeLinesAndPages. Both exits of CountExcelFile call
' ReleaseComObjects and restore the saved culture.
Imports Automation
Imports System.Globalization
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Shared by both methods and kept between calls, so the three property assignments in
    ''' CountExcelFile happen only when the instance is first created.
    ''' </summary>
    Dim _excelApp As Object
    Private Sub CountExcelFile()
        ' Counts start from zero here because CountWorkbookText only ever adds to them.
        ResetFileCounts()
        ' The culture in force before the call is kept so that both the success path and the Catch
        ' block can put it back.
        Dim savedCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(StringTable.GetString864())

        Try
            If _excelApp Is Nothing Then
                ' CallByName lookups on an object created here are late-bound, so a missing member
                ' fails only when it is used and then lands in the Catch block.
                _excelApp = CreateObject(StringTable.GetString865(), StringTable.GetString37())
                CallByName(_excelApp, StringTable.GetString866(), CallType.Let, True)
                CallByName(_excelApp, StringTable.GetString867(), CallType.Let, False)
                CallByName(_excelApp, StringTable.GetString822(), CallType.Let, False)
            End If
            Dim workbooks As Object = CallByName(_excelApp, StringTable.GetString868(), CallType.Get)
            ' The order of the three values must match the order of the three names passed to
            ' InvokeMember on the next line, because the arguments are bound by name.
            Dim openArgs As Object() = New Object() {_currentFile, StringTable.GetString37(), False}
            workbooks.GetType().InvokeMember(StringTable.GetString824(), Reflection.BindingFlags.InvokeMethod, Nothing, workbooks, openArgs, Nothing, Nothing, New String() {StringTable.GetString869(), StringTable.GetString870(), StringTable.GetString827()})
            ' Type.InvokeMember writes by-reference results back into the argument array, so
            ' whatever the callee leaves in openArgs(0) replaces _currentFile.
            _currentFile = CStr(openArgs(0))
            ' When this property is Nothing, neither counting nor adding to totals happens, and
            ' the counts stay at the zeros set by ResetFileCounts.
            If CallByName(_excelApp, StringTable.GetString871(), CallType.Get) IsNot Nothing Then
                CountWorkbookText()
                AddCountsToTotals(StringTable.GetString755())
            End If
            ' Runs before the culture is restored. If it throws, the Catch block calls it again
            ' and still restores the culture.
            ReleaseComObjects()

            System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture
        Catch ex As Exception
            ' Requires _currentItem to be set. The error text goes to column 4 of that row.
            SetCellValue(lstFiles, _currentItem.SubItems(4), ex.Message)
            ' Signals the failure to the caller, which this method does not otherwise tell.
            _hasError = True
            ReleaseComObjects()
            System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture
        End Try
    End Sub
    Private Sub CountWorkbookText()
        ' Any failing statement is skipped and execution continues at the next one. A failed
        ' accumulation line therefore adds nothing for that sheet or shape rather than stopping
        ' the whole count.
        On Error Resume Next
        Dim element As Object
        Dim sheetIndex As Integer
        Dim sheetRange As String
        Dim partIndex As Integer

        ' The upper bound is read once when the loop starts. A count of zero runs no passes and
        ' leaves the totals at zero.
        For sheetIndex = 1 To CInt(CallByName(CallByName(CallByName(_excelApp, StringTable.GetString872(), CallType.Get), StringTable.GetString873(), CallType.Get), StringTable.GetString821(), CallType.Get))
            ' Err.Clear is needed so that an error raised by an earlier sheet or shape does not
            ' trigger the skip test below for this sheet.
            Err.Clear()
            CallByName(CallByName(_excelApp, StringTable.GetString873(), CallType.Get, sheetIndex), StringTable.GetString601(), CallType.Method)
            sheetRange = CStr(CallByName(CallByName(CallByName(CallByName(_excelApp, StringTable.GetString874(), CallType.Get), StringTable.GetString875(), CallType.Get), StringTable.GetString876(), CallType.Get), StringTable.GetString877(), CallType.Get))
            ' A sheet that cannot be activated or whose range cannot be read adds nothing, so the
            ' sheet still active from the last pass is not counted again.
            If Err.Number <> 0 Then Continue For
            ' The range text is placed three times into one formula string, which the object
            ' evaluates, and the result is added to the running word total.
            CountedWords = CountedWords + CallByName(CallByName(_excelApp, StringTable.GetString874(), CallType.Get), StringTable.GetString878(), CallType.Get, StringTable.GetString879() & sheetRange & StringTable.GetString880() & sheetRange & StringTable.GetString881() & sheetRange & StringTable.GetString882())
            ' When the first character of the running word total's text equals this table entry,
            ' words are set to zero and no further sheets are read. Characters keep what earlier
            ' sheets added, and ComputeLinesAndPages still runs.
            If Mid(CountedWords.ToString, 1, 1) = StringTable.GetString883() Then
                CountedWords = 0
                Exit For
            End If
            CountedChars = CountedChars + CallByName(CallByName(_excelApp, StringTable.GetString874(), CallType.Get), StringTable.GetString878(), CallType.Get, StringTable.GetString884() & sheetRange & StringTable.GetString885())
            CountedCharsSp = CountedCharsSp + CallByName(CallByName(_excelApp, StringTable.GetString874(), CallType.Get), StringTable.GetString878(), CallType.Get, StringTable.GetString886() & sheetRange & StringTable.GetString887())
            If chkExcelShapes.Checked Then
                For Each element In CallByName(CallByName(_excelApp, StringTable.GetString874(), CallType.Get), StringTable.GetString848(), CallType.Get)
                    ' For these type codes, a word count is the number of separator occurrences
                    ' plus one. Text of length 11 with two one-character separators adds 3 words,
                    ' 9 characters and 11 characters with spaces. Empty text still adds one word.
                    If CallByName(element, StringTable.GetString853(), CallType.Get) = 1 Or CallByName(element, StringTable.GetString853(), CallType.Get) = 17 Then
                        CountedWords = CountedWords + Len(CallByName(CallByName(CallByName(element, StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get)) - Len(Replace(CallByName(CallByName(CallByName(element, StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37())) + 1
                        CountedChars += Len(Replace(CallByName(CallByName(CallByName(element, StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37()))
                        CountedCharsSp += Len(CallByName(CallByName(CallByName(element, StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get))
                    End If
                    ' Each part of this element's sub-collection is counted with the same formula
                    ' as above, read through a different property path.
                    If CallByName(element, StringTable.GetString853(), CallType.Get) = 24 Then
                        For partIndex = 1 To CInt(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString821(), CallType.Get))
                            CountedWords = CountedWords + Len(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get)) - Len(Replace(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37())) + 1
                            CountedChars = CountedChars + Len(Replace(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37()))
                            CountedCharsSp = CountedCharsSp + Len(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString854(), CallType.Get), StringTable.GetString855(), CallType.Get))
                        Next
                    End If
                    ' Like the branch above, but each part's text sits one property level deeper.
                    If CallByName(element, StringTable.GetString853(), CallType.Get) = 21 Then
                        For partIndex = 1 To CInt(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString821(), CallType.Get))
                            CountedWords = CountedWords + Len(CallByName(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get)) - Len(Replace(CallByName(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37())) + 1
                            CountedChars = CountedChars + Len(Replace(CallByName(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get), StringTable.GetString856(), StringTable.GetString37()))
                            CountedCharsSp = CountedCharsSp + Len(CallByName(CallByName(CallByName(CallByName(CallByName(element, StringTable.GetString888(), CallType.Get), StringTable.GetString889(), CallType.Get, partIndex), StringTable.GetString849(), CallType.Get), StringTable.GetString182(), CallType.Get), StringTable.GetString855(), CallType.Get))
                        Next
                    End If
                Next
            End If
        Next
        ' Runs after the sheet loop, including after the early exit, so it sees whatever totals
        ' the loop left.
        ComputeLinesAndPages()
    End Sub
End Class
