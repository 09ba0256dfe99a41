Imports System.IO
Imports App.Views

' One test a job of the program, each through the main window as the program builds it.
Public Class JobTests
    Implements IDisposable
    ''' <summary>
    ''' A new folder for each test, since xUnit builds a new instance of the class for every test,
    ''' so files made by one test never appear in another's folder.
    ''' </summary>
    Private ReadOnly dir As String = NewFolder()

    ' Two small text files, listed and counted.
    Private Function Counted(f As MainForm) As String()
        ' a.txt has 3 words and 11 characters without spaces, b.txt 2 words and 5, so after
        ' counting the total is 5 words. The tests below rely on these figures.
        Dim files = {TextFile(dir, "a.txt", "one two three"), TextFile(dir, "b.txt", "aa bbb")}
        Add(f, files)
        Count(f)
        Return files
    End Function

    <Fact>
    Sub AddFilesListsEachFileUnderItsTypeOnce()
        Dim f = NewForm()
        Dim doc = Docx(dir, "a.docx", "one two")
        Dim txt = TextFile(dir, "b.txt", "three")
        ' doc is passed twice and ~$a.docx is an Office owner-file name. The list ends with 2
        ' rows, so the repeat and the ~$ file are both left out, and each remaining file lands in
        ' the list for its type.
        Add(f, doc, txt, doc, TextFile(dir, "~$a.docx", ""))
        Assert.Equal(2, f.lstFiles.Items.Count)
        Assert.True(f.lstWordFiles.Items.ContainsKey(doc))
        Assert.True(f.lstOtherFiles.Items.ContainsKey(txt))
    End Sub

    <Fact>
    Sub AddFolderListsTheChosenTypesOfItsSubfolders()
        Dim f = NewForm()
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        Dim a = Docx(dir, "a.docx", "one")
        Dim c = Docx(dir, Path.Combine("sub", "c.docx"), "two")
        TextFile(dir, "b.txt", "x")
        ' A subfolder whose files cannot be read (the backslash in its name leads Mono elsewhere).
        Process.Start("mkdir", "'" & Path.Combine(dir, "un\readable") & "'").WaitForExit()
        ' Only Word files are chosen and all subfolders are searched. No message box may appear
        ' even though one subfolder cannot be read, and b.txt must stay out.
        f.lblSelectedDir.Text = dir
        Part(f, "chkAllFilesSerOn").Checked = False
        Part(f, "chkWordFiles").Checked = True
        f.optAllDirectories.Checked = True
        Assert.Empty(Boxes(DialogResult.OK, Sub() Run(f, "ScanFolder")))
        ' The names are ordered so the check does not depend on the order in which the scan finds
        ' the files.
        Assert.Equal({a, c}, f.lstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).OrderBy(Function(n) n).ToArray())
    End Sub

    <Fact>
    Sub RemoveSelectedTakesTheRowOutOfEveryListAndItsTotals()
        Dim f = NewForm()
        Dim files = Counted(f)
        ' Selecting a.txt (3 words) and answering the single confirmation with Yes leaves b.txt.
        ' Both the overall total and the other-files total drop from 5 to 2.
        f.lstFiles.Items(files(0)).Selected = True
        Assert.Single(Boxes(DialogResult.Yes, Sub() f.cmdRemoveSelected.PerformClick()))
        Assert.Equal(1, f.lstFiles.Items.Count)
        Assert.False(f.lstOtherFiles.Items.ContainsKey(files(0)))
        Assert.Equal("2", f.lblWords.Text)
        Assert.Equal("2", f.lblWordsOther.Text)
    End Sub

    <Fact>
    Sub RemoveAllClearsListsAndTotals()
        Dim f = NewForm()
        Counted(f)
        Assert.Single(Boxes(DialogResult.Yes, Sub() f.cmdRemoveAll.PerformClick()))
        Assert.Equal(0, f.lstFiles.Items.Count + f.lstOtherFiles.Items.Count)
        Assert.Equal("0", f.lblWords.Text)
    End Sub

    <Fact>
    Sub StartCountingSendsEachRowThroughItsCounter()
        Dim f = NewForm()
        ' Expected words: the .docx has 4 across its two lines, the .xlsx 3 because the hidden
        ' sheet's words are not counted, the .pptx 3 without its master text, the .pub 3 across a
        ' form feed, and the .pdf 3, giving 16 in all.
        Dim files = {Docx(dir, "a.docx", "one two three" & vbLf & "four"), Xlsx(dir, "b.xlsx", {"alpha beta", "gamma"}, hidden:={"hidden words"}),
            Pptx(dir, "c.pptx", "red green blue", "master words"), TextFile(dir, "d.pub", "one" & vbFormFeed & "three four"),
            Pdf(dir, "e.pdf", "hello pdf world")}
        Add(f, files)
        Count(f)
        Assert.Equal({"4", "3", "3", "3", "3"}, files.Select(Function(p) Row(f.lstFiles, p)(2)).ToArray())
        ' Column 4 holds each row's status, and every file must reach the same success text.
        Assert.All(files, Sub(p) Assert.Equal(Automation.StringTable.GetString807(), Row(f.lstFiles, p)(4)))
        Assert.Equal("16", f.lblWords.Text)
        Assert.Equal("4", f.lblWordsDoc.Text)
        Assert.Equal("3", f.lblWordsXls.Text)
        Assert.Equal("3", f.lblWordsPpt.Text)
        Assert.Equal("3", f.lblWordsPub.Text)
        Assert.Equal("3", f.lblWordsPdf.Text)
        ' Column 8 of the workbook row is 15: "alpha beta" has 10 characters with spaces and
        ' "gamma" 5, with the hidden words again left out.
        Assert.Equal("15", Row(f.lstFiles, files(1))(8))
        Assert.Equal("5", f.lblFiles1.Text)
    End Sub

    <Fact>
    Sub PriceFollowsRateUnitAndLineLength()
        Dim f = NewForm()
        Dim files = Counted(f)
        f.txtRate.Text = "2"
        f.cmbRatingUnit.Text = Automation.StringTable.GetString182()
        ' A rate of 2 gives 22 for a.txt and 32 in all. That matches 2 for each character without
        ' spaces: 11 × 2 for a.txt, and (11 + 5) × 2 for both files.
        f.cmdRefreshAmount.PerformClick()
        Assert.Equal("22", Row(f.lstFiles, files(0))(7))
        Assert.Equal("32", f.lblAmount.Text)
        f.txtLine.Text = "5"
        ' A line length of 5 turns a.txt's 11 characters without spaces into 2.20 lines, shown
        ' with two decimals in column 3.
        f.cmdRefreshReport.PerformClick()
        Assert.Equal("2.20", Row(f.lstFiles, files(0))(3))
    End Sub

    <Fact>
    Sub ColumnHeaderSortsUpThenDown()
        Dim f = NewForm()
        Dim files = Counted(f)
        ' Column 2 holds words. The first click sorts up, putting b.txt (2 words) before a.txt
        ' (3), and marks the header text; the second click turns the order down.
        Run(f, "OnAllItemsColumnClick", Nothing, New ColumnClickEventArgs(2))
        Assert.Equal(files(1), f.lstFiles.Items(0).Name)
        Assert.StartsWith(Automation.StringTable.GetString789(), f.lstFiles.Columns(2).Text)
        Run(f, "OnAllItemsColumnClick", Nothing, New ColumnClickEventArgs(2))
        Assert.Equal(files(0), f.lstFiles.Items(0).Name)
        ' With resizing left at its default, a width change on column 1 is cancelled.
        Dim resize As New ColumnWidthChangingEventArgs(1, 50)
        Run(f, "OnColumnWidthChanging", Nothing, resize)
        Assert.True(resize.Cancel)
    End Sub

    <Fact>
    Sub SaveReportWritesWordAndExcelReports()
        Dim f = NewForm()
        Counted(f)
        Dim word = Report(Sub() ShowAndClick(f.btnExportReport, f.btnOpenReport))
        Assert.Contains("a.txt" & vbTab & "3", word)
        Assert.Contains(vbTab & "5" & vbTab, word)
        ' The Excel report must likewise list b.txt followed by its 2 words.
        f.optXlReport.Checked = True
        Assert.Contains("b.txt" & vbTab & "2", Report(Sub() ShowAndClick(f.btnExportReport, f.btnOpenReport)))
    End Sub

    <Fact>
    Sub ExportStatisticsWritesTheTextFile()
        Dim f = NewForm()
        Counted(f)
        ' Statistics.txt is looked for in the local application data folder, which is created
        ' first in case the machine lacks it.
        Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Directory.CreateDirectory(folder)
        f.txtFinalTax.Text = "10"
        f.btnExportStats.PerformClick()
        f.optNotepadStats.Checked = True
        Try
            f.btnOpenStats.PerformClick()
        Catch ex As ComponentModel.Win32Exception
            ' This Mono cannot open a document by its type; the file is written before that.
        End Try
        ' The file is read as UTF-16 and stripped of CR, as are the expected strings, so the match
        ' holds whatever line ends the file uses. The totals checked are the 5 words and the tax
        ' of 10.
        Dim text = File.ReadAllText(Path.Combine(folder, "Statistics.txt"), System.Text.Encoding.Unicode).Replace(vbCr, "")
        Assert.Contains((Automation.StringTable.GetString912() & "5").Replace(vbCr, ""), text)
        Assert.Contains((Automation.StringTable.GetString918() & "10" & Automation.StringTable.GetString919()).Replace(vbCr, ""), text)
        ' Once the statistics have been opened, their panel is closed again.
        Assert.False(f.panelStats.Visible)
    End Sub

    <Fact>
    Sub SwitchingTabsShowsThatTypesTotals()
        Dim f = NewForm()
        ' Tab index 2 must show the Excel totals group and retitle the statistics check box for
        ' that type.
        f.tabMain.SelectedIndex = 2
        Assert.True(f.grpStatsXls.Visible)
        Assert.Equal(Automation.StringTable.GetString501() & Automation.StringTable.GetString969(), Part(f, "chkActiveListStats").Text)
        Assert.True(Part(f, "chkActiveListReport").Checked)
    End Sub

    <Fact>
    Sub WordPartsAreCountedOnlyWhenChosen()
        Dim f = NewForm()
        Dim doc = Docx(dir, "a.docx", "one two", header:="three four", footnote:="five")
        Add(f, doc)
        Part(f, "chkHeader").Checked = False
        Part(f, "chkFootNote").Checked = False
        ' With header and footnote left out, only the body's 2 words count.
        Count(f)
        Assert.Equal("2", Row(f.lstFiles, doc)(2))
        Part(f, "chkHeader").Checked = True
        Part(f, "chkFootNote").Checked = True
        ' With both parts back in, the header's 2 words and the footnote's 1 bring the row to 5.
        Count(f)
        Assert.Equal("5", Row(f.lstFiles, doc)(2))
    End Sub

    <Fact>
    Sub HelpOpensTheHelpWindow()
        Dim f = NewForm()
        f.cmdHelp.PerformClick()
        Assert.Contains(Application.OpenForms.OfType(Of HelpWindow)(), Function(h) h.Visible)
    End Sub

    <Fact>
    Sub ExitAsksFirstAndOffersTheExitPanel()
        Dim f = NewForm()
        ' Closing first asks in exactly one message box; answering Cancel keeps the form open.
        Assert.Single(Boxes(DialogResult.Cancel, Sub() f.Close()))
        Assert.True(f.Visible)
        f.cmdExit.PerformClick()
        Assert.True(f.panelExit.Visible)
        f.btnExitCancel.PerformClick()
        Assert.False(f.panelExit.Visible)
        ' Answering OK to the same question closes the form.
        Assert.Single(Boxes(DialogResult.OK, Sub() f.Close()))
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Sub DoubleClickOpensTheRowsFile()
        Dim f = NewForm()
        Dim marker = Path.Combine(dir, "opened")
        ' A shell script that creates the marker file when it runs, so the test can see that
        ' opening the row's file really ran it.
        Dim script = TextFile(dir, "open-me.sh", "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Add(f, script)
        f.lstFiles.Items(0).Selected = True
        Run(f, "OpenSelectedItemLink", Nothing, Nothing)
        Dim waited = 0
        ' The file is opened in another process, so the test polls every 100 ms and gives up after
        ' 51 waits, about 5 seconds.
        Do Until File.Exists(marker) OrElse waited > 50
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        Assert.True(File.Exists(marker))
    End Sub

    <Fact>
    Sub CleanerRemovesFailedThenEmptyRows()
        Dim f = NewForm()
        Dim good = TextFile(dir, "good.txt", "a b")
        Dim empty = TextFile(dir, "empty.txt", "")
        Dim bad = TextFile(dir, "bad.pdf", "not a pdf")
        Add(f, good, empty, bad)
        Count(f)
        ' The first clean, with its default option, must drop the failed bad.pdf from both the
        ' main and the PDF list, leaving good.txt and empty.txt.
        ShowAndClick(f.btnOpenCleaner, f.btnClean)
        Assert.False(f.lstFiles.Items.ContainsKey(bad) OrElse f.lstPDFFiles.Items.ContainsKey(bad))
        Assert.Equal(2, f.lstFiles.Items.Count)
        f.optRemoveZeroRC.Checked = True
        ' With the option for rows that counted zero, empty.txt goes too, and the total stays at
        ' the 2 words of good.txt.
        ShowAndClick(f.btnOpenCleaner, f.btnClean)
        Assert.Equal({good}, f.lstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToArray())
        Assert.Equal("2", f.lblWords.Text)
    End Sub

    <Fact>
    Sub NumberBoxesTakeOneSeparatorAndEmptyRateGetsItsDefault()
        Dim f = NewForm()
        f.txtRate.Text = "1.5"
        ' The box already holds a decimal point, so a second "." is swallowed (Handled) while a
        ' digit still goes through.
        Dim dot As New KeyPressEventArgs("."c)
        Run(f.txtRate, "DecimalTextBox_KeyPress", f.txtRate, dot)
        Assert.True(dot.Handled)
        Dim digit As New KeyPressEventArgs("7"c)
        Run(f.txtRate, "DecimalTextBox_KeyPress", f.txtRate, digit)
        Assert.False(digit.Handled)
        f.txtRate.Text = ""
        ' Leaving the rate empty must refill it with its default text.
        Run(f, "DefaultEmptyRate", Nothing, EventArgs.Empty)
        Assert.Equal(Automation.StringTable.GetString265(), f.txtRate.Text)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this after each test, because the class implements IDisposable.
        DisposeForms()
    End Sub
End Class
