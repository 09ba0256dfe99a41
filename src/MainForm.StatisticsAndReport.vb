' Shows the statistics panel and exports the report for the main form, choosing data by the text
' of the selected tab. Each tab text is matched against a StringTable entry and mapped to one file
' list and its set of count labels. ShowStatisticsPanel hands that tab's label texts to
' FillSummary and centres panelStats. OnOpenReportClick hands the list and labels to
' AppendListRecord, either directly for lstFiles or through AppendRecord for the selected tab.
Imports Automation

Partial Public Class MainForm
    Inherits Form

    Sub ShowStatisticsPanel()
        ' An empty lstFiles shows a message and opens no panel, so the statistics are never filled
        ' from an empty list.
        If lstFiles.Items.Count = 0 Then
            MsgBox(StringTable.GetString909, MsgBoxStyle.Information, StringTable.GetString936)
            grpButtons.Enabled = True
        Else
            ' The button group stays disabled while the panel is open; OnOpenReportClick is one
            ' place that turns it back on.
            grpButtons.Enabled = False

            txtTemp.Text = StringTable.GetString37
            Dim tabName As String = tabMain.SelectedTab.Text
            Select Case tabName
                Case StringTable.GetString498
                    ' FillSummary takes files, words, chars, chars-with-spaces, lines, pages,
                    ' amount, which is a different order from AppendListRecord, so check the order
                    ' when adding a tab.
                    FillSummary(lblFilesDoc.Text, lblWordsDoc.Text, lblCharactersDoc.Text, lblCharsSpDoc.Text, lblLinesDoc.Text, lblPagesDoc.Text, lblAmountDoc.Text)
                Case StringTable.GetString501
                    FillSummary(lblFilesXls.Text, lblWordsXls.Text, lblCharsXls.Text, lblCharsSpXls.Text, lblLinesXls.Text, lblPagesXls.Text, lblAmountXls.Text)
                Case StringTable.GetString504
                    FillSummary(lblFilesPpt.Text, lblWordsPpt.Text, lblCharsPpt.Text, lblCharsSpPpt.Text, lblLinesPpt.Text, lblPagesPpt.Text, lblAmountPpt.Text)
                Case StringTable.GetString507
                    FillSummary(lblFilesPub.Text, lblWordsPub.Text, lblCharsPub.Text, lblCharsSpPub.Text, lblLinesPub.Text, lblPagesPub.Text, lblAmountPub.Text)
                Case StringTable.GetString510
                    FillSummary(lblFilesPdf.Text, lblWordsPdf.Text, lblCharsPdf.Text, lblCharsSpPdf.Text, lblLinesPdf.Text, lblPagesPdf.Text, lblAmountPdf.Text)
                Case StringTable.GetString513
                    FillSummary(lblFilesOther.Text, lblWordsOther.Text, lblCharsOther.Text, lblCharsSpOther.Text, lblLinesOther.Text, lblPagesOther.Text, lblAmountOther.Text)
                Case StringTable.GetString478
                    FillSummary(lblFiles.Text, lblWords.Text, lblChars.Text, lblCharsSp.Text, lblLines.Text, lblPages.Text, lblAmount.Text)
            End Select
            ' Lets queued UI messages run so the filled values can repaint before the panel
            ' appears.
            System.Windows.Forms.Application.DoEvents()
            ' The all-files option is cleared unless the selected tab is the all-files tab itself.
            If Not tabMain.SelectedTab.Text = StringTable.GetString478 Then chkAllFilesStats.Checked = False

            ' Width / 2 gives a Double that VB rounds to an Integer, so a 900-wide form gives Left
            ' 300 and a 901-wide form gives 300.5, rounded to 300.
            panelStats.Left = Me.Width / 2 - 150
            panelStats.Top = Me.Height / 2 - 150
            panelStats.BringToFront()
            panelStats.Visible = True
        End If
    End Sub
    Private Sub OnExportStatsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowStatisticsPanel()
    End Sub
    ''' <summary>
    ''' This handler and the next two all open the same report panel through ShowReportPanel.
    ''' </summary>
    Private Sub OnSaveReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowReportPanel()
    End Sub
    Private Sub OnExportReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowReportPanel()
    End Sub
    Private Sub OnSaveReportMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowReportPanel()
    End Sub
    ''' <summary>
    ''' Routes the flag to AppendListRecord with the list and labels for the named tab. A tab text
    ''' that matches no case does nothing.
    ''' </summary>
    Private Sub AppendRecord(ByVal flag As Boolean, ByVal tabName As String)
        Select Case tabName
            Case StringTable.GetString498
                ' The label order is amount, words, lines, pages, chars, chars-with-spaces, unlike
                ' FillSummary's order.
                AppendListRecord(flag, lstWordFiles, lblAmountDoc.Text, lblWordsDoc.Text, lblLinesDoc.Text, lblPagesDoc.Text, lblCharactersDoc.Text, lblCharsSpDoc.Text)
            Case StringTable.GetString501
                AppendListRecord(flag, lstExcelFiles, lblAmountXls.Text, lblWordsXls.Text, lblLinesXls.Text, lblPagesXls.Text, lblCharsXls.Text, lblCharsSpXls.Text)
            Case StringTable.GetString504
                AppendListRecord(flag, lstPowerPointFiles, lblAmountPpt.Text, lblWordsPpt.Text, lblLinesPpt.Text, lblPagesPpt.Text, lblCharsPpt.Text, lblCharsSpPpt.Text)
            Case StringTable.GetString507
                AppendListRecord(flag, lstPublisherFiles, lblAmountPub.Text, lblWordsPub.Text, lblLinesPub.Text, lblPagesPub.Text, lblCharsPub.Text, lblCharsSpPub.Text)
            Case StringTable.GetString510
                AppendListRecord(flag, lstPDFFiles, lblAmountPdf.Text, lblWordsPdf.Text, lblLinesPdf.Text, lblPagesPdf.Text, lblCharsPdf.Text, lblCharsSpPdf.Text)
            Case StringTable.GetString513
                AppendListRecord(flag, lstOtherFiles, lblAmountOther.Text, lblWordsOther.Text, lblLinesOther.Text, lblPagesOther.Text, lblCharsOther.Text, lblCharsSpOther.Text)
            Case StringTable.GetString478
                AppendListRecord(flag, lstFiles, lblAmount.Text, lblWords.Text, lblLines.Text, lblPages.Text, lblChars.Text, lblCharsSp.Text)
        End Select
    End Sub
    Private Sub OnOpenReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.panelReport.Visible = False
        Me.grpButtons.Enabled = True
        lblStatusPro.Text = StringTable.GetString937
        Me.panelFileProcessing.Visible = True
        ' Repaints the processing panel before the export runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()

        ' Each option is a separate If, so each checked option runs its own export: optDocReport
        ' passes False and optXlReport passes True.
        If optDocReport.Checked Then
            ' When chkAllFilesReport is checked, lstFiles is exported whatever tab is
            ' selected.
            If chkAllFilesReport.Checked Then
                AppendListRecord(False, lstFiles, lblAmount.Text, lblWords.Text, lblLines.Text, lblPages.Text, lblChars.Text, lblCharsSp.Text)
            Else
                AppendRecord(False, tabMain.SelectedTab.Text)
            End If
        End If
        If optXlReport.Checked Then
            If chkAllFilesReport.Checked Then
                AppendListRecord(True, lstFiles, lblAmount.Text, lblWords.Text, lblLines.Text, lblPages.Text, lblChars.Text, lblCharsSp.Text)
            Else
                AppendRecord(True, tabMain.SelectedTab.Text)
            End If
        End If
        ' Puts the status label back to the same string that ShowStatisticsPanel puts in txtTemp.
        lblStatusPro.Text = StringTable.GetString37
        Me.panelFileProcessing.Visible = False
        panelReport.Visible = False
    End Sub

End Class
