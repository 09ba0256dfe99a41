Imports System.IO
Imports Automation

Partial Public Class MainForm
	Inherits Form

	'Set variables
	''' <summary>
	''' Adds the current cost fields to the selected row, to the overall total labels and to one
	''' rate category's list and totals. Each call adds again, so running it twice for one row
	''' counts that row twice.
	''' </summary>
	Private Sub ProcessRates(ByVal rateName As String)

		' Each matching branch below clears this, so OtherRateList gets the row only when rateName
		' matches none of the five names.
		Dim useDefault As Boolean = True
		Dim rowTotal As Double = 0.0
		Try
			' Each cost goes into the row's own cell first, then onto the running total label.
			' CDbl throws if a label does not hold a number.
			SetCellValue(EighteenthLabel, _selectedItem.SubItems(2), CStr(Me.PartsCost))
			SetCellValue(EighteenthLabel, EighteenthLabel, CStr(Me.PartsCost + CDbl(EighteenthLabel.Text)))
			SetCellValue(SixteenthLabel, _selectedItem.SubItems(3), CStr(Me.LaborCost))
			SetCellValue(SixteenthLabel, SixteenthLabel, CStr(Me.LaborCost + CDbl(SixteenthLabel.Text)))
			SetCellValue(FifteenthLabel, _selectedItem.SubItems(5), CStr(Me.TravelCost))
			SetCellValue(FifteenthLabel, FifteenthLabel, CStr(Me.TravelCost + CDbl(FifteenthLabel.Text)))
			SetCellValue(SeventeenthLabel, _selectedItem.SubItems(6), CStr(Me.SuppliesCost))
			SetCellValue(SeventeenthLabel, SeventeenthLabel, CStr(Me.SuppliesCost + CDbl(SeventeenthLabel.Text)))
			SetCellValue(MiscSummaryLabel, _selectedItem.SubItems(8), CStr(Me.MiscCost))
			SetCellValue(MiscSummaryLabel, MiscSummaryLabel, CStr(Me.MiscCost + CDbl(MiscSummaryLabel.Text)))
			' The total in SubItems(7) is read only after RecalculateRow, so rowTotal is the value
			' after that call.
			RecalculateRow(_selectedItem)
			SetCellValue(FourteenthLabel, FourteenthLabel, CStr(CDbl(_selectedItem.SubItems(7).Text) + CDbl(FourteenthLabel.Text)))
			' Captured once so the category total below adds the same number as the overall total.
			rowTotal = CDbl(_selectedItem.SubItems(7).Text)

			' Category lists find their row by the selected item's Name. Columns 2, 3, 5, 6 and 8
			' hold parts, labor, travel, supplies and misc, and column 4 takes a text value.
			Dim itemName As String = _selectedItem.Name
			If rateName = StringTable.GetString754() Then
				SetSubItemValue(FirstRateList, itemName, 2, Me.PartsCost)
				SetSubItemValue(FirstRateList, itemName, 3, Me.LaborCost)
				SetSubItemValue(FirstRateList, itemName, 5, Me.TravelCost)
				SetSubItemValue(FirstRateList, itemName, 6, Me.SuppliesCost)
				SetSubItemValue(FirstRateList, itemName, 8, Me.MiscCost)
				UpdateTotalColumn(FirstRateList, itemName)

				' A failure setting the column 4 text is ignored so the category totals still
				' update.
				Try : SetSubItemText(FirstRateList, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(GetSeventhLabel, GetSeventhLabel, CStr(Me.PartsCost + CDbl(GetSeventhLabel.Text)))
				SetCellValue(GetSecondLabel, GetSecondLabel, CStr(Me.LaborCost + CDbl(GetSecondLabel.Text)))
				SetCellValue(GetFifthLabel, GetFifthLabel, CStr(Me.TravelCost + CDbl(GetFifthLabel.Text)))
				SetCellValue(GetFourthLabel, GetFourthLabel, CStr(Me.SuppliesCost + CDbl(GetFourthLabel.Text)))
				SetCellValue(GetThirdLabel, GetThirdLabel, CStr(Me.MiscCost + CDbl(GetThirdLabel.Text)))
				SetCellValue(GetNinthLabel, GetNinthLabel, CStr(rowTotal + CDbl(GetNinthLabel.Text)))
				useDefault = False
			End If

			If rateName = StringTable.GetString755() Then
				SetSubItemValue(ListView2, itemName, 2, Me.PartsCost)
				SetSubItemValue(ListView2, itemName, 3, Me.LaborCost)
				SetSubItemValue(ListView2, itemName, 5, Me.TravelCost)
				SetSubItemValue(ListView2, itemName, 6, Me.SuppliesCost)
				SetSubItemValue(ListView2, itemName, 8, Me.MiscCost)
				UpdateTotalColumn(ListView2, itemName)

				Try : SetSubItemText(ListView2, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(GetTwentyFirstLabel, GetTwentyFirstLabel, CStr(Me.PartsCost + CDbl(GetTwentyFirstLabel.Text)))
				SetCellValue(GetSixteenthLabel, GetSixteenthLabel, CStr(Me.LaborCost + CDbl(GetSixteenthLabel.Text)))
				SetCellValue(GetNineteenthLabel, GetNineteenthLabel, CStr(Me.TravelCost + CDbl(GetNineteenthLabel.Text)))
				SetCellValue(SecondSuppliesLabel, SecondSuppliesLabel, CStr(Me.SuppliesCost + CDbl(SecondSuppliesLabel.Text)))
				SetCellValue(GetSeventeenthLabel, GetSeventeenthLabel, CStr(Me.MiscCost + CDbl(GetSeventeenthLabel.Text)))
				SetCellValue(SecondTotalLabel, SecondTotalLabel, CStr(rowTotal + CDbl(SecondTotalLabel.Text)))
				useDefault = False
			End If

			If rateName = StringTable.GetString756() Then
				SetSubItemValue(ListView3, itemName, 2, Me.PartsCost)
				SetSubItemValue(ListView3, itemName, 3, Me.LaborCost)
				SetSubItemValue(ListView3, itemName, 5, Me.TravelCost)
				SetSubItemValue(ListView3, itemName, 6, Me.SuppliesCost)
				SetSubItemValue(ListView3, itemName, 8, Me.MiscCost)
				UpdateTotalColumn(ListView3, itemName)

				Try : SetSubItemText(ListView3, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(ThirdPartsLabel, ThirdPartsLabel, CStr(Me.PartsCost + CDbl(ThirdPartsLabel.Text)))
				SetCellValue(ThirdPartsLabel, ThirdLaborLabel, CStr(Me.LaborCost + CDbl(ThirdLaborLabel.Text)))
				SetCellValue(ThirdPartsLabel, ThirdTravelLabel, CStr(Me.TravelCost + CDbl(ThirdTravelLabel.Text)))
				SetCellValue(ThirdPartsLabel, ThirdSuppliesLabel, CStr(Me.SuppliesCost + CDbl(ThirdSuppliesLabel.Text)))
				SetCellValue(ThirdPartsLabel, ThirdMiscLabel, CStr(Me.MiscCost + CDbl(ThirdMiscLabel.Text)))
				SetCellValue(ThirdPartsLabel, ThirdTotalLabel, CStr(rowTotal + CDbl(ThirdTotalLabel.Text)))
				useDefault = False
			End If

			If rateName = StringTable.GetString757() Then
				SetSubItemValue(FourthRateList, itemName, 2, Me.PartsCost)
				SetSubItemValue(FourthRateList, itemName, 3, Me.LaborCost)
				SetSubItemValue(FourthRateList, itemName, 5, Me.TravelCost)
				SetSubItemValue(FourthRateList, itemName, 6, Me.SuppliesCost)
				SetSubItemValue(FourthRateList, itemName, 8, Me.MiscCost)
				UpdateTotalColumn(FourthRateList, itemName)

				Try : SetSubItemText(FourthRateList, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(PercentLabel, PercentLabel, CStr(Me.PartsCost + CDbl(PercentLabel.Text)))
				SetCellValue(PercentLabel, TitleLabel, CStr(Me.LaborCost + CDbl(TitleLabel.Text)))
				SetCellValue(PercentLabel, SpeedLabel, CStr(Me.TravelCost + CDbl(SpeedLabel.Text)))
				SetCellValue(PercentLabel, ElapsedLabel, CStr(Me.SuppliesCost + CDbl(ElapsedLabel.Text)))
				SetCellValue(PercentLabel, StatusLabel, CStr(Me.MiscCost + CDbl(StatusLabel.Text)))
				SetCellValue(PercentLabel, TargetLabel, CStr(rowTotal + CDbl(TargetLabel.Text)))
				useDefault = False
			End If

			If rateName = StringTable.GetString758() Then
				SetSubItemValue(ListView4, itemName, 2, Me.PartsCost)
				SetSubItemValue(ListView4, itemName, 3, Me.LaborCost)
				SetSubItemValue(ListView4, itemName, 5, Me.TravelCost)
				SetSubItemValue(ListView4, itemName, 6, Me.SuppliesCost)
				SetSubItemValue(ListView4, itemName, 8, Me.MiscCost)
				UpdateTotalColumn(ListView4, itemName)

				Try : SetSubItemText(ListView4, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
				SetCellValue(FifthPartsLabel, FifthPartsLabel, CStr(Me.PartsCost + CDbl(FifthPartsLabel.Text)))
				SetCellValue(FifthLaborLabel, FifthLaborLabel, CStr(Me.LaborCost + CDbl(FifthLaborLabel.Text)))
				SetCellValue(FifthTravelLabel, FifthTravelLabel, CStr(Me.TravelCost + CDbl(FifthTravelLabel.Text)))
				SetCellValue(FifthSuppliesLabel, FifthSuppliesLabel, CStr(Me.SuppliesCost + CDbl(FifthSuppliesLabel.Text)))
				SetCellValue(FifthMiscLabel, FifthMiscLabel, CStr(Me.MiscCost + CDbl(FifthMiscLabel.Text)))
				SetCellValue(FifthTotalLabel, FifthTotalLabel, CStr(rowTotal + CDbl(FifthTotalLabel.Text)))
				useDefault = False
				End If
				If useDefault = True Then
					SetSubItemValue(OtherRateList, itemName, 2, Me.PartsCost)
					SetSubItemValue(OtherRateList, itemName, 3, Me.LaborCost)
					SetSubItemValue(OtherRateList, itemName, 5, Me.TravelCost)
					SetSubItemValue(OtherRateList, itemName, 6, Me.SuppliesCost)
					SetSubItemValue(OtherRateList, itemName, 8, Me.MiscCost)
					UpdateTotalColumn(OtherRateList, itemName)

					Try : SetSubItemText(OtherRateList, itemName, 4, StringTable.GetString908()) : Catch ex As Exception : End Try
					SetCellValue(OtherPartsLabel, OtherPartsLabel, CStr(Me.PartsCost + CDbl(OtherPartsLabel.Text)))
					SetCellValue(OtherLaborLabel, OtherLaborLabel, CStr(Me.LaborCost + CDbl(OtherLaborLabel.Text)))
					SetCellValue(OtherTravelLabel, OtherTravelLabel, CStr(Me.TravelCost + CDbl(OtherTravelLabel.Text)))
					SetCellValue(OtherSuppliesLabel, OtherSuppliesLabel, CStr(Me.SuppliesCost + CDbl(OtherSuppliesLabel.Text)))
					SetCellValue(OtherMiscLabel, OtherMiscLabel, CStr(Me.MiscCost + CDbl(OtherMiscLabel.Text)))
					SetCellValue(OtherTotalLabel, OtherTotalLabel, CStr(rowTotal + CDbl(OtherTotalLabel.Text)))

				End If

		Catch ex As Exception

			' Any failure stops the remaining steps. Label and cell updates already made stay in
			' place.
			MsgBox(ex.Message)
		End Try

	End Sub

	Private Sub ResetTotals()
		'Set variables to 0.0
		Me.PartsCost = 0.0
		Me.LaborCost = 0.0
		Me.TravelCost = 0.0
		Me.SuppliesCost = 0.0
		Me.MiscCost = 0.0
	End Sub

	Public Sub BeginCalculation()


		' With no rows there is nothing to price, so the button and progress panel are left
		' unchanged.
		If ResultsListView.Items.Count = 0 Then
			MsgBox(StringTable.GetString909(), MsgBoxStyle.Information, StringTable.GetString910())
			Exit Sub
		End If


		' Stays disabled until OnExportClick turns it back on.
		CalculateButton.Enabled = False
		CalculationProgressBar.Value = 0
		CalculationProgressBar.Visible = True
		' Offsets the panel 150 pixels from the form's centre. For example, a width of 1000 gives
		' Left = 500 - 150 = 350.
		ProgressPanel.Left = Me.Width / 2 - 150
		ProgressPanel.Top = Me.Height / 2 - 150
		ProgressPanel.BringToFront()
		ProgressPanel.Visible = True

	End Sub


	Private Sub OnBeginCalculationClick(ByVal sender As Object, ByVal e As EventArgs)
		BeginCalculation()
	End Sub

	Private Sub FillSummary(ByVal firstValue As String, ByVal secondValue As String, ByVal thirdValue As String, ByVal fourthValue As String, ByVal fifthValue As String, ByVal sixthValue As String, ByVal baseAmount As String)

		Try

			' Both percentages are taken from the base amount, not from each other. For example,
			' base 200, added 10 and deducted 5 give 20 and 10, so the final figure is 200 + 20 -
			' 10 = 210.
			Dim addedAmount As Double = CDbl(baseAmount) * (CDbl(PathTextBox.Text) / 100)


			Dim deductedAmount As Double = CDbl(baseAmount) * (CDbl(FilterTextBox.Text) / 100)
			' This assignment comes after every conversion, so bad input leaves the previous
			' summary in NotesBox.
			NotesBox.Text = StringTable.GetString911() & firstValue & StringTable.GetString912() & secondValue & StringTable.GetString913() & thirdValue & StringTable.GetString914() & fourthValue & StringTable.GetString915() & fifthValue & StringTable.GetString916() & sixthValue & StringTable.GetString917() & baseAmount & StringTable.GetString918() & PathTextBox.Text & StringTable.GetString919() & CStr(addedAmount) & StringTable.GetString920() & CStr(CDbl(baseAmount) + addedAmount) & StringTable.GetString921() & FilterTextBox.Text & StringTable.GetString919() & CStr(deductedAmount) & StringTable.GetString922() & CStr(CDbl(baseAmount) + addedAmount - deductedAmount)


		Catch ex As Exception
			' Raised by any non-numeric base or percentage.
			MsgBox(StringTable.GetString923())
		End Try
	End Sub

	Private Sub OnExportClick(ByVal sender As Object, ByVal e As EventArgs)
		' Re-enables the button disabled in BeginCalculation.
		GetPanel12.Visible = False
		CalculateButton.Enabled = True

		' Exports go to fixed file names under the local application data folder, so each export
		' replaces the previous one of the same kind.
		Dim blank As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)


		If GetRadioButton05.Checked = True Then


			If File.Exists(blank & StringTable.GetString924()) Then File.Delete(blank & StringTable.GetString924())
			' Written as Unicode plain text, without the rich text formatting.
			NotesBox.SaveFile(blank & StringTable.GetString924(), RichTextBoxStreamType.UnicodePlainText)
			Process.Start(blank & StringTable.GetString924())

		ElseIf GetRadioButton03.Checked = True Then

			' save and open file 
			Try
				If File.Exists(blank & StringTable.GetString925()) Then File.Delete(blank & StringTable.GetString926())
			Catch ex As Exception
				MsgBox(StringTable.GetString927(), MsgBoxStyle.Critical)
				Try
					File.Delete(blank & StringTable.GetString928())
				Catch ex2 As Exception
					MsgBox(StringTable.GetString929(), MsgBoxStyle.Critical)
				End Try
			End Try
			Try
				' SaveFile with only a path writes rich text format.
				NotesBox.SaveFile(blank & StringTable.GetString925())
				' save to rtf 
				Process.Start(blank & StringTable.GetString925())
			Catch ex As Exception

				MsgBox(StringTable.GetString930(), MsgBoxStyle.Critical)
			End Try

		Else
			' save and open file 
			If File.Exists(blank & StringTable.GetString931()) Then File.Delete(blank & StringTable.GetString931())

			' This changes NotesBox itself. A later export of this kind wraps the already wrapped
			' text again.
			NotesBox.Text = StringTable.GetString932() & NotesBox.Text & StringTable.GetString933()
			' OpenOrCreate does not truncate. The delete above keeps longer old content from
			' remaining after the new text.
			Dim stream As New FileStream(blank & StringTable.GetString931(), FileMode.OpenOrCreate, FileAccess.Write)
			Dim writer As New StreamWriter(stream)
			NotesBox.Text = NotesBox.Text.Replace(StringTable.GetString934(), StringTable.GetString935())
			writer.Write(NotesBox.Text)
			writer.Close()
			stream.Close()

			' Opens the file with the program Windows associates with its extension.
			Process.Start(blank & StringTable.GetString931())

		End If

	End Sub

End Class
