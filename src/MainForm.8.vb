Imports System.IO

Imports org.pdfbox.pdfparser
Imports org.pdfbox.pdmodel
Imports org.pdfbox.util

Imports Microsoft.Win32
Imports Automation

Partial Public Class MainForm
    Inherits Form

#Region " Vars "
    Private _fileSizeTotal As Long
    Private _elapsedTicks As Long
    Private _comObject As Object
    Private _currentExtension As String
    Private _cachedSettings As Object
    Private PartsCost As Double
    Private LaborCost As Double
    Private TravelCost As Double
    Private MiscCost As Double
    Private SuppliesCost As Double
#End Region


    Private Sub ResetCounters()
        ' Assigning 0 converts to the text "0".
        EighteenthLabel.Text = 0
        FifteenthLabel.Text = 0
        SixteenthLabel.Text = 0
        SeventeenthLabel.Text = 0
        CountLabel05.Text = 0
        FourteenthLabel.Text = 0
        PercentLabel.Text = 0
        SpeedLabel.Text = 0
        TitleLabel.Text = 0
        ElapsedLabel.Text = 0
        StatusLabel.Text = 0
        TargetLabel.Text = 0
        GetSeventhLabel.Text = 0
        GetFifthLabel.Text = 0
        GetSecondLabel.Text = 0
        GetFourthLabel.Text = 0
        GetThirdLabel.Text = 0
        GetNinthLabel.Text = 0
        GetTwentyFirstLabel.Text = 0
        GetNineteenthLabel.Text = 0
        GetSixteenthLabel.Text = 0
        CountLabel22.Text = 0
        GetSeventeenthLabel.Text = 0
        CountLabel24.Text = 0
        CountLabel25.Text = 0
        CountLabel26.Text = 0
        CountLabel27.Text = 0
        CountLabel28.Text = 0
        CountLabel29.Text = 0
        CountLabel30.Text = 0
        CountLabel31.Text = 0
        CountLabel32.Text = 0
        CountLabel33.Text = 0
        CountLabel34.Text = 0
        CountLabel35.Text = 0
        CountLabel36.Text = 0
        CountLabel37.Text = 0
        CountLabel38.Text = 0
        CountLabel39.Text = 0
        CountLabel40.Text = 0
        CountLabel41.Text = 0
        CountLabel42.Text = 0


        VersionLabel.Text = StringTable.GetString37()

        _clickCount = 0
        _dragStartX = 0
        _charCount = 0
        _retryCount = 0
        _pageCount = 0
        _lastIndex = 0
        _cancelRequested = False
        _hasError = False

    End Sub


    Private Sub SetButtonsEnabled(ByVal asp As Boolean)
        MoveUpButton.Enabled = asp
        GetMainMenu.Enabled = asp
        MainToolStrip.Enabled = asp
        ToolbarPanel.Enabled = asp
    End Sub

    Public Function CheckEngineInstalled() As Boolean
        ' CreateObject runs before On Error Resume Next, so a failure to create the object still
        ' throws to the caller.
        Dim objexcel = CreateObject(StringTable.GetString793(), StringTable.GetString37())
        Dim f As Object = StringTable.GetString794()
        On Error Resume Next
        ' If this call fails, openwrkbk stays empty and the function returns False unless that
        ' matches the expected value.
        Dim openwrkbk = CallByName(objexcel, StringTable.GetString795(), CallType.Get, f & StringTable.GetString796())
        If openwrkbk = StringTable.GetString797() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Files are handled one at a time. The list, progress bar and summary counters all depend on
    ''' this method running on the UI thread.
    ''' </summary>
    Private Sub ProcessItems()
        Dim doTime As Boolean = CheckEngineInstalled()

        _currentFile = StringTable.GetString37()
        _currentDirectory = StringTable.GetString37()
        _fileSizeTotal = 0
        _elapsedTicks = 0
        Dim Total As Integer

        Dim I As Integer = 0

        GetApplyButton.Enabled = False
        TabControl1.Enabled = False

        Try

            Dim objexcelz = CreateObject(StringTable.GetString798(), StringTable.GetString37())
            Total = CInt(CallByName(objexcelz, StringTable.GetString21(), CallType.Get))
            CallByName(objexcelz, StringTable.GetString799(), CallType.Method, False)

            objexcelz = Nothing


            If ListView4.Items.Count = 0 Then

            Else

                ' One PDFTextStripper is created up front when PDFs are listed. RouteByFileType
                ' creates it lazily otherwise, and then reuses it for every PDF.
                _cachedSettings = New PDFTextStripper


            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        FileProgressBar.Value = 0

        FileProgressBar.Visible = True
        ' The maximum equals the item count because every item increments once, whether it is
        ' skipped or processed.
        FileProgressBar.Maximum = ResultsListView.Items.Count

        For Each objitm As ListViewItem In ResultsListView.Items

            objitm.UseItemStyleForSubItems = True
            objitm.EnsureVisible()
            objitm.BackColor = Color.Lavender

            objitm.SubItems(4).Text = StringTable.GetString800()

            StatusText.Text = (objitm.Index + 1) & StringTable.GetString801() & ResultsListView.Items.Count & StringTable.GetString802() & objitm.SubItems(0).Text

            VersionLabel.Text = StringTable.GetString803() & (objitm.Index + 1) & StringTable.GetString804() & ResultsListView.Items.Count

            FileProgressBar.Increment(1)
            Application.DoEvents()
            _currentFile = objitm.SubItems(1).Text
            ' The first three characters include the dot, so ".docx" gives ".do". RouteByFileType
            ' routes on this short key.
            _currentDirectory = Mid(Path.GetExtension(_currentFile), 1, 3).ToLower

            _selectedItem = objitm
            _currentExtension = Path.GetExtension(_currentFile)


            ' Skips are only possible when the engine check failed and Total is 11 or less. A
            ' failed COM query in the Try block leaves Total at 0, which meets that limit.
            If Not (doTime) And Total <= 11 Then
                ' A length of 5 includes the dot, so ".xlsx" matches. Skipped files get a status
                ' but still advance the progress bar.
                If _currentExtension.Length = 5 And _currentExtension <> StringTable.GetString805() Then
                    objitm.SubItems(4).Text = StringTable.GetString806()
                    Continue For
                End If
            End If


            ' The wait loop makes each file finish before the next starts, while DoEvents keeps
            ' the form repainting and responsive to a cancel click.
            CopyWorker.RunWorkerAsync()
            Do While CopyWorker.IsBusy
                Application.DoEvents()
            Loop
            ' _hasError is read only after the worker has finished. It is reset only on the
            ' failure path, so the next file always starts with it False.
            If _hasError = False Then
                objitm.SubItems(4).Text = StringTable.GetString807()
                ' _fileSizeTotal counts files that succeeded and _elapsedTicks counts files that
                ' failed. ShowSummary displays both.
                _fileSizeTotal = _fileSizeTotal + 1
            Else
                _elapsedTicks = _elapsedTicks + 1
                _hasError = False
            End If
            objitm.BackColor = Color.Transparent

            ' Cancellation is checked only after a file completes, so the file in progress is
            ' never cut off.
            If _cancelRequested = True Then Exit For

            Application.DoEvents()

        Next

        ReleaseComObjects()
        ReadOnlyCheckBox.Enabled = True
        SetButtonsEnabled(True)
        GoButton.Enabled = True
        SelectButton.Enabled = True
        FileProgressBar.Visible = False
        StatusText.Text = StringTable.GetString808()
        ShowSummary()
        TabControl1.Enabled = True
        GetApplyButton.Enabled = True

    End Sub

    Public Sub ShowSummary()

        ' Input stays disabled while the summary panel is shown.
        InputPanel.Enabled = False

        GetActionPanel.BringToFront()

        GetNoteLabelOne.Text = _fileSizeTotal

        GetValueLabelThree.Text = EighteenthLabel.Text
        GetStatusLabelThree.Text = SeventeenthLabel.Text
        GetStatusLabelTwo.Text = CountLabel05.Text
        GetStatusLabelOne.Text = SixteenthLabel.Text
        GetValueLabelOne.Text = FifteenthLabel.Text

        GetNoteLabelThree.Text = StringTable.GetString809() & FourthComboBox.Text & StringTable.GetString810()
        GetValueLabelFive.Text = FourteenthLabel.Text
        GetInputBox.Text = StringTable.GetString811() & ResultsListView.Items.Count
        GetEighthTextBox.Text = StringTable.GetString812() & _fileSizeTotal
        GetSeventhTextBox.Text = StringTable.GetString813() & _elapsedTicks
        GetSixthTextBox.Text = StringTable.GetString814() & WholeListView.Items.Count
        GetFifthTextBox.Text = StringTable.GetString815() & ListView2.Items.Count
        TextFileTotalBox.Text = StringTable.GetString816() & ListView3.Items.Count
        GetThirdTextBox.Text = StringTable.GetString817() & ListView4.Items.Count
        GetSecondTextBox.Text = StringTable.GetString818() & ListView5.Items.Count
        GetFirstTextBox.Text = StringTable.GetString819() & ListView6.Items.Count

        GetActionPanel.Visible = True

    End Sub

    Private Sub RouteByFileType()

        ' Any key outside the four known ones goes to ConvertCurrentFile.
        If _currentDirectory <> StringTable.GetString755() And _currentDirectory <> StringTable.GetString756() And _currentDirectory <> StringTable.GetString758() And _currentDirectory <> StringTable.GetString757() Then
            ConvertCurrentFile()
        ElseIf _currentDirectory = StringTable.GetString755() Then
            CountWords()

        ElseIf _currentDirectory = StringTable.GetString758() Then

            If _cachedSettings Is Nothing Then
                _cachedSettings = New PDFTextStripper
            End If
            ExtractPdfText(_cachedSettings)

        ElseIf _currentDirectory = StringTable.GetString756() Then
            CountDocumentWords()
        ElseIf _currentDirectory = StringTable.GetString757() Then
            CountWords2()
        End If
    End Sub

    ''' <summary>
    ''' LaborCost must be set before TravelCost, because one TravelCost branch divides LaborCost. A
    ''' selection with no matching branch keeps the previous value.
    ''' </summary>
    Private Sub ComputeRates()
        Dim fple = GetText(SecondComboBox)
        If fple = StringTable.GetString182() Then

            ' FormatNumber rounds to 2 places without digit grouping, so CDbl reads the text back.
            ' For example, 1234.567 / 1 gives "1234.57", which becomes 1234.57. Empty text makes
            ' CDbl throw, and "0" gives Infinity.
            LaborCost = CDbl(FormatNumber((SuppliesCost / CDbl(ServerTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf fple = StringTable.GetString161() Then

            LaborCost = CDbl(FormatNumber((MiscCost / CDbl(ServerTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf fple = StringTable.GetString155() Then

            LaborCost = CDbl(FormatNumber((PartsCost / CDbl(ServerTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        End If


        Dim fplecp = GetText(ThirdComboBox)
        If fplecp = StringTable.GetString182() Then

            TravelCost = CDbl(FormatNumber((SuppliesCost / CDbl(PortTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf fplecp = StringTable.GetString161() Then

            TravelCost = CDbl(FormatNumber((MiscCost / CDbl(PortTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf fplecp = StringTable.GetString155() Then

            TravelCost = CDbl(FormatNumber((PartsCost / CDbl(PortTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))
        ElseIf fplecp = StringTable.GetString187() Then

            TravelCost = CDbl(FormatNumber((LaborCost / CDbl(PortTextBox.Text)), 2, TriState.UseDefault, TriState.UseDefault, TriState.False))

        End If

    End Sub

    ''' <summary>
    ''' Writes the message into the list for the file type. Keys that match nothing fall through to
    ''' ListView6, and WholeListView alone uses SetCellValue instead of column 4.
    ''' </summary>
    Private Sub ReportFailure(ByVal s As String, ByVal mnss1 As String)

        If s = StringTable.GetString754() Then
            SetCellValue(WholeListView, _selectedItem.Name, mnss1)
        ElseIf s = StringTable.GetString755() Then
            SetSubItemText(ListView2, _selectedItem.Name, 4, mnss1)
        ElseIf s = StringTable.GetString756() Then
            SetSubItemText(ListView3, _selectedItem.Name, 4, mnss1)
        ElseIf s = StringTable.GetString757() Then
            SetSubItemText(ListView5, _selectedItem.Name, 4, mnss1)
        ElseIf s = StringTable.GetString758() Then
            SetSubItemText(ListView4, _selectedItem.Name, 4, mnss1)
        Else
            SetSubItemText(ListView6, _selectedItem.Name, 4, mnss1)
        End If
    End Sub


End Class
