' Counts the files listed in lstFiles one at a time and shows the totals in a summary panel.
' ProcessItems first checks for the automation engine, reads a version number through late-bound
' COM, and prepares a shared PDFTextStripper. For each row it stores the path, type key and row in
' fields, then starts myBgWorker and waits until it is no longer busy. RouteByFileType sends the
' current file to a counter chosen by _currentTypeKey, and ComputeLinesAndPages turns the raw
' totals into line and page figures. Errors are signalled through _hasError and written to the row
' of the matching per-type list by ReportFailure.
Imports System.IO

Imports org.pdfbox.pdfparser
Imports org.pdfbox.pdmodel
Imports org.pdfbox.util

Imports Microsoft.Win32
Imports Automation

Partial Public Class MainForm
    Inherits Form

#Region " Vars "
    Private _countedFiles As Long
    Private _failedFiles As Long
    Private _wordApp As Object
    Private _currentExtension As String
    Private _pdfStripper As Object
    Private CountedWords As Double
    Private CountedLines As Double
    Private CountedPages As Double
    Private CountedCharsSp As Double
    Private CountedChars As Double
#End Region


    ''' <summary>
    ''' Zeroes every total label on all per-type tabs and clears the per-run fields, including
    ''' _cancelRequested and _hasError, so a new run does not inherit a stop request or a failure
    ''' flag. Assigning the number 0 to Text relies on implicit conversion to the string "0".
    ''' </summary>
    Private Sub ResetCounters()
        lblWords.Text = 0
        lblPages.Text = 0
        lblLines.Text = 0
        lblChars.Text = 0
        lblCharsSp.Text = 0
        lblAmount.Text = 0
        lblWordsPub.Text = 0
        lblPagesPub.Text = 0
        lblLinesPub.Text = 0
        lblCharsPub.Text = 0
        lblCharsSpPub.Text = 0
        lblAmountPub.Text = 0
        lblWordsDoc.Text = 0
        lblPagesDoc.Text = 0
        lblLinesDoc.Text = 0
        lblCharactersDoc.Text = 0
        lblCharsSpDoc.Text = 0
        lblAmountDoc.Text = 0
        lblWordsXls.Text = 0
        lblPagesXls.Text = 0
        lblLinesXls.Text = 0
        lblCharsXls.Text = 0
        lblCharsSpXls.Text = 0
        lblAmountXls.Text = 0
        lblWordsPpt.Text = 0
        lblPagesPpt.Text = 0
        lblLinesPpt.Text = 0
        lblCharsPpt.Text = 0
        lblCharsSpPpt.Text = 0
        lblAmountPpt.Text = 0
        lblWordsPdf.Text = 0
        lblPagesPdf.Text = 0
        lblLinesPdf.Text = 0
        lblCharsPdf.Text = 0
        lblCharsSpPdf.Text = 0
        lblAmountPdf.Text = 0
        lblWordsOther.Text = 0
        lblPagesOther.Text = 0
        lblLinesOther.Text = 0
        lblCharsOther.Text = 0
        lblCharsSpOther.Text = 0
        lblAmountOther.Text = 0


        lblStatusPro.Text = StringTable.GetString37()

        _clickCount = 0
        _dragStartX = 0
        _charCount = 0
        _retryCount = 0
        _pageCount = 0
        _lastIndex = 0
        _cancelRequested = False
        _hasError = False

    End Sub


    ''' <summary>
    ''' Switches the start button, main menu, toolbar and button group together, so the user cannot
    ''' start a second run or change settings while one is in progress.
    ''' </summary>
    Private Sub SetButtonsEnabled(ByVal enabled As Boolean)
        btnStartCounting.Enabled = enabled
        mnuMain.Enabled = enabled
        tlsMain.Enabled = enabled
        grpButtons.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Uses late binding through CreateObject and CallByName, so no reference to the engine's type
    ''' library is needed at compile time. The property path is built by joining rootKey with a
    ''' suffix string.
    ''' </summary>
    Public Function CheckEngineInstalled() As Boolean
        ' On Error Resume Next comes first, so a failure to create the object also gives False.
        On Error Resume Next
        Dim shell = CreateObject(StringTable.GetString793(), StringTable.GetString37())
        Dim rootKey As Object = StringTable.GetString794()
        ' If this call fails, documentName stays empty and the function returns False unless that
        ' matches the expected value.
        Dim documentName = CallByName(shell, StringTable.GetString795(), CallType.Get, rootKey & StringTable.GetString796())
        If documentName = StringTable.GetString797() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Drives a whole counting run. Row status, progress bar and status text are updated before
    ''' each file's work starts, so the UI shows which file is being processed.
    ''' </summary>
    Private Sub ProcessItems()
        Dim engineInstalled As Boolean = CheckEngineInstalled()

        _currentFile = StringTable.GetString37()
        _currentTypeKey = StringTable.GetString37()
        _countedFiles = 0
        _failedFiles = 0
        Dim wordVersion As Integer

        Dim I As Integer = 0

        cmdRefreshAmount.Enabled = False
        tabMain.Enabled = False

        Try

            ' The COM object is created only to read its version and then call a method with
            ' False. Its reference is dropped straight away, and the later counting code does not
            ' use this instance.
            Dim wordApp = CreateObject(StringTable.GetString798(), StringTable.GetString37())
            wordVersion = CInt(CallByName(wordApp, StringTable.GetString21(), CallType.Get))
            CallByName(wordApp, StringTable.GetString799(), CallType.Method, False)

            wordApp = Nothing


            ' When PDFs are queued, the stripper is created once here so every PDF reuses it.
            ' Otherwise RouteByFileType creates it lazily on first use.
            If lstPDFFiles.Items.Count = 0 Then

            Else

                _pdfStripper = New PDFTextStripper


            End If

        Catch ex As Exception
            ' A failure here is reported and the run continues. wordVersion keeps its default, and
            ' _pdfStripper may stay Nothing.
            MsgBox(ex.Message)
        End Try
        pb1.Value = 0

        pb1.Visible = True
        ' The maximum equals the row count and each row adds 1, including rows that are later
        ' skipped, so the bar fills even when files are skipped.
        pb1.Maximum = lstFiles.Items.Count

        For Each item As ListViewItem In lstFiles.Items

            item.UseItemStyleForSubItems = True
            item.EnsureVisible()
            item.BackColor = Color.Lavender

            item.SubItems(4).Text = StringTable.GetString800()

            statusText.Text = (item.Index + 1) & StringTable.GetString801() & lstFiles.Items.Count & StringTable.GetString802() & item.SubItems(0).Text

            lblStatusPro.Text = StringTable.GetString803() & (item.Index + 1) & StringTable.GetString804() & lstFiles.Items.Count

            pb1.Increment(1)
            Application.DoEvents()
            _currentFile = item.SubItems(1).Text
            ' Mid takes the first three characters of the extension, including the dot. For
            ' example, "report.DOCX" gives ".DOCX", then ".DO", then ".do", so four-letter
            ' extensions share a key with their three-letter forms.
            _currentTypeKey = Mid(Path.GetExtension(_currentFile), 1, 3).ToLower

            _currentItem = item
            _currentExtension = Path.GetExtension(_currentFile)


            ' Skips are only possible when the engine check failed and wordVersion is 11 or less. A
            ' failed COM query in the Try block leaves wordVersion at 0, which meets that limit.
            If Not (engineInstalled) And wordVersion <= 11 Then
                ' A length of 5 means a dot plus four letters. Skipped rows take the Continue For
                ' path before either counter changes, so they appear in neither _countedFiles nor
                ' _failedFiles.
                If _currentExtension.Length = 5 And _currentExtension <> StringTable.GetString805() Then
                    item.SubItems(4).Text = StringTable.GetString806()
                    Continue For
                End If
            End If


            ' The worker runs one file at a time. Polling IsBusy with DoEvents keeps the form
            ' responsive and makes sure the worker has finished before the next RunWorkerAsync,
            ' which BackgroundWorker rejects while busy. _hasError is read only after the wait has
            ' ended.
            myBgWorker.RunWorkerAsync()
            Do While myBgWorker.IsBusy
                Application.DoEvents()
            Loop
            If _hasError = False Then
                item.SubItems(4).Text = StringTable.GetString807()
                ' _countedFiles counts files that succeeded and _failedFiles counts files that
                ' failed. ShowSummary displays both.
                _countedFiles = _countedFiles + 1
            Else
                _failedFiles = _failedFiles + 1
                ' Clearing the flag here means the next file starts without an error, because the
                ' worker is only expected to set it.
                _hasError = False
            End If
            item.BackColor = Color.Transparent

            ' Cancellation is checked only after the current file has finished, so a stop request
            ' never interrupts a file part-way.
            If _cancelRequested = True Then Exit For

            Application.DoEvents()

        Next

        ' Cleanup and re-enabling run after the loop whether it ended normally or by cancellation.
        ' ShowSummary comes last, so it reads the final counters.
        ReleaseComObjects()
        chkAllSorting.Enabled = True
        SetButtonsEnabled(True)
        cmdRefreshReport.Enabled = True
        btnOpenCleaner.Enabled = True
        pb1.Visible = False
        statusText.Text = StringTable.GetString808()
        ShowSummary()
        tabMain.Enabled = True
        cmdRefreshAmount.Enabled = True

    End Sub

    ''' <summary>
    ''' Copies the grand totals from the main labels rather than recomputing them, so ProcessItems
    ''' must have updated those labels first. It disables tblMain and leaves it disabled; this
    ''' method does not turn it back on.
    ''' </summary>
    Public Sub ShowSummary()

        tblMain.Enabled = False

        grpStatsPopup.BringToFront()

        lblFiles1.Text = _countedFiles

        lblWords1.Text = lblWords.Text
        lblChars1.Text = lblChars.Text
        lblCharsSp1.Text = lblCharsSp.Text
        lblLines1.Text = lblLines.Text
        lblPages1.Text = lblPages.Text

        ' The caption embeds the currency currently selected in cmbCurrency.
        label81.Text = StringTable.GetString809() & cmbCurrency.Text & StringTable.GetString810()
        lblAmount1.Text = lblAmount.Text
        txtInfo9.Text = StringTable.GetString811() & lstFiles.Items.Count
        txtInfo8.Text = StringTable.GetString812() & _countedFiles
        txtInfo7.Text = StringTable.GetString813() & _failedFiles
        txtInfo6.Text = StringTable.GetString814() & lstWordFiles.Items.Count
        txtInfo5.Text = StringTable.GetString815() & lstExcelFiles.Items.Count
        txtInfo4.Text = StringTable.GetString816() & lstPowerPointFiles.Items.Count
        txtInfo3.Text = StringTable.GetString817() & lstPDFFiles.Items.Count
        txtInfo2.Text = StringTable.GetString818() & lstPublisherFiles.Items.Count
        txtInfo1.Text = StringTable.GetString819() & lstOtherFiles.Items.Count

        grpStatsPopup.Visible = True

    End Sub

    Private Sub RouteByFileType()

        ' Any key outside the four known ones goes to CountWordFile.
        If _currentTypeKey <> StringTable.GetString755() And _currentTypeKey <> StringTable.GetString756() And _currentTypeKey <> StringTable.GetString758() And _currentTypeKey <> StringTable.GetString757() Then
            CountWordFile()
        ElseIf _currentTypeKey = StringTable.GetString755() Then
            CountExcelFile()

        ElseIf _currentTypeKey = StringTable.GetString758() Then

            ' Creating the stripper lazily covers runs where the up-front creation in ProcessItems
            ' did not happen or failed.
            If _pdfStripper Is Nothing Then
                _pdfStripper = New PDFTextStripper
            End If
            CountPdfFile(_pdfStripper)

        ElseIf _currentTypeKey = StringTable.GetString756() Then
            CountPowerPointFile()
        ElseIf _currentTypeKey = StringTable.GetString757() Then
            CountPublisherFile()
        End If
    End Sub

    ''' <summary>
    ''' CountedLines must be set before CountedPages, because one CountedPages branch divides CountedLines. A
    ''' selection with no matching branch keeps the previous value.
    ''' </summary>
    Private Sub ComputeLinesAndPages()
        Dim lineUnit = GetText(cmbLineUnit)
        If lineUnit = StringTable.GetString182() Then

            ' FormatNumber rounds to two decimals without digit grouping, so CDbl can parse the
            ' text back. For example, 1234 characters with txtLine "55" gives 22.436…, then
            ' "22.44", then 22.44. Text in txtLine or txtPage that is not numeric makes CDbl
            ' throw.
            CountedLines = CDbl(FormatNumber((CountedChars / CDbl(txtLine.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf lineUnit = StringTable.GetString161() Then

            CountedLines = CDbl(FormatNumber((CountedCharsSp / CDbl(txtLine.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf lineUnit = StringTable.GetString155() Then

            CountedLines = CDbl(FormatNumber((CountedWords / CDbl(txtLine.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        End If


        Dim pageUnit = GetText(cmbPageUnit)
        If pageUnit = StringTable.GetString182() Then

            CountedPages = CDbl(FormatNumber((CountedChars / CDbl(txtPage.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf pageUnit = StringTable.GetString161() Then

            CountedPages = CDbl(FormatNumber((CountedCharsSp / CDbl(txtPage.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf pageUnit = StringTable.GetString155() Then

            CountedPages = CDbl(FormatNumber((CountedWords / CDbl(txtPage.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf pageUnit = StringTable.GetString187() Then

            ' This branch divides the CountedLines value set above. If the line unit matched no
            ' branch, it uses whatever CountedLines held before.
            CountedPages = CDbl(FormatNumber((CountedLines / CDbl(txtPage.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))

        End If

    End Sub

    ''' <summary>
    ''' Writes the message into the list for the file type. Keys that match nothing fall through to
    ''' lstOtherFiles. Column 4 of the row receives the message.
    ''' </summary>
    Private Sub ReportFailure(ByVal typeKey As String, ByVal message As String)

        If typeKey = StringTable.GetString754() Then
            ' _currentItem.Name is used as the lookup key in the per-type list, so ProcessItems
            ' must have set _currentItem for the file being reported.
            SetSubItemText(lstWordFiles, _currentItem.Name, 4, message)
        ElseIf typeKey = StringTable.GetString755() Then
            SetSubItemText(lstExcelFiles, _currentItem.Name, 4, message)
        ElseIf typeKey = StringTable.GetString756() Then
            SetSubItemText(lstPowerPointFiles, _currentItem.Name, 4, message)
        ElseIf typeKey = StringTable.GetString757() Then
            SetSubItemText(lstPublisherFiles, _currentItem.Name, 4, message)
        ElseIf typeKey = StringTable.GetString758() Then
            SetSubItemText(lstPDFFiles, _currentItem.Name, 4, message)
        Else
            SetSubItemText(lstOtherFiles, _currentItem.Name, 4, message)
        End If
    End Sub


End Class
