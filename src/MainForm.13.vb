Imports Automation

Partial Public Class MainForm
    Inherits Form

    Sub RunCalculation()
        ' With no results there is nothing to calculate, so the button is turned back on and the
        ' method returns.
        If ResultsListView.Items.Count = 0 Then
            MsgBox(StringTable.GetString909, MsgBoxStyle.Information, StringTable.GetString936)
            CalculateButton.Enabled = True
        Else
            CalculateButton.Enabled = False

            NotesBox.Text = StringTable.GetString37
            Dim tabName As String = TabControl1.SelectedTab.Text
            ' Tabs are matched by their caption text. If no caption matches, no summary is filled,
            ' but the panel below is still shown.
            Select Case tabName
                Case StringTable.GetString498
                    ' Each tab passes its own labels to FillSummary in a fixed order. AppendRecord
                    ' passes the same labels in a different order, so a change to one tab's label
                    ' set must be made in both places.
                    FillSummary(GetTenthLabel.Text, GetSeventhLabel.Text, GetFourthLabel.Text, GetThirdLabel.Text, GetSecondLabel.Text, GetFifthLabel.Text, GetNinthLabel.Text)
                Case StringTable.GetString501
                    FillSummary(Tab2Label1.Text, GetTwentyFirstLabel.Text, Tab2Label3.Text, GetSeventeenthLabel.Text, GetSixteenthLabel.Text, GetNineteenthLabel.Text, Tab2Label7.Text)
                Case StringTable.GetString504
                    FillSummary(Tab3Label1.Text, Tab3Label2.Text, Tab3Label3.Text, Tab3Label4.Text, Tab3Label5.Text, Tab3Label6.Text, Tab3Label7.Text)
                Case StringTable.GetString507
                    FillSummary(Tab4Label1.Text, PercentLabel.Text, ElapsedLabel.Text, StatusLabel.Text, TitleLabel.Text, SpeedLabel.Text, TargetLabel.Text)
                Case StringTable.GetString510
                    FillSummary(Tab5Label1.Text, Tab5Label2.Text, Tab5Label3.Text, Tab5Label4.Text, Tab5Label5.Text, Tab5Label6.Text, Tab5Label7.Text)
                Case StringTable.GetString513
                    FillSummary(Tab6Label1.Text, Tab6Label2.Text, Tab6Label3.Text, Tab6Label4.Text, Tab6Label5.Text, Tab6Label6.Text, Tab6Label7.Text)
                Case StringTable.GetString478
                    FillSummary(Tab7Label1.Text, EighteenthLabel.Text, SeventeenthLabel.Text, Tab7Label4.Text, SixteenthLabel.Text, FifteenthLabel.Text, FourteenthLabel.Text)
            End Select
            ' Pending window messages are processed here so the disabled button and the new notes
            ' text are painted before the panel appears.
            System.Windows.Forms.Application.DoEvents()
            ' The checkbox stays as it is only on the StringTable.GetString478 tab and is cleared
            ' on every other tab.
            If Not TabControl1.SelectedTab.Text = StringTable.GetString478 Then GetCheckBox10.Checked = False

            ' The panel is offset by 150 in each direction, so it is centred only if it is 300
            ' pixels square. For example, a width of 1000 gives Left = 350.
            GetPanel12.Left = Me.Width / 2 - 150
            GetPanel12.Top = Me.Height / 2 - 150
            GetPanel12.BringToFront()
            GetPanel12.Visible = True
        End If
    End Sub
    Private Sub OnCalculateClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunCalculation()
    End Sub
    Private Sub OnRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BeginCalculation()
    End Sub
    Private Sub OnTabRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BeginCalculation()
    End Sub
    Private Sub OnMenuRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BeginCalculation()
    End Sub
    ''' <summary>
    ''' If the tab caption has no match, nothing is appended.
    ''' </summary>
    Private Sub AppendRecord(ByVal flag As Boolean, ByVal tabName As String)
        Select Case tabName
            Case StringTable.GetString498
                AppendListRecord(flag, ListView1, GetNinthLabel.Text, GetSeventhLabel.Text, GetSecondLabel.Text, GetFifthLabel.Text, GetFourthLabel.Text, GetThirdLabel.Text)
            Case StringTable.GetString501
                AppendListRecord(flag, ListView2, Tab2Label7.Text, GetTwentyFirstLabel.Text, GetSixteenthLabel.Text, GetNineteenthLabel.Text, Tab2Label3.Text, GetSeventeenthLabel.Text)
            Case StringTable.GetString504
                AppendListRecord(flag, ListView3, Tab3Label7.Text, Tab3Label2.Text, Tab3Label5.Text, Tab3Label6.Text, Tab3Label3.Text, Tab3Label4.Text)
            Case StringTable.GetString507
                AppendListRecord(flag, Tab4ListView, TargetLabel.Text, PercentLabel.Text, TitleLabel.Text, SpeedLabel.Text, ElapsedLabel.Text, StatusLabel.Text)
            Case StringTable.GetString510
                AppendListRecord(flag, ListView4, Tab5Label7.Text, Tab5Label2.Text, Tab5Label5.Text, Tab5Label6.Text, Tab5Label3.Text, Tab5Label4.Text)
            Case StringTable.GetString513
                AppendListRecord(flag, Tab6ListView, Tab6Label7.Text, Tab6Label2.Text, Tab6Label5.Text, Tab6Label6.Text, Tab6Label3.Text, Tab6Label4.Text)
            Case StringTable.GetString478
                AppendListRecord(flag, ResultsListView, FourteenthLabel.Text, EighteenthLabel.Text, SixteenthLabel.Text, FifteenthLabel.Text, SeventeenthLabel.Text, Tab7Label4.Text)
        End Select
    End Sub
    Private Sub OnExportClick2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ExportOptionsPanel.Visible = False
        Me.CalculateButton.Enabled = True
        VersionLabel.Text = StringTable.GetString937
        Me.OptionsPanel.Visible = True
        ' The busy panel is painted before the exports, which run on the UI thread.
        System.Windows.Forms.Application.DoEvents()

        If ExportCheckBox1.Checked Then
            ' When ResultsOnlyCheckBox is checked, ResultsListView is exported whatever tab is
            ' selected.
            If ResultsOnlyCheckBox.Checked Then
                AppendListRecord(False, ResultsListView, FourteenthLabel.Text, EighteenthLabel.Text, SixteenthLabel.Text, FifteenthLabel.Text, SeventeenthLabel.Text, Tab7Label4.Text)
            Else
                AppendRecord(False, TabControl1.SelectedTab.Text)
            End If
        End If
        ' Both exports run if both boxes are checked, the False one first.
        If ExportCheckBox2.Checked Then
            If ResultsOnlyCheckBox.Checked Then
                AppendListRecord(True, ResultsListView, FourteenthLabel.Text, EighteenthLabel.Text, SixteenthLabel.Text, FifteenthLabel.Text, SeventeenthLabel.Text, Tab7Label4.Text)
            Else
                AppendRecord(True, TabControl1.SelectedTab.Text)
            End If
        End If
        VersionLabel.Text = StringTable.GetString37
        Me.OptionsPanel.Visible = False
        ExportOverlayPanel.Visible = False
    End Sub

End Class
