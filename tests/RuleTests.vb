Imports System.IO
Imports App.Views
Imports Automation

' The rules that the jobs rest on: type keys, the free limit, folder filters, totals, prices,
' sorting, number boxes, statistics and failing files.
Public Class RuleTests
    Implements IDisposable
    ''' <summary>
    ''' A new folder for each test instance, as in the other test class.
    ''' </summary>
    Private ReadOnly dir As String = NewFolder()

    <Fact>
    Sub ExtensionKeyPicksTheListWhateverItsCase()
        Dim f = NewForm()
        ' Empty files whose extensions mix upper and lower case. Each must land in exactly the
        ' list for its type, taken in the same order as the lists below.
        Dim files = {"a.DOCX", "b.xlsm", "c.Pptx", "d.PUB", "e.pdf"}.Select(Function(n) TextFile(dir, n, "")).ToArray()
        Add(f, files)
        Dim lists = {f.lstWordFiles, f.lstExcelFiles, f.lstPowerPointFiles, f.lstPublisherFiles, f.lstPDFFiles}
        For i = 0 To 4
            Assert.Equal({files(i)}, lists(i).Items.Cast(Of ListViewItem)().Select(Function(r) r.Name).ToArray())
        Next
    End Sub

    <Fact>
    Sub FreeEditionStopsAtFiveFiles()
        Dim f = NewForm()
        Add(f, {"1", "2", "3"}.Select(Function(n) TextFile(dir, n & ".txt", n)).ToArray())
        ' Three files are already in. Adding four more gives one limit message, and only two of
        ' them are taken, so the list stops at 5.
        Assert.Equal({StringTable.GetString750()}, Boxes(DialogResult.OK, Sub() Add(f, {"4", "5", "6", "7"}.Select(Function(n) TextFile(dir, n & ".txt", n)).ToArray())))
        Assert.Equal(5, f.lstFiles.Items.Count)
        ' Once the list is full, even a single file is refused with the same message.
        Assert.Equal({StringTable.GetString750()}, Boxes(DialogResult.OK, Sub() Add(f, TextFile(dir, "8.txt", "8"))))
        Assert.Equal(5, f.lstFiles.Items.Count)
        Assert.False(Links.IsFullVersion)
    End Sub

    <Fact>
    Sub FolderFiltersLoadOnlyAndFallBackToAllFiles()
        Dim f = NewForm()
        Dim rtf = TextFile(dir, "a.rtf", "x")
        Dim txt = TextFile(dir, "b.txt", "x")
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        TextFile(dir, Path.Combine("sub", "c.rtf"), "x")
        f.lblSelectedDir.Text = dir
        Part(f, "chkAllFilesSerOn").Checked = False
        Part(f, "chkLoadOnly").Checked = True
        f.cmbLoadOnly.Text = "*.rtf"
        ' Only a.rtf is listed: the pattern keeps b.txt out, and sub/c.rtf is not found because
        ' this scan does not go into subfolders.
        Assert.Empty(Boxes(DialogResult.OK, Sub() Run(f, "ScanFolder")))
        Assert.Equal({rtf}, f.lstFiles.Items.Cast(Of ListViewItem)().Select(Function(r) r.Name).ToArray())
        Part(f, "chkLoadOnly").Checked = False
        ' With both filters off, the scan turns the all-files choice back on and lists a.rtf and
        ' b.txt, still leaving out the subfolder.
        Assert.Empty(Boxes(DialogResult.OK, Sub() Run(f, "ScanFolder")))
        Assert.True(Part(f, "chkAllFilesSerOn").Checked)
        Assert.True(f.lstFiles.Items.ContainsKey(txt))
        Assert.Equal(2, f.lstFiles.Items.Count)
    End Sub

    <Fact>
    Sub MissingOrEmptyFolderIsReported()
        Dim f = NewForm()
        f.lblSelectedDir.Text = Path.Combine(dir, "gone")
        ' A folder that does not exist and a folder with no files give different messages. Either
        ' way, the toolbar is enabled again afterwards.
        Assert.Equal({StringTable.GetString778()}, Boxes(DialogResult.OK, Sub() Run(f, "ScanFolder")))
        f.lblSelectedDir.Text = dir
        Assert.Equal({StringTable.GetString779()}, Boxes(DialogResult.OK, Sub() Run(f, "ScanFolder")))
        Assert.True(f.tlsMain.Enabled)
    End Sub

    <Fact>
    Sub RemovingFromATypeTabLowersBothTotals()
        Dim f = NewForm()
        Dim doc = Docx(dir, "a.docx", "one two")
        Dim txt = TextFile(dir, "b.txt", "three")
        Add(f, doc, txt)
        Count(f)
        f.tabMain.SelectedIndex = 1
        f.lstWordFiles.Items(doc).Selected = True
        ' Removing the row from the Word tab (index 1) must also take it out of the main list.
        ' What remains is b.txt's 1 word and its 5 characters with spaces.
        Assert.Single(Boxes(DialogResult.Yes, Sub() f.cmdRemoveSelected.PerformClick()))
        Assert.False(f.lstFiles.Items.ContainsKey(doc))
        Assert.Equal("0", f.lblWordsDoc.Text)
        Assert.Equal("1", f.lblWords.Text)
        Assert.Equal(Len("three"), CInt(f.lblCharsSp.Text))
    End Sub

    <Fact>
    Sub LinesAndPagesFollowTheirUnits()
        Dim f = NewForm()
        Dim txt = TextFile(dir, "a.txt", "aa bbb")
        Add(f, txt)
        f.cmbLineUnit.Text = StringTable.GetString161()
        f.txtLine.Text = "3"
        f.cmbPageUnit.Text = StringTable.GetString187()
        f.txtPage.Text = "4"
        f.cmbRatingUnit.Text = StringTable.GetString158()
        f.txtRate.Text = "10"
        Count(f)
        ' "aa bbb" has 6 characters with spaces (column 8) and 5 without (column 6). With 6
        ' characters over a line of 3, there are 2 lines; the page column shows 0.5 and the price
        ' at rate 10 comes to 5.
        Assert.Equal({"2", "0.5", "5", "6", "5"}, {3, 5, 7, 8, 6}.Select(Function(c) Row(f.lstFiles, txt)(c)).ToArray())
        f.cmbRatingUnit.Text = StringTable.GetString156()
        f.cmdRefreshAmount.PerformClick()
        ' Another rating unit at the same rate of 10 gives a price of 20.
        Assert.Equal("20", Row(f.lstFiles, txt)(7))
    End Sub

    <Fact>
    Sub SortComparesNumbersThenDatesThenText()
        ' Builds a row whose column 1, the column the comparers sort on, holds t.
        Dim row = Function(t As String) New ListViewItem({"x", t})
        Dim up As New ListViewItemComparer(1, SortOrder.Ascending)
        ' 9 sorting before 10 shows that numbers are compared by value, not as text.
        Assert.True(up.Compare(row("9"), row("10")) < 0)
        Assert.True(up.Compare(row("2026-01-02"), row("2025-12-31")) > 0)
        Assert.True(up.Compare(row("b"), row("a")) > 0)
        ' A number sorts before text.
        Assert.True(up.Compare(row("9"), row("a")) < 0)
        Assert.True(New ListViewItemComparer(1, SortOrder.Descending).Compare(row("9"), row("10")) > 0)
        ' Rows without a column 1 compare as equal.
        Assert.Equal(0, up.Compare(New ListViewItem("x"), New ListViewItem("y")))
    End Sub

    <Fact>
    Sub SortingIsOffWhenTheSettingIsOff()
        Dim f = NewForm()
        Add(f, TextFile(dir, "b.txt", ""), TextFile(dir, "a.txt", ""))
        f.chkAllSorting.Checked = False
        Run(f, "OnAllItemsColumnClick", Nothing, New ColumnClickEventArgs(0))
        ' With sorting off, the click leaves the rows in the order they were added.
        Assert.Equal("b.txt", f.lstFiles.Items(0).Text)
        f.chkAllowResizing.Checked = True
        Dim resize As New ColumnWidthChangingEventArgs(1, 50)
        Run(f, "OnColumnWidthChanging", Nothing, resize)
        Assert.False(resize.Cancel)
    End Sub

    <Fact>
    Sub NumberFieldsRefillAndMirror()
        Dim f = NewForm()
        f.txtLine.Text = ""
        f.txtPage.Text = ""
        f.txtFinalDiscount.Text = ""
        Run(f, "DefaultEmptyLineLength", Nothing, EventArgs.Empty)
        Run(f, "DefaultEmptyPageLength", Nothing, EventArgs.Empty)
        Run(f, "DefaultEmptyFinalDiscount", Nothing, EventArgs.Empty)
        ' Emptied boxes are refilled with line length 55, page length 1024 and discount 0.
        Assert.Equal({"55", "1024", "0"}, {f.txtLine.Text, f.txtPage.Text, f.txtFinalDiscount.Text})
        f.txtTax.Text = "7"
        ' Tax and discount are each kept in step between their two boxes, in the direction tested
        ' here.
        Assert.Equal("7", f.txtFinalTax.Text)
        f.txtFinalDiscount.Text = "3"
        Assert.Equal("3", f.txtDiscount.Text)
    End Sub

    <Fact>
    Sub StatisticsAddTaxAndDeductDiscountFromTheBase()
        Dim f = NewForm()
        f.txtFinalTax.Text = "10"
        f.txtFinalDiscount.Text = "5"
        ' FillSummary takes seven values, the last being a base of 200. A tax of 10 gives 220, and
        ' taking 5% of the base (10) off that gives 210 as the final line.
        Run(f, "FillSummary", "1", "2", "3", "4", "5", "6", "200")
        Assert.EndsWith(StringTable.GetString922() & "210", f.txtTemp.Text.Replace(vbLf, vbCrLf))
        Assert.Contains(StringTable.GetString920() & "220", f.txtTemp.Text.Replace(vbLf, vbCrLf))
        f.txtFinalTax.Text = "x"
        ' A tax that is not a number gives one message box and leaves the earlier summary, still
        ' ending in 210.
        Assert.Equal({StringTable.GetString923()}, Boxes(DialogResult.OK, Sub() Run(f, "FillSummary", "1", "2", "3", "4", "5", "6", "200")))
        Assert.EndsWith("210", f.txtTemp.Text)
    End Sub

    <Fact>
    Sub StatisticsOfATypeTabUseThatTypesTotals()
        Dim f = NewForm()
        Add(f, Docx(dir, "a.docx", "one two"), TextFile(dir, "b.txt", "three"))
        Count(f)
        f.tabMain.SelectedIndex = 1
        ' On the Word tab the statistics cover only a.docx, which is 1 file and 2 words, and the
        ' statistics panel is shown.
        f.btnExportStats.PerformClick()
        Assert.StartsWith(StringTable.GetString911() & "1", f.txtTemp.Text.Replace(vbLf, vbCrLf))
        Assert.Contains(StringTable.GetString912() & "2", f.txtTemp.Text.Replace(vbLf, vbCrLf))
        Assert.True(f.panelStats.Visible)
    End Sub

    <Fact>
    Sub FailingFileShowsItsErrorAndCountsAsFailed()
        Dim f = NewForm()
        Dim doc = TextFile(dir, "bad.docx", "not a zip")
        Dim xls = TextFile(dir, "bad.xlsx", "not a zip")
        Dim ok = TextFile(dir, "ok.txt", "fine")
        Add(f, doc, xls, ok)
        Count(f)
        ' The non-zip .docx gets a status other than success and not empty, and its Word-list row
        ' shows the same text.
        Assert.NotEqual(StringTable.GetString807(), Row(f.lstFiles, doc)(4))
        Assert.NotEqual("", Row(f.lstFiles, doc)(4))
        Assert.Equal(Row(f.lstFiles, doc)(4), Row(f.lstWordFiles, doc)(4))
        Assert.NotEqual("", Row(f.lstFiles, xls)(4))
        Assert.Equal(StringTable.GetString807(), Row(f.lstFiles, ok)(4))
        ' Two files failed, and only ok.txt's 1 word counts toward the total.
        Assert.Equal(StringTable.GetString813() & "2", f.txtInfo7.Text)
        Assert.Equal("1", f.lblWords.Text)
    End Sub

    <Fact>
    Sub PdfPagesAndPowerPointMastersAreCounted()
        Dim f = NewForm()
        Dim pdfFile = Ui.Pdf(dir, "a.pdf", "one two", "three", "four five six")
        Dim spaced = Ui.Pdf(dir, "c.pdf", "odd    word   spacing")
        Dim ppt = Pptx(dir, "b.pptx", "red green", "master words here")
        Add(f, pdfFile, ppt, spaced)
        Part(f, "chkOtherSlides").Checked = True
        Count(f)
        ' a.pdf spreads 6 words over three pages, and all 6 are counted.
        Assert.Equal("6", Row(f.lstFiles, pdfFile)(2))
        ' Runs of spaces count once: 3 words, 14 characters without spaces (3 + 4 + 7), and 16
        ' with spaces, one for each of the two gaps.
        Assert.Equal({"3", "14", "16"}, {2, 6, 8}.Select(Function(c) Row(f.lstFiles, spaced)(c)).ToArray())
        ' With other slides chosen, the master text counts as well: 2 + 3 = 5 words, and 9 + 17 =
        ' 26 characters with spaces, which is also the PowerPoint total.
        Assert.Equal("5", Row(f.lstFiles, ppt)(2))
        Assert.Equal("26", Row(f.lstFiles, ppt)(8))
        Assert.Equal("26", f.lblCharsSpPpt.Text)
    End Sub

    <Fact>
    Sub ReportOfATypeTabHoldsJustThatList()
        Dim f = NewForm()
        Add(f, Docx(dir, "a.docx", "one two"), TextFile(dir, "b.txt", "three"))
        Count(f)
        f.tabMain.SelectedIndex = 1
        Dim report = Ui.Report(Sub() ShowAndClick(f.btnExportReport, f.btnOpenReport))
        ' The report made on the Word tab lists a.docx and not the text file.
        Assert.Contains("a.docx", report)
        Assert.DoesNotContain("b.txt", report)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this after each test, as in the other test class.
        DisposeForms()
    End Sub
End Class
