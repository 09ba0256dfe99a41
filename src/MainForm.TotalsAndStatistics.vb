' Accumulates per-file counts into the file list, the per-type lists and running-total labels,
' then builds a priced text summary and exports it. Counts sit in five CountedXxx fields that
' ResetFileCounts zeroes and AddCountsToTotals writes into the current row and adds onto labels.
' Those labels hold their running sums as text, so each addition parses the label, adds, and
' writes it back. FillSummary composes the summary into txtTemp, and OnOpenStatsClick saves
' txtTemp to the local application data folder in one of three forms and opens the file.
Imports System.IO
Imports Automation

Partial Public Class MainForm
	Inherits Form

	''' <summary>
	''' Adds the current count fields to the current row, to the overall total labels and to one
	''' file type's list and totals. Each call adds again, so running it twice for one row
	''' counts that row twice.
	''' </summary>
	Private Sub AddCountsToTotals(ByVal typeKey As String)

		' Each matching branch below clears this, so lstOtherFiles gets the row only when typeKey
		' matches none of the five names.
		Dim useDefault As Boolean = True
		' Set from column 7 once RecalculateRow has run, so every type amount label below gets the
		' same figure just added to lblAmount.
		Dim rowTotal As Double = 0.0
		' One handler covers all steps, and a throw leaves earlier additions in place: with
		' lblPages holding text, words and lines are added and the row's pages cell is set, but no
		' later total changes.
		Try
			' Each count goes into the row's own cell first, then onto the running total label.
			' CDbl throws if a label does not hold a number.
			SetCellValue(lblWords, _currentItem.SubItems(2), CStr(Me.CountedWords))
			' Example: CountedWords 120 and lblWords "1000" give "1120"; the row cell got "120" on
			' the line before.
			SetCellValue(lblWords, lblWords, CStr(Me.CountedWords + CDbl(lblWords.Text)))
			SetCellValue(lblLines, _currentItem.SubItems(3), CStr(Me.CountedLines))
			SetCellValue(lblLines, lblLines, CStr(Me.CountedLines + CDbl(lblLines.Text)))
			SetCellValue(lblPages, _currentItem.SubItems(5), CStr(Me.CountedPages))
			SetCellValue(lblPages, lblPages, CStr(Me.CountedPages + CDbl(lblPages.Text)))
			SetCellValue(lblChars, _currentItem.SubItems(6), CStr(Me.CountedChars))
			SetCellValue(lblChars, lblChars, CStr(Me.CountedChars + CDbl(lblChars.Text)))
			SetCellValue(lblCharsSp, _currentItem.SubItems(8), CStr(Me.CountedCharsSp))
			SetCellValue(lblCharsSp, lblCharsSp, CStr(Me.CountedCharsSp + CDbl(lblCharsSp.Text)))
			' Column 7 is read only after RecalculateRow runs on the row holding this file's
			' freshly written counts.
			RecalculateRow(_currentItem)
			' Example: column 7 "25.5" and lblAmount "100" give "125.5".
			SetCellValue(lblAmount, lblAmount, CStr(CDbl(_currentItem.SubItems(7).Text) + CDbl(lblAmount.Text)))
			rowTotal = CDbl(_currentItem.SubItems(7).Text)

			' Type lists find their row by the current item's Name. Columns 2, 3, 5, 6 and 8
			' hold words, lines, pages, characters and with spaces, and column 4 takes a text value.
			Dim itemName As String = _currentItem.Name
			' The five type checks are separate Ifs rather than ElseIf, so each comparison is made
			' even after an earlier one matched.
			If typeKey = StringTable.GetString754() Then
				SetSubItemValue(lstWordFiles, itemName, 2, Me.CountedWords)
				SetSubItemValue(lstWordFiles, itemName, 3, Me.CountedLines)
				SetSubItemValue(lstWordFiles, itemName, 5, Me.CountedPages)
				SetSubItemValue(lstWordFiles, itemName, 6, Me.CountedChars)
				SetSubItemValue(lstWordFiles, itemName, 8, Me.CountedCharsSp)
				' Runs only after all five count columns of the type row are set.
				UpdateTotalColumn(lstWordFiles, itemName)

				' A failure setting the column 4 text is ignored so the type totals still
				' update.
				Try : SetSubItemText(lstWordFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(lblWordsDoc, lblWordsDoc, CStr(Me.CountedWords + CDbl(lblWordsDoc.Text)))
				SetCellValue(lblLinesDoc, lblLinesDoc, CStr(Me.CountedLines + CDbl(lblLinesDoc.Text)))
				SetCellValue(lblPagesDoc, lblPagesDoc, CStr(Me.CountedPages + CDbl(lblPagesDoc.Text)))
				SetCellValue(lblCharactersDoc, lblCharactersDoc, CStr(Me.CountedChars + CDbl(lblCharactersDoc.Text)))
				SetCellValue(lblCharsSpDoc, lblCharsSpDoc, CStr(Me.CountedCharsSp + CDbl(lblCharsSpDoc.Text)))
				' Adds rowTotal, the row's column 7 amount, rather than rereading the cell.
				SetCellValue(lblAmountDoc, lblAmountDoc, CStr(rowTotal + CDbl(lblAmountDoc.Text)))
				useDefault = False
			End If

			If typeKey = StringTable.GetString755() Then
				SetSubItemValue(lstExcelFiles, itemName, 2, Me.CountedWords)
				SetSubItemValue(lstExcelFiles, itemName, 3, Me.CountedLines)
				SetSubItemValue(lstExcelFiles, itemName, 5, Me.CountedPages)
				SetSubItemValue(lstExcelFiles, itemName, 6, Me.CountedChars)
				SetSubItemValue(lstExcelFiles, itemName, 8, Me.CountedCharsSp)
				UpdateTotalColumn(lstExcelFiles, itemName)

				Try : SetSubItemText(lstExcelFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(lblWordsXls, lblWordsXls, CStr(Me.CountedWords + CDbl(lblWordsXls.Text)))
				SetCellValue(lblLinesXls, lblLinesXls, CStr(Me.CountedLines + CDbl(lblLinesXls.Text)))
				SetCellValue(lblPagesXls, lblPagesXls, CStr(Me.CountedPages + CDbl(lblPagesXls.Text)))
				SetCellValue(lblCharsXls, lblCharsXls, CStr(Me.CountedChars + CDbl(lblCharsXls.Text)))
				SetCellValue(lblCharsSpXls, lblCharsSpXls, CStr(Me.CountedCharsSp + CDbl(lblCharsSpXls.Text)))
				SetCellValue(lblAmountXls, lblAmountXls, CStr(rowTotal + CDbl(lblAmountXls.Text)))
				useDefault = False
			End If

			If typeKey = StringTable.GetString756() Then
				SetSubItemValue(lstPowerPointFiles, itemName, 2, Me.CountedWords)
				SetSubItemValue(lstPowerPointFiles, itemName, 3, Me.CountedLines)
				SetSubItemValue(lstPowerPointFiles, itemName, 5, Me.CountedPages)
				SetSubItemValue(lstPowerPointFiles, itemName, 6, Me.CountedChars)
				SetSubItemValue(lstPowerPointFiles, itemName, 8, Me.CountedCharsSp)
				UpdateTotalColumn(lstPowerPointFiles, itemName)

				Try : SetSubItemText(lstPowerPointFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(lblWordsPpt, lblWordsPpt, CStr(Me.CountedWords + CDbl(lblWordsPpt.Text)))
				SetCellValue(lblWordsPpt, lblLinesPpt, CStr(Me.CountedLines + CDbl(lblLinesPpt.Text)))
				SetCellValue(lblWordsPpt, lblPagesPpt, CStr(Me.CountedPages + CDbl(lblPagesPpt.Text)))
				SetCellValue(lblWordsPpt, lblCharsPpt, CStr(Me.CountedChars + CDbl(lblCharsPpt.Text)))
				SetCellValue(lblWordsPpt, lblCharsSpPpt, CStr(Me.CountedCharsSp + CDbl(lblCharsSpPpt.Text)))
				SetCellValue(lblWordsPpt, lblAmountPpt, CStr(rowTotal + CDbl(lblAmountPpt.Text)))
				useDefault = False
			End If

			If typeKey = StringTable.GetString757() Then
				SetSubItemValue(lstPublisherFiles, itemName, 2, Me.CountedWords)
				SetSubItemValue(lstPublisherFiles, itemName, 3, Me.CountedLines)
				SetSubItemValue(lstPublisherFiles, itemName, 5, Me.CountedPages)
				SetSubItemValue(lstPublisherFiles, itemName, 6, Me.CountedChars)
				SetSubItemValue(lstPublisherFiles, itemName, 8, Me.CountedCharsSp)
				UpdateTotalColumn(lstPublisherFiles, itemName)

				Try : SetSubItemText(lstPublisherFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(lblWordsPub, lblWordsPub, CStr(Me.CountedWords + CDbl(lblWordsPub.Text)))
				SetCellValue(lblWordsPub, lblLinesPub, CStr(Me.CountedLines + CDbl(lblLinesPub.Text)))
				SetCellValue(lblWordsPub, lblPagesPub, CStr(Me.CountedPages + CDbl(lblPagesPub.Text)))
				SetCellValue(lblWordsPub, lblCharsPub, CStr(Me.CountedChars + CDbl(lblCharsPub.Text)))
				SetCellValue(lblWordsPub, lblCharsSpPub, CStr(Me.CountedCharsSp + CDbl(lblCharsSpPub.Text)))
				SetCellValue(lblWordsPub, lblAmountPub, CStr(rowTotal + CDbl(lblAmountPub.Text)))
				useDefault = False
			End If

			If typeKey = StringTable.GetString758() Then
				SetSubItemValue(lstPDFFiles, itemName, 2, Me.CountedWords)
				SetSubItemValue(lstPDFFiles, itemName, 3, Me.CountedLines)
				SetSubItemValue(lstPDFFiles, itemName, 5, Me.CountedPages)
				SetSubItemValue(lstPDFFiles, itemName, 6, Me.CountedChars)
				SetSubItemValue(lstPDFFiles, itemName, 8, Me.CountedCharsSp)
				UpdateTotalColumn(lstPDFFiles, itemName)

				Try : SetSubItemText(lstPDFFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(lblWordsPdf, lblWordsPdf, CStr(Me.CountedWords + CDbl(lblWordsPdf.Text)))
				SetCellValue(lblLinesPdf, lblLinesPdf, CStr(Me.CountedLines + CDbl(lblLinesPdf.Text)))
				SetCellValue(lblPagesPdf, lblPagesPdf, CStr(Me.CountedPages + CDbl(lblPagesPdf.Text)))
				SetCellValue(lblCharsPdf, lblCharsPdf, CStr(Me.CountedChars + CDbl(lblCharsPdf.Text)))
				SetCellValue(lblCharsSpPdf, lblCharsSpPdf, CStr(Me.CountedCharsSp + CDbl(lblCharsSpPdf.Text)))
				SetCellValue(lblAmountPdf, lblAmountPdf, CStr(rowTotal + CDbl(lblAmountPdf.Text)))
				useDefault = False
				End If
				If useDefault = True Then
					SetSubItemValue(lstOtherFiles, itemName, 2, Me.CountedWords)
					SetSubItemValue(lstOtherFiles, itemName, 3, Me.CountedLines)
					SetSubItemValue(lstOtherFiles, itemName, 5, Me.CountedPages)
					SetSubItemValue(lstOtherFiles, itemName, 6, Me.CountedChars)
					SetSubItemValue(lstOtherFiles, itemName, 8, Me.CountedCharsSp)
					UpdateTotalColumn(lstOtherFiles, itemName)

					Try : SetSubItemText(lstOtherFiles, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
					SetCellValue(lblWordsOther, lblWordsOther, CStr(Me.CountedWords + CDbl(lblWordsOther.Text)))
					SetCellValue(lblLinesOther, lblLinesOther, CStr(Me.CountedLines + CDbl(lblLinesOther.Text)))
					SetCellValue(lblPagesOther, lblPagesOther, CStr(Me.CountedPages + CDbl(lblPagesOther.Text)))
					SetCellValue(lblCharsOther, lblCharsOther, CStr(Me.CountedChars + CDbl(lblCharsOther.Text)))
					SetCellValue(lblCharsSpOther, lblCharsSpOther, CStr(Me.CountedCharsSp + CDbl(lblCharsSpOther.Text)))
					SetCellValue(lblAmountOther, lblAmountOther, CStr(rowTotal + CDbl(lblAmountOther.Text)))

				End If

		Catch ex As Exception

			' Only the exception text is shown and nothing is rolled back, so repeating the call
			' for the same row adds the parts that did succeed a second time.
			MsgBox(ex.Message)
		End Try

	End Sub

	''' <summary>
	''' AddCountsToTotals adds whatever these fields hold, so values left from one file would be
	''' added again for the next unless they are cleared here.
	''' </summary>
	Private Sub ResetFileCounts()
		'Set variables to 0.0
		Me.CountedWords = 0.0
		Me.CountedLines = 0.0
		Me.CountedPages = 0.0
		Me.CountedChars = 0.0
		Me.CountedCharsSp = 0.0
	End Sub

	Public Sub ShowReportPanel()


		' An empty list shows a message and returns before grpButtons is disabled, so the buttons
		' stay usable.
		If lstFiles.Items.Count = 0 Then
			MsgBox(StringTable.GetString909(), MsgBoxStyle.Information, StringTable.GetString910())
			Exit Sub
		End If


		' Stays disabled until OnOpenReportClick turns it back on.
		grpButtons.Enabled = False
		prgBar.Value = 0
		prgBar.Visible = True
		' Puts the panel's top-left corner 150 pixels left of and above the form's centre.
		' Example: width 901 gives 450.5 - 150 = 300.5, which the Integer conversion rounds to
		' even, 300.
		panelReport.Left = Me.Width / 2 - 150
		panelReport.Top = Me.Height / 2 - 150
		panelReport.BringToFront()
		panelReport.Visible = True

	End Sub


	Private Sub OnToolsSaveReportClick(ByVal sender As Object, ByVal e As EventArgs)
		ShowReportPanel()
	End Sub

	''' <summary>
	''' All arguments arrive as text and go into the summary as given; only baseAmount and the tax
	''' and discount boxes are parsed as numbers.
	''' </summary>
	Private Sub FillSummary(ByVal files As String, ByVal words As String, ByVal chars As String, ByVal charsSp As String, ByVal lines As String, ByVal pages As String, ByVal baseAmount As String)

		Try

			' Tax is a percentage of the base: base "200" with tax "20" gives 200 * 0.2 = 40, and
			' the taxed total shown is 240.
			Dim addedAmount As Double = CDbl(baseAmount) * (CDbl(txtFinalTax.Text) / 100)


			' The discount is also taken from the untaxed base: discount "10" gives 20, so with
			' 20% tax the final figure is 200 + 40 - 20 = 220.
			Dim deductedAmount As Double = CDbl(baseAmount) * (CDbl(txtFinalDiscount.Text) / 100)
			' This assignment comes after every conversion, so bad input leaves the previous
			' summary in txtTemp.
			txtTemp.Text = StringTable.GetString911() & files & StringTable.GetString912() & words & StringTable.GetString913() & chars & StringTable.GetString914() & charsSp & StringTable.GetString915() & lines & StringTable.GetString916() & pages & StringTable.GetString917() & baseAmount & StringTable.GetString918() & txtFinalTax.Text & StringTable.GetString919() & CStr(addedAmount) & StringTable.GetString920() & CStr(CDbl(baseAmount) + addedAmount) & StringTable.GetString921() & txtFinalDiscount.Text & StringTable.GetString919() & CStr(deductedAmount) & StringTable.GetString922() & CStr(CDbl(baseAmount) + addedAmount - deductedAmount)


		Catch ex As Exception
			' A fixed message is shown instead of the exception text, whichever of the three
			' conversions failed.
			MsgBox(StringTable.GetString923())
		End Try
	End Sub

	''' <summary>
	''' Hides the statistics panel and exports txtTemp in the form picked by the option buttons;
	''' anything other than the Notepad and Word choices falls through to the last branch.
	''' </summary>
	Private Sub OnOpenStatsClick(ByVal sender As Object, ByVal e As EventArgs)
		' Re-enables the button disabled in ShowStatisticsPanel.
		panelStats.Visible = False
		grpButtons.Enabled = True

		' Every export file is named by joining this folder path with a string-table name.
		Dim folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)


		If optNotepadStats.Checked = True Then


			' This branch has no Try, so a failure deleting, saving or opening the file propagates
			' out of the click handler.
			If File.Exists(folder & StringTable.GetString924()) Then File.Delete(folder & StringTable.GetString924())
			' UnicodePlainText writes the text alone, without the box's formatting.
			txtTemp.SaveFile(folder & StringTable.GetString924(), RichTextBoxStreamType.UnicodePlainText)
			Process.Start(folder & StringTable.GetString924())

		ElseIf optWordStats.Checked = True Then

			' save and open file 
			Try
				' If the first delete fails, a message is shown and a second delete is tried; a
				' failure there only shows another message, and the save below runs either way.
				If File.Exists(folder & StringTable.GetString925()) Then File.Delete(folder & StringTable.GetString926())
			Catch ex As Exception
				MsgBox(StringTable.GetString927(), MsgBoxStyle.Critical)
				Try
					File.Delete(folder & StringTable.GetString928())
				Catch ex2 As Exception
					MsgBox(StringTable.GetString929(), MsgBoxStyle.Critical)
				End Try
			End Try
			Try
				' SaveFile with only a path writes rich text, keeping the box's formatting.
				txtTemp.SaveFile(folder & StringTable.GetString925())
				' save to rtf 
				Process.Start(folder & StringTable.GetString925())
			Catch ex As Exception

				' One message covers both a failed save and a failed launch of the saved file.
				MsgBox(StringTable.GetString930(), MsgBoxStyle.Critical)
			End Try

		Else
			' save and open file 
			If File.Exists(folder & StringTable.GetString931()) Then File.Delete(folder & StringTable.GetString931())

			' This changes txtTemp itself. A later export of this kind wraps the already wrapped
			' text again.
			txtTemp.Text = StringTable.GetString932() & txtTemp.Text & StringTable.GetString933()
			' OpenOrCreate does not truncate an existing file, so the delete above is what stops
			' bytes of a longer earlier file from trailing the new text.
			Dim stream As New FileStream(folder & StringTable.GetString931(), FileMode.OpenOrCreate, FileAccess.Write)
			Dim writer As New StreamWriter(stream)
			' The replacement is made on txtTemp itself, so what is on screen and any later export
			' keep the replaced text too.
			txtTemp.Text = txtTemp.Text.Replace(StringTable.GetString934(), StringTable.GetString935())
			writer.Write(txtTemp.Text)
			' Closing the writer flushes its buffered text and closes the underlying stream, so
			' the file is complete before it is opened; the stream.Close after it has no further
			' effect.
			writer.Close()
			stream.Close()

			' Process.Start opens the file with the program associated with its extension.
			Process.Start(folder & StringTable.GetString931())

		End If

	End Sub

End Class
