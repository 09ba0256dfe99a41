Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Automation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub OnSelectedTabRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunCalculation()
    End Sub
    ''' <summary>
    ''' Tabs are matched by caption text, so the captions must equal these StringTable values. An
    ''' unmatched caption changes nothing. Other groups are not hidden; the chosen group is only
    ''' brought to the front.
    ''' </summary>
    Private Sub ShowTabPanel()
        Select Case TabControl1.SelectedTab.Text
            Case StringTable.GetString498()
                GetTenthLabel.Text = Me.FirstTypeListView.Items.Count
                GetGroupBox.BringToFront()
                GetGroupBox.Visible = True
            Case StringTable.GetString501()
                SecondTypeCountLabel.Text = Me.ListView2.Items.Count
                GetSecondGroupBox.BringToFront()
                GetSecondGroupBox.Visible = True
            Case StringTable.GetString504()
                ThirdTypeCountLabel.Text = Me.ListView3.Items.Count
                ThirdTypeGroup.BringToFront()
                ThirdTypeGroup.Visible = True
            Case StringTable.GetString507()
                FourthTypeCountLabel.Text = Me.FourthTypeListView.Items.Count
                FourthTypeGroup.BringToFront()
                FourthTypeGroup.Visible = True
            Case StringTable.GetString510()
                FifthTypeCountLabel.Text = Me.ListView4.Items.Count
                FifthTypeGroup.BringToFront()
                FifthTypeGroup.Visible = True
            Case StringTable.GetString513()
                SixthTypeCountLabel.Text = Me.SixthTypeListView.Items.Count
                SixthTypeGroup.BringToFront()
                SixthTypeGroup.Visible = True
            Case StringTable.GetString478()
                DetailsGroup.BringToFront()
                DetailsGroup.Visible = True
        End Select
    End Sub


    ''' <summary>
    ''' The option captions follow the selected tab name. For every tab except
    ''' StringTable.GetString478(), the per-tab boxes are checked; for that tab, the opposite boxes
    ''' are checked.
    ''' </summary>
    Private Sub UpdateTabCheckStates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetCheckBox09.Text = TabControl1.SelectedTab.Text & StringTable.GetString969()
        CheckBox11.Text = TabControl1.SelectedTab.Text & StringTable.GetString969()

        If TabControl1.SelectedTab.Text <> StringTable.GetString478() Then
            GetCheckBox09.Checked = True
            CheckBox11.Checked = True
        Else
            CheckBox12.Checked = True
            GetCheckBox10.Checked = True
        End If

        ShowTabPanel()

    End Sub

    Private Sub MirrorNinthToTenthCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetCheckBox09.Checked Then
            GetCheckBox10.Checked = False
        Else
            GetCheckBox10.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Together with MirrorNinthToTenthCheck, this keeps GetCheckBox09 and GetCheckBox10 opposite.
    ''' Setting Checked to its current value raises no CheckedChanged, which ends the
    ''' back-and-forth. Checking GetCheckBox10 also returns TabControl1 to its first tab.
    ''' </summary>
    Private Sub ResetTabWhenTenthChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetCheckBox10.Checked Then
            GetCheckBox09.Checked = False

            TabControl1.SelectedIndex = 0

        Else
            GetCheckBox09.Checked = True
        End If
    End Sub

    Private Sub MirrorThirdToFourthCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CheckBox11.Checked Then
            CheckBox12.Checked = False
        Else
            CheckBox12.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for CheckBox11 and CheckBox12. Checking CheckBox12 also returns to the first
    ''' tab.
    ''' </summary>
    Private Sub ResetTabWhenFourthUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CheckBox12.Checked Then
            CheckBox11.Checked = False
            TabControl1.SelectedIndex = 0

        Else
            CheckBox11.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Recomputes the two price columns from a count column and a rate. Example: column 6 = 2750
    ''' with ServerTextBox = 55 gives column 3 = "50.00". Rows that read StringTable.GetString37()
    ''' in a price column are left out of both the recompute and that column's total. Both labels
    ''' are reset to 0 first, so an empty list shows 0.
    ''' </summary>
    Private Sub SumPriceColumns(ByVal list As ListView, ByVal txt As Label, ByVal txt2 As Label)
        txt.Text = 0
        txt2.Text = 0
        ' Once this line runs, a failed conversion or division moves on to the next statement. The
        ' cell keeps its previous text and the loop continues.
        On Error Resume Next

        For Each item As ListViewItem In list.Items

            If item.SubItems(3).Text <> StringTable.GetString37() Then

                If SecondComboBox.Text = StringTable.GetString182() Then
                    ' The value has two decimals and no digit grouping, so the total line below
                    ' can parse it back with CDbl.
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(6).Text) / CDbl(CType(ServerTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf SecondComboBox.Text = StringTable.GetString161() Then
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(8).Text) / CDbl(CType(ServerTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf SecondComboBox.Text = StringTable.GetString155() Then
                    item.SubItems(3).Text = FormatNumber(CDbl(item.SubItems(2).Text) / CDbl(CType(ServerTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                End If

                txt.Text = CDbl(txt.Text) + CDbl(item.SubItems(3).Text)
            End If

            If item.SubItems(5).Text <> StringTable.GetString37() Then

                If ThirdComboBox.Text = StringTable.GetString182() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(6).Text) / CDbl(CType(PortTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf ThirdComboBox.Text = StringTable.GetString161() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(8).Text) / CDbl(CType(PortTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf ThirdComboBox.Text = StringTable.GetString155() Then
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(2).Text) / CDbl(CType(PortTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                ElseIf ThirdComboBox.Text = StringTable.GetString187() Then
                    ' This option divides column 3 as just recomputed above in the same pass. The
                    ' column 3 step must stay before this block.
                    item.SubItems(5).Text = FormatNumber(CDbl(item.SubItems(3).Text) / CDbl(CType(PortTextBox, TextBox).Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                End If

                txt2.Text = CDbl(txt2.Text) + CDbl(item.SubItems(5).Text)

            End If


        Next
    End Sub

    ''' <summary>
    ''' RecalculateRow runs before column 7 is read, so the total always uses the refreshed value.
    ''' </summary>
    Private Sub SumSubItemSeven(ByVal list As ListView, ByVal txt As Label)
        On Error Resume Next
        txt.Text = 0

        For Each item As ListViewItem In list.Items
            If item.SubItems(7).Text <> StringTable.GetString37() Then
                RecalculateRow(item)
                txt.Text = CDbl(txt.Text) + CDbl(item.SubItems(7).Text)
            End If
        Next


    End Sub

    Private Sub RecalculateAllTotals(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SumSubItemSeven(ResultsListView, FourteenthLabel)
        SumSubItemSeven(FirstTypeListView, GetNinthLabel)
        SumSubItemSeven(ListView2, SecondTypeTotalLabel)
        SumSubItemSeven(ListView3, ThirdTypeTotalLabel)
        SumSubItemSeven(ListView4, FifthTypeTotalLabel)
        SumSubItemSeven(SixthTypeListView, SixthTypeTotalLabel)
        SumSubItemSeven(FourthTypeListView, TargetLabel)


    End Sub
    Private Sub RecalculateAllPrices(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SumPriceColumns(ResultsListView, SixteenthLabel, FifteenthLabel)
        SumPriceColumns(FirstTypeListView, GetSecondLabel, GetFifthLabel)
        SumPriceColumns(ListView2, GetSixteenthLabel, GetNineteenthLabel)
        SumPriceColumns(ListView3, ThirdTypePriceLabel, ThirdTypeSecondPriceLabel)
        SumPriceColumns(ListView4, FifthTypePriceLabel, FifthTypeSecondPriceLabel)
        SumPriceColumns(SixthTypeListView, SixthTypePriceLabel, SixthTypeSecondPriceLabel)
        SumPriceColumns(FourthTypeListView, TitleLabel, SpeedLabel)
    End Sub
    Private Sub OnColumnClickRecalc(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, FirstTypeListView)

    End Sub

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    Private Sub OpenWebsiteLink(ByVal sender As Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(Links.SupportUrl)
    End Sub

    Private Sub OpenSupportLink(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(Links.SupportUrl)
    End Sub

    Private Sub CancelAndClose(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Public Sub ShowBusyOverlay()
        On Error Resume Next
        ' Everything after Then on this single line is conditional, so MainContentPanel is
        ' disabled only when GetActionPanel was visible.
        If GetActionPanel.Visible Then GetActionPanel.Visible = False : MainContentPanel.Enabled = False
        ' Puts the panel 125 pixels left of and above the form's centre point.
        BusyPanel.Left = (Me.Width / 2) - 125
        BusyPanel.Top = (Me.Height / 2) - 125
        BusyPanel.BringToFront()
        BusyPanel.Visible = True
        ReleaseComObjects()
    End Sub


    ''' <summary>
    ''' Opens column 1 of the first selected row. With nothing selected, the error is suppressed and
    ''' nothing opens.
    ''' </summary>
    Private Sub OpenSelectedItemLink(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        System.Diagnostics.Process.Start(ResultsListView.Items.Item(ResultsListView.SelectedIndices.Item(0)).SubItems(1).Text)
    End Sub


    Private Sub SelectSecondTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OptionTabs.SelectedIndex = 1
    End Sub

    Private Sub HandleStopClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunScan()
    End Sub

    Private Sub SelectSecondTabAlt(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OptionTabs.SelectedIndex = 1
    End Sub

    Private Sub SelectFirstTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OptionTabs.SelectedIndex = 0
    End Sub

    Private Sub HidePanelAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InfoOverlayPanel.Visible = False : MainContentPanel.Enabled = True
    End Sub
    Private Sub HideSecondPanelAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetPanel12.Visible = False : MainContentPanel.Enabled = True
    End Sub
    Private Sub HideOverlayAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BusyPanel.Visible = False : MainContentPanel.Enabled = True
    End Sub


    ''' <summary>
    ''' Every Close call goes through this prompt, including CloseForm and CancelAndClose. On OK,
    ''' _cancelRequested is set before the Office objects are released. Errors during release are
    ''' ignored so closing still goes ahead.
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
    ''' Ends the process at once. FormClosing does not run, so there is no prompt and
    ''' ReleaseComObjects is not called.
    ''' </summary>
    Private Sub KillCurrentProcess(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            MainContentPanel.Enabled = True
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Empty numeric fields are refilled with 0, so later code never reads an empty string.
    ''' </summary>
    Private Sub DefaultEmptyToZero(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If PathTextBox.TextLength = 0 Then PathTextBox.Text = CStr(0)
    End Sub

    Private Sub DefaultSecondEmptyToZero(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If FilterTextBox.TextLength = 0 Then FilterTextBox.Text = CStr(0)
    End Sub

    Private Sub HandleGiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub


    ''' <summary>
    ''' Selects the first entry in each combo box, so the price code always finds a selection to
    ''' compare.
    ''' </summary>
    Private Sub ResetAllSelections(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetComboBox01.SelectedIndex = 0 : FirstComboBox.SelectedIndex = 0 : ThirdComboBox.SelectedIndex = 0 : SecondComboBox.SelectedIndex = 0
    End Sub

    Private Sub ShowHelpWindow(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AppState.Forms.HelpWindow.Show()
    End Sub

    Private Sub DefaultFirstField(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If UserTextBox.TextLength = 0 Then UserTextBox.Text = StringTable.GetString265()
    End Sub

    ''' <summary>
    ''' Refills an empty rate with 55. This field is the divisor for price column 3.
    ''' </summary>
    Private Sub DefaultFieldTo55(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ServerTextBox.TextLength = 0 Then ServerTextBox.Text = CStr(55)
    End Sub

    ''' <summary>
    ''' Refills an empty rate with 1024. This field is the divisor for price column 5.
    ''' </summary>
    Private Sub DefaultFieldTo1024(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If PortTextBox.TextLength = 0 Then PortTextBox.Text = CStr(1024)
    End Sub

    Private Sub HandleStopRequest(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunScan()
    End Sub
    ''' <summary>
    ''' Each Office object gets the same steps: its StringTable.GetString799() method is called by
    ''' name, the wrapper is released, and the field is set to Nothing. Then GC.Collect and
    ''' WaitForPendingFinalizers run so any leftover runtime wrappers are finalized. Because each
    ''' field is cleared, a second call does nothing for objects already released. ShowBusyOverlay
    ''' and ConfirmExit both call this. One Try covers every block, so an exception at any step
    ''' skips all the releases after it.
    ''' </summary>
    Public Sub ReleaseComObjects()
        Try
            If _comObject IsNot Nothing Then
                CallByName(_comObject, StringTable.GetString799(), CallType.Method, False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_comObject)
                _comObject = Nothing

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

            If _automationObject IsNot Nothing Then
                CallByName(_automationObject, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_automationObject)
                _automationObject = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
            ' This object gets an extra step: its StringTable.GetString866() property is set to
            ' False before the shared method is called.
            If _cachedResult IsNot Nothing Then
                CallByName(_cachedResult, StringTable.GetString866(), CallType.Let, False)
                CallByName(_cachedResult, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_cachedResult)
                _cachedResult = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If

            ' This field is only dropped. It gets no method call and no ReleaseComObject.
            If _cachedSettings IsNot Nothing Then
                _cachedSettings = Nothing
            End If

            If _cachedReport IsNot Nothing Then
                CallByName(_cachedReport, StringTable.GetString799(), CallType.Method)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(_cachedReport)
                _cachedReport = Nothing

                GC.Collect()
                GC.WaitForPendingFinalizers()

            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub ConfirmSaveChoice(ByVal sender As System.Object, ByVal e As System.EventArgs)
        VersionLabel.Text = StringTable.GetString972()

        Dim AnswerBox As MsgBoxResult


        AnswerBox = MsgBox(StringTable.GetString973(), MsgBoxStyle.YesNo, StringTable.GetString974())



        ' A Yes answer sets _cancelRequested; any other answer clears it.
        If AnswerBox = MsgBoxResult.Yes Then
            _cancelRequested = True
        Else
            _cancelRequested = False
        End If
    End Sub
    Private Sub HideDialogAndEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogPanel.Visible = False
        SetButtonsEnabled(True)


    End Sub

    Private Sub OnFirstCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox02)

    End Sub

    ''' <summary>
    ''' Checking any other option clears GetCheckBox03 and GetCheckBox06. The other options may stay
    ''' checked together.
    ''' </summary>
    Public Sub UncheckOtherBoxes(ByVal chk As CheckBox)
        If chk.Checked Then
            GetCheckBox03.Checked = False

            GetCheckBox06.Checked = False

        End If

    End Sub
    Private Sub OnSecondCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox01)

    End Sub

    Private Sub OnThirdCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox04)

    End Sub

    Private Sub OnFourthCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox05)

    End Sub

    Private Sub OnFifthCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox08)

    End Sub

    Private Sub OnSixthCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UncheckOtherBoxes(GetCheckBox07)

    End Sub

    ''' <summary>
    ''' GetCheckBox06 excludes every other option, and GetComboBox01 is enabled only while it is
    ''' checked.
    ''' </summary>
    Private Sub EnableComboWhenChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If GetCheckBox06.Checked Then

            GetCheckBox03.Checked = False

            GetCheckBox02.Checked = False
            GetCheckBox01.Checked = False
            GetCheckBox04.Checked = False
            GetCheckBox08.Checked = False
            GetCheckBox07.Checked = False
            GetCheckBox05.Checked = False

            GetComboBox01.Enabled = True

        Else
            GetComboBox01.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' GetCheckBox03 excludes every other option, the same as GetCheckBox06, but it leaves
    ''' GetComboBox01 as it is.
    ''' </summary>
    Private Sub ClearOthersWhenChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetCheckBox03.Checked Then
            GetCheckBox06.Checked = False
            GetCheckBox02.Checked = False
            GetCheckBox01.Checked = False
            GetCheckBox04.Checked = False
            GetCheckBox08.Checked = False
            GetCheckBox07.Checked = False
            GetCheckBox05.Checked = False

        End If

    End Sub

    Private Sub HideDialogAndBrowse(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogPanel.Visible = False


        BrowseFolder()

    End Sub

    Private Sub DefaultCountToZero(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetEmailTextBox.TextLength = 0 Then GetEmailTextBox.Text = CStr(0)
    End Sub

    ''' <summary>
    ''' GetEmailTextBox and PathTextBox copy each other's text in both directions, and so do
    ''' GetNameTextBox and FilterTextBox.
    ''' </summary>
    Private Sub CopyFirstToSecondText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PathTextBox.Text = GetEmailTextBox.Text
    End Sub

    Private Sub DefaultSecondCountToZero(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetNameTextBox.TextLength = 0 Then GetNameTextBox.Text = CStr(0)
    End Sub

    Private Sub CopySecondTextBack(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FilterTextBox.Text = GetNameTextBox.Text
    End Sub

    Private Sub CopyBackToFirst(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetEmailTextBox.Text = PathTextBox.Text
    End Sub

    Private Sub CopyBackToSecond(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetNameTextBox.Text = FilterTextBox.Text

    End Sub

    ''' <summary>
    ''' Widths are a share of the form width. For a 1000-pixel form, column 0 is 320 and column 4 is
    ''' 80. If a column is missing, the widths stay unchanged.
    ''' </summary>
    Public Sub ResizeColumns()
        On Error Resume Next
        ResultsListView.Columns(0).Width = (Me.Width * 32) / 100
        ResultsListView.Columns(4).Width = (Me.Width * 8) / 100
    End Sub

    Private Sub OnFormResize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeColumns()
    End Sub


    Private Sub OnWorkerDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        RouteByFileType()
    End Sub

    Private Sub OnRefreshClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        WaitForResponse()
    End Sub

    Private _cachedReport As Object
    Private _pendingState As Object
End Class
