' Event handlers for the main form. They keep paired check boxes and text fields in step,
' recompute per-list line, page and amount totals into labels, and show or hide overlay panels
' while toggling tblMain. They also release the late-bound Office automation objects before the
' form goes away. A tab change drives UpdateTabCheckStates, which sets the paired "active list"
' and "all files" boxes and then calls ShowTabTotals to raise the matching statistics group. Seven
' ListViews (lstFiles plus six per-type lists) each have their own files, lines, pages and amount
' labels. _cancelRequested is written by both ConfirmExit and ConfirmStop.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Automation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Forwards the click to ShowStatisticsPanel with no work of its own.
    ''' </summary>
    Private Sub OnExportStatisticsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowStatisticsPanel()
    End Sub
    ''' <summary>
    ''' Chooses a statistics group by comparing the selected tab's caption with StringTable strings.
    ''' A caption that matches none of them shows no group at all. For each per-type tab, that
    ''' list's item count is written into its files label before the group is raised. The
    ''' StringTable.GetString478() tab raises grpStats without updating a count here.
    ''' </summary>
    Private Sub ShowTabTotals()
        Select Case tabMain.SelectedTab.Text
            Case StringTable.GetString498()
                ' Items.Count is an Integer stored into Text by implicit conversion, so 12 rows
                ' show as "12".
                lblFilesDoc.Text = Me.lstWordFiles.Items.Count
                grpStatsDoc.BringToFront()
                grpStatsDoc.Visible = True
            Case StringTable.GetString501()
                lblFilesXls.Text = Me.lstExcelFiles.Items.Count
                grpStatsXls.BringToFront()
                grpStatsXls.Visible = True
            Case StringTable.GetString504()
                lblFilesPpt.Text = Me.lstPowerPointFiles.Items.Count
                grpStatsPpt.BringToFront()
                grpStatsPpt.Visible = True
            Case StringTable.GetString507()
                lblFilesPub.Text = Me.lstPublisherFiles.Items.Count
                grpStatsPub.BringToFront()
                grpStatsPub.Visible = True
            Case StringTable.GetString510()
                lblFilesPdf.Text = Me.lstPDFFiles.Items.Count
                grpStatsPdf.BringToFront()
                grpStatsPdf.Visible = True
            Case StringTable.GetString513()
                lblFilesOther.Text = Me.lstOtherFiles.Items.Count
                grpStatsOther.BringToFront()
                grpStatsOther.Visible = True
            Case StringTable.GetString478()
                grpStats.BringToFront()
                grpStats.Visible = True
        End Select
    End Sub


    ''' <summary>
    ''' Both captions become the selected tab's text followed by StringTable.GetString969(), so they
    ''' always name the list currently shown.
    ''' </summary>
    Private Sub UpdateTabCheckStates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        chkActiveListStats.Text = tabMain.SelectedTab.Text & StringTable.GetString969()
        chkActiveListReport.Text = tabMain.SelectedTab.Text & StringTable.GetString969()

        ' Per-type tabs default both checks to the active list, and the StringTable.GetString478()
        ' tab defaults them to all files. The mirror handlers below then clear the opposite box of
        ' each pair.
        If tabMain.SelectedTab.Text <> StringTable.GetString478() Then
            chkActiveListStats.Checked = True
            chkActiveListReport.Checked = True
        Else
            chkAllFilesReport.Checked = True
            chkAllFilesStats.Checked = True
        End If

        ' Runs after the checks are set, so the group raised matches the tab the captions now
        ' name.
        ShowTabTotals()

    End Sub

    ''' <summary>
    ''' Sets chkAllFilesStats to the opposite of chkActiveListStats; the paired handler below
    ''' mirrors it back.
    ''' </summary>
    Private Sub MirrorActiveListStatsCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkActiveListStats.Checked Then
            chkAllFilesStats.Checked = False
        Else
            chkAllFilesStats.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Together with MirrorActiveListStatsCheck, this keeps chkActiveListStats and chkAllFilesStats opposite.
    ''' Setting Checked to its current value raises no CheckedChanged, which ends the
    ''' back-and-forth. Checking chkAllFilesStats also returns tabMain to its first tab.
    ''' </summary>
    Private Sub ResetTabWhenAllFilesStatsChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkAllFilesStats.Checked Then
            chkActiveListStats.Checked = False

            ' Only the checking transition moves tabMain; unchecking chkAllFilesStats leaves the
            ' current tab selected.
            tabMain.SelectedIndex = 0

        Else
            chkActiveListStats.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Sets chkAllFilesReport to the opposite of chkActiveListReport, the report-side twin of
    ''' MirrorActiveListStatsCheck.
    ''' </summary>
    Private Sub MirrorActiveListReportCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkActiveListReport.Checked Then
            chkAllFilesReport.Checked = False
        Else
            chkAllFilesReport.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for chkActiveListReport and chkAllFilesReport. Checking chkAllFilesReport also returns to the first
    ''' tab.
    ''' </summary>
    Private Sub ResetTabWhenAllFilesReportChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkAllFilesReport.Checked Then
            chkActiveListReport.Checked = False
            tabMain.SelectedIndex = 0

        Else
            chkActiveListReport.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Recomputes the lines and pages columns from a count column and a length. Example: column
    ''' 6 = 2750 with txtLine = 55 gives column 3 = "50.00". Rows that read StringTable.GetString37()
    ''' in one of these columns are left out of both the recompute and that column's total. Both
    ''' labels are reset to 0 first, so an empty list shows 0.
    ''' </summary>
    Private Sub SumLineAndPageColumns(ByVal list As ListView, ByVal linesLabel As Label, ByVal pagesLabel As Label)
        ' The labels double as the running totals: each row's value is read back from the label
        ' with CDbl, added, and written back as text.
        linesLabel.Text = 0
        pagesLabel.Text = 0
        ' From here on, a statement that raises an error (for example CDbl on text that is not a
        ' number) is skipped and the loop carries on with the next statement.
        On Error Resume Next

        For Each item As ListViewItem In list.Items

            ' cmbLineUnit picks the numerator column: StringTable.GetString182() uses column 6,
            ' StringTable.GetString161() column 8, and StringTable.GetString155() column 2. If the
            ' combo text matches none of them, column 3 keeps its current text but is still added
            ' to the total.
            If item.SubItems(3).Text <> StringTable.GetString37() Then

                If cmbLineUnit.Text = StringTable.GetString182() Then
                    ' FormatNumber rounds to two decimals with no digit grouping, so the cell
                    ' always holds text such as "50.00".
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(6).Text) / CDbl(txtLine.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf cmbLineUnit.Text = StringTable.GetString161() Then
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(8).Text) / CDbl(txtLine.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf cmbLineUnit.Text = StringTable.GetString155() Then
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(2).Text) / CDbl(txtLine.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                End If

                ' The total adds the rounded cell text rather than the raw quotient; for example,
                ' rows of 50.00 and 12.35 leave the label at 62.35.
                linesLabel.Text = CDbl(linesLabel.Text) + CDbl(item.SubItems(3).Text)
            End If

            If item.SubItems(5).Text <> StringTable.GetString37() Then

                ' Pages follow the same pattern, plus a fourth choice. StringTable.GetString187()
                ' divides the lines value in column 3. That value was recomputed just above for
                ' this row, so the lines step must stay first. Example: 50.00 lines with txtPage =
                ' 25 gives "2.00".
                If cmbPageUnit.Text = StringTable.GetString182() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(6).Text) / CDbl(txtPage.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf cmbPageUnit.Text = StringTable.GetString161() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(8).Text) / CDbl(txtPage.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf cmbPageUnit.Text = StringTable.GetString155() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(2).Text) / CDbl(txtPage.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf cmbPageUnit.Text = StringTable.GetString187() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(3).Text) / CDbl(txtPage.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                End If

                ' Adds the rounded page cell to the running total, in the same way as the lines
                ' total.
                pagesLabel.Text = CDbl(pagesLabel.Text) + CDbl(item.SubItems(5).Text)

            End If


        Next
    End Sub

    ''' <summary>
    ''' For each row whose column 7 is not StringTable.GetString37(), RecalculateRow runs first and
    ''' column 7 is read afterwards. The total therefore reflects the cell as RecalculateRow leaves
    ''' it. Error skipping is switched on before the label reset, so a row that fails to convert is
    ''' skipped and the next row is still processed.
    ''' </summary>
    Private Sub SumAmountColumn(ByVal list As ListView, ByVal amountLabel As Label)
        On Error Resume Next
        amountLabel.Text = 0

        For Each item As ListViewItem In list.Items
            If item.SubItems(7).Text <> StringTable.GetString37() Then
                RecalculateRow(item)
                amountLabel.Text = CDbl(amountLabel.Text) + CDbl(item.SubItems(7).Text)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Refreshes the amount total for all seven lists, each into its own label.
    ''' </summary>
    Private Sub RecalculateAllAmounts(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SumAmountColumn(lstFiles, lblAmount)
        SumAmountColumn(lstWordFiles, lblAmountDoc)
        SumAmountColumn(lstExcelFiles, lblAmountXls)
        SumAmountColumn(lstPowerPointFiles, lblAmountPpt)
        SumAmountColumn(lstPDFFiles, lblAmountPdf)
        SumAmountColumn(lstOtherFiles, lblAmountOther)
        SumAmountColumn(lstPublisherFiles, lblAmountPub)


    End Sub
    ''' <summary>
    ''' Refreshes the line and page totals for all seven lists, each list writing to its own pair of
    ''' labels.
    ''' </summary>
    Private Sub RecalculateAllLinesAndPages(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SumLineAndPageColumns(lstFiles, lblLines, lblPages)
        SumLineAndPageColumns(lstWordFiles, lblLinesDoc, lblPagesDoc)
        SumLineAndPageColumns(lstExcelFiles, lblLinesXls, lblPagesXls)
        SumLineAndPageColumns(lstPowerPointFiles, lblLinesPpt, lblPagesPpt)
        SumLineAndPageColumns(lstPDFFiles, lblLinesPdf, lblPagesPdf)
        SumLineAndPageColumns(lstOtherFiles, lblLinesOther, lblPagesOther)
        SumLineAndPageColumns(lstPublisherFiles, lblLinesPub, lblPagesPub)
    End Sub
    ''' <summary>
    ''' Sorts lstWordFiles by the clicked column through SortListByColumn.
    ''' </summary>
    Private Sub OnWordColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstWordFiles)

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, so ConfirmExit's OK/Cancel prompt still runs and can keep the form
    ''' open.
    ''' </summary>
    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Hands Links.SupportUrl to Process.Start, which opens it with the system's handler for that
    ''' address. OpenSupportLink does the same.
    ''' </summary>
    Private Sub OpenRegisterLink(ByVal sender As Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(Links.SupportUrl)
    End Sub

    Private Sub OpenSupportLink(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(Links.SupportUrl)
    End Sub

    ''' <summary>
    ''' Like CloseForm, this goes through FormClosing and ConfirmExit before the form can close.
    ''' </summary>
    Private Sub CancelAndClose(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Shows the exit overlay and then releases the Office objects while the overlay is visible.
    ''' Because of the error skipping, a failure in any step still lets the remaining steps run.
    ''' </summary>
    Public Sub ShowExitPanel()
        On Error Resume Next
        ' Everything after Then on this single line is conditional, so tblMain is
        ' disabled only when grpStatsPopup was visible.
        If grpStatsPopup.Visible Then grpStatsPopup.Visible = False : tblMain.Enabled = False
        ' Left and Top are half the form's width and height less 125. For a 900 x 600 form this
        ' puts the panel's corner at 325, 175.
        panelExit.Left = (Me.Width / 2) - 125
        panelExit.Top = (Me.Height / 2) - 125
        panelExit.BringToFront()
        panelExit.Visible = True
        ReleaseComObjects()
    End Sub


    ''' <summary>
    ''' Opens whatever path or address sits in column 1 of the first selected lstFiles row. With
    ''' nothing selected, SelectedIndices.Item(0) throws; the error is skipped and nothing opens.
    ''' </summary>
    Private Sub OpenSelectedItemLink(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        System.Diagnostics.Process.Start(lstFiles.Items.Item(lstFiles.SelectedIndices.Item(0)).SubItems(1).Text)
    End Sub


    ''' <summary>
    ''' Moves tabControl1 to its second page; SelectSecondTabAlt below does exactly the same.
    ''' </summary>
    Private Sub SelectSecondTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        tabControl1.SelectedIndex = 1
    End Sub

    Private Sub OnStartCountingButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StartCounting()
    End Sub

    Private Sub SelectSecondTabAlt(ByVal sender As System.Object, ByVal e As System.EventArgs)
        tabControl1.SelectedIndex = 1
    End Sub

    Private Sub SelectFirstTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        tabControl1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each of these three handlers hides one overlay and re-enables tblMain, which the overlays
    ''' leave disabled while shown.
    ''' </summary>
    Private Sub HideSummaryAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grpStatsPopup.Visible = False : tblMain.Enabled = True
    End Sub
    Private Sub HideStatsPanelAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        panelStats.Visible = False : tblMain.Enabled = True
    End Sub
    Private Sub HideExitPanelAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        panelExit.Visible = False : tblMain.Enabled = True
    End Sub


    ''' <summary>
    ''' Runs on every close attempt, including the Close calls above. OK sets _cancelRequested and
    ''' releases the Office objects; any exception from the release is discarded, so closing still
    ''' proceeds. Cancel sets e.Cancel and keeps the form open.
    ''' </summary>
    Private Sub ConfirmExit(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing



        If MessageBox.Show(StringTable.GetString970(), StringTable.GetString971(), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            _cancelRequested = True
            Try
                ReleaseComObjects()
            Catch ex As Exception

            End Try

            e.Cancel = False
        Else
            e.Cancel = True

        End If


    End Sub

    ''' <summary>
    ''' Process.Kill ends the process at once, so FormClosing does not fire. ConfirmExit and
    ''' ReleaseComObjects are therefore not reached on this path.
    ''' </summary>
    Private Sub KillCurrentProcess(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            tblMain.Enabled = True
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Refills an emptied final tax box with 0; the discount, tax and rate handlers follow the same
    ''' empty-to-default pattern.
    ''' </summary>
    Private Sub DefaultEmptyFinalTax(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtFinalTax.TextLength = 0 Then txtFinalTax.Text = CStr(0)
    End Sub

    Private Sub DefaultEmptyFinalDiscount(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtFinalDiscount.TextLength = 0 Then txtFinalDiscount.Text = CStr(0)
    End Sub

    Private Sub HandleGiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub


    ''' <summary>
    ''' On load, each of the four combos gets its first entry. This gives cmbLineUnit and
    ''' cmbPageUnit a text that SumLineAndPageColumns can match before any totals are computed.
    ''' </summary>
    Private Sub ResetAllSelections(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbLoadOnly.SelectedIndex = 0 : cmbRatingUnit.SelectedIndex = 0 : cmbPageUnit.SelectedIndex = 0 : cmbLineUnit.SelectedIndex = 0
    End Sub

    Private Sub ShowHelpWindow(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shows the My.Forms default instance of HelpWindow without blocking. While it is open,
        ' later clicks reuse that same instance.
        My.Forms.HelpWindow.Show()
    End Sub

    ''' <summary>
    ''' An emptied rate box is refilled with StringTable.GetString265() instead of a number.
    ''' </summary>
    Private Sub DefaultEmptyRate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtRate.TextLength = 0 Then txtRate.Text = StringTable.GetString265()
    End Sub

    ''' <summary>
    ''' Refills an empty line length with 55. This field is the divisor for lines column 3.
    ''' </summary>
    Private Sub DefaultEmptyLineLength(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtLine.TextLength = 0 Then txtLine.Text = CStr(55)
    End Sub

    ''' <summary>
    ''' Refills an empty page length with 1024. This field is the divisor for pages column 5.
    ''' </summary>
    Private Sub DefaultEmptyPageLength(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtPage.TextLength = 0 Then txtPage.Text = CStr(1024)
    End Sub

    Private Sub OnStartCountingMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StartCounting()
    End Sub
    ''' <summary>
    ''' Each Office object gets the same steps: its StringTable.GetString799() method is called by
    ''' name, the wrapper is released, and the field is set to Nothing. Then GC.Collect and
    ''' WaitForPendingFinalizers run so any leftover runtime wrappers are finalized. Because each
    ''' field is cleared, a second call does nothing for objects already released. ShowExitPanel
    ''' and ConfirmExit both call this. One Try covers every block, so an exception at any step
    ''' skips all the releases after it.
    ''' </summary>
    Public Sub ReleaseComObjects()
        Try
            If _wordApp IsNot Nothing Then
                ' Word's call passes one extra argument, False; the other application objects are
                ' called with no arguments.
                CallByName(_wordApp, StringTable.GetString799(), CallType.Method, False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_wordApp)
                _wordApp = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()

            End If


            If _pendingState IsNot Nothing Then
                CallByName(_pendingState, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_pendingState)
                _pendingState = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()

            End If

            If _publisherApp IsNot Nothing Then
                CallByName(_publisherApp, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_publisherApp)
                _publisherApp = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
            If _excelApp IsNot Nothing Then
                ' Before its method call, Excel has a property named by StringTable.GetString866()
                ' set to False through CallType.Let.
                CallByName(_excelApp, StringTable.GetString866(), CallType.Let, False)
                CallByName(_excelApp, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_excelApp)
                _excelApp = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If

            ' _pdfStripper is only dropped: no method is called on it and ReleaseComObject is not
            ' used.
            If _pdfStripper IsNot Nothing Then
                _pdfStripper = Nothing
            End If

            If _powerPointApp IsNot Nothing Then
                CallByName(_powerPointApp, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_powerPointApp)
                _powerPointApp = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()

            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes a status line and then asks Yes/No. Yes sets _cancelRequested and No clears it, so
    ''' answering No also resets a flag that an earlier Yes set.
    ''' </summary>
    Private Sub ConfirmStop(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblStatusPro.Text = StringTable.GetString972()

        Dim answer As MsgBoxResult


        answer = MsgBox(StringTable.GetString973(), MsgBoxStyle.YesNo, StringTable.GetString974())



        If answer = MsgBoxResult.Yes Then
            _cancelRequested = True
        Else
            _cancelRequested = False
        End If
    End Sub
    ''' <summary>
    ''' Hides the folder search overlay and turns the buttons back on through
    ''' SetButtonsEnabled(True).
    ''' </summary>
    Private Sub HideSearchPanelAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        panelSearchDir.Visible = False
        SetButtonsEnabled(True)


    End Sub

    ''' <summary>
    ''' Each file-type box forwards itself to UncheckOtherBoxes, so checking any of them clears the
    ''' two exclusive options.
    ''' </summary>
    Private Sub OnWordFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkWordFiles)

    End Sub

    ''' <summary>
    ''' Checking any other option clears chkAllFilesSerOn and chkLoadOnly. The other options may stay
    ''' checked together.
    ''' </summary>
    Public Sub UncheckOtherBoxes(ByVal chk As CheckBox)
        ' Only the checking transition acts. Because of this, the boxes cleared by
        ' EnableComboWhenChecked and ClearOthersWhenChecked start no further changes through this
        ' method.
        If chk.Checked Then
            chkAllFilesSerOn.Checked = False

            chkLoadOnly.Checked = False

        End If

    End Sub
    Private Sub OnExcelFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkExcelFiles)

    End Sub

    Private Sub OnPowerPointFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkPowerpointFiles)

    End Sub

    Private Sub OnTextFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkTextFiles)

    End Sub

    Private Sub OnPdfFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkPDFFiles)

    End Sub

    Private Sub OnPublisherFilesCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(chkPublisherFiles)

    End Sub

    ''' <summary>
    ''' chkLoadOnly excludes every other option, and cmbLoadOnly is enabled only while it is
    ''' checked.
    ''' </summary>
    Private Sub EnableComboWhenChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Clearing chkAllFilesSerOn here leaves cmbLoadOnly enabled, because
        ' ClearOthersWhenChecked does nothing to the combo.
        If chkLoadOnly.Checked Then

            chkAllFilesSerOn.Checked = False

            chkWordFiles.Checked = False
            chkExcelFiles.Checked = False
            chkPowerpointFiles.Checked = False
            chkPDFFiles.Checked = False
            chkPublisherFiles.Checked = False
            chkTextFiles.Checked = False

            cmbLoadOnly.Enabled = True

        Else
            cmbLoadOnly.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' chkAllFilesSerOn excludes every other option, the same as chkLoadOnly, but it leaves
    ''' cmbLoadOnly as it is.
    ''' </summary>
    Private Sub ClearOthersWhenChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkAllFilesSerOn.Checked Then
            chkLoadOnly.Checked = False
            chkWordFiles.Checked = False
            chkExcelFiles.Checked = False
            chkPowerpointFiles.Checked = False
            chkPDFFiles.Checked = False
            chkPublisherFiles.Checked = False
            chkTextFiles.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Closes the search overlay first, then runs BrowseFolder.
    ''' </summary>
    Private Sub HideSearchPanelAndBrowse(ByVal sender As System.Object, ByVal e As System.EventArgs)
        panelSearchDir.Visible = False


        BrowseFolder()

    End Sub

    Private Sub DefaultEmptyTax(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtTax.TextLength = 0 Then txtTax.Text = CStr(0)
    End Sub

    ''' <summary>
    ''' txtTax and txtFinalTax copy each other's text in both directions, and so do
    ''' txtDiscount and txtFinalDiscount.
    ''' </summary>
    Private Sub CopyTaxToFinalTax(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Copies tax to the final tax box; the three handlers that follow pair the same way for
        ' the reverse direction and for the discount fields.
        txtFinalTax.Text = txtTax.Text
    End Sub

    Private Sub DefaultEmptyDiscount(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtDiscount.TextLength = 0 Then txtDiscount.Text = CStr(0)
    End Sub

    Private Sub CopyDiscountToFinalDiscount(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtFinalDiscount.Text = txtDiscount.Text
    End Sub

    Private Sub CopyFinalTaxToTax(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtTax.Text = txtFinalTax.Text
    End Sub

    Private Sub CopyFinalDiscountToDiscount(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtDiscount.Text = txtFinalDiscount.Text

    End Sub

    ''' <summary>
    ''' Column 0 takes 32% and column 4 takes 8% of the form width; for a 1000-pixel form that is
    ''' 320 and 80. Other columns keep their widths. The integer division result is rounded when
    ''' assigned to Width.
    ''' </summary>
    Public Sub ResizeColumns()
        On Error Resume Next
        lstFiles.Columns(0).Width = (Me.Width * 32) / 100
        lstFiles.Columns(4).Width = (Me.Width * 8) / 100
    End Sub

    ''' <summary>
    ''' Runs on every resize, so the two proportional widths follow the form's width.
    ''' </summary>
    Private Sub OnFormResize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeColumns()
    End Sub


    ''' <summary>
    ''' BackgroundWorker raises DoWork on a worker thread, so RouteByFileType runs off the UI
    ''' thread.
    ''' </summary>
    Private Sub OnWorkerDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        RouteByFileType()
    End Sub

    ''' <summary>
    ''' Forwards the click to RemoveFailedOrEmptyRows.
    ''' </summary>
    Private Sub OnCleanClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveFailedOrEmptyRows()
    End Sub

    ''' <summary>
    ''' Late-bound as Object so its members are reached by name through CallByName;
    ''' ReleaseComObjects releases it and sets it to Nothing.
    ''' </summary>
    Private _powerPointApp As Object
    ''' <summary>
    ''' Handled in ReleaseComObjects in the same way as the application objects: a call by name,
    ''' ReleaseComObject, then Nothing.
    ''' </summary>
    Private _pendingState As Object
End Class
