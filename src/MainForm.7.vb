Imports System.IO
Imports Automation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private _sortColumn As ColumnHeader

    ''' <summary>
    ''' Subtracts one removed row's figures from the overall labels and from its file type's labels.
    ''' Sub-items 2, 3, 5, 6, 7 and 8 hold the counts, and sub-item 1 holds the file name. The first
    ''' failing conversion stops the rest; labels already lowered keep their new values and nothing
    ''' is reported.
    ''' </summary>
    Private Sub SubtractItemTotals(ByVal ItemRemoved As System.Windows.Forms.ListViewItem)
        Try
            EighteenthLabel.Text = CStr(CDbl(EighteenthLabel.Text) - CDbl(ItemRemoved.SubItems(2).Text))
            SixteenthLabel.Text = CStr(CDbl(SixteenthLabel.Text) - CDbl(ItemRemoved.SubItems(3).Text))
            FifteenthLabel.Text = CStr(CDbl(FifteenthLabel.Text) - CDbl(ItemRemoved.SubItems(5).Text))
            SeventeenthLabel.Text = CStr(CDbl(SeventeenthLabel.Text) - CDbl(ItemRemoved.SubItems(6).Text))
            TotalColumn8Label.Text = CStr(CDbl(TotalColumn8Label.Text) - CDbl(ItemRemoved.SubItems(8).Text))
            FourteenthLabel.Text = CStr(CDbl(FourteenthLabel.Text) - CDbl(ItemRemoved.SubItems(7).Text))
            ' This field is shared with RemoveItemFromList, so it is cleared before every match
            ' and again afterwards.
            _extensionHandled = False
            ' GetExtension keeps the leading dot, so the key is the dot plus two letters:
            ' "Notes.Docx" gives ".Do", then ".do". This extension-to-type mapping must match the
            ' one in RemoveItemFromList, or totals and lists drift apart.
            Select Case Mid$(Path.GetExtension(ItemRemoved.SubItems(1).Text).ToString(), 1, 3).ToLower
                Case StringTable.GetString754()
                    GetSeventhLabel.Text = CStr(CDbl(GetSeventhLabel.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    GetSecondLabel.Text = CStr(CDbl(GetSecondLabel.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    GetFifthLabel.Text = CStr(CDbl(GetFifthLabel.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    GetFourthLabel.Text = CStr(CDbl(GetFourthLabel.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    GetThirdLabel.Text = CStr(CDbl(GetThirdLabel.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    GetNinthLabel.Text = CStr(CDbl(GetNinthLabel.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString755()
                    GetTwentyFirstLabel.Text = CStr(CDbl(GetTwentyFirstLabel.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    GetSixteenthLabel.Text = CStr(CDbl(GetSixteenthLabel.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    GetNineteenthLabel.Text = CStr(CDbl(GetNineteenthLabel.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    TypeTwoColumn6Label.Text = CStr(CDbl(TypeTwoColumn6Label.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    GetSeventeenthLabel.Text = CStr(CDbl(GetSeventeenthLabel.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    TypeTwoColumn7Label.Text = CStr(CDbl(TypeTwoColumn7Label.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString756()
                    TypeThreeColumn2Label.Text = CStr(CDbl(TypeThreeColumn2Label.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    TypeThreeColumn3Label.Text = CStr(CDbl(TypeThreeColumn3Label.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    TypeThreeColumn5Label.Text = CStr(CDbl(TypeThreeColumn5Label.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    TypeThreeColumn6Label.Text = CStr(CDbl(TypeThreeColumn6Label.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    TypeThreeColumn8Label.Text = CStr(CDbl(TypeThreeColumn8Label.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    TypeThreeColumn7Label.Text = CStr(CDbl(TypeThreeColumn7Label.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString757()
                    PercentLabel.Text = CStr(CDbl(PercentLabel.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    TitleLabel.Text = CStr(CDbl(TitleLabel.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    SpeedLabel.Text = CStr(CDbl(SpeedLabel.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    ElapsedLabel.Text = CStr(CDbl(ElapsedLabel.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    StatusLabel.Text = CStr(CDbl(StatusLabel.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    TargetLabel.Text = CStr(CDbl(TargetLabel.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString758()
                    TypeFiveColumn2Label.Text = CStr(CDbl(TypeFiveColumn2Label.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    TypeFiveColumn3Label.Text = CStr(CDbl(TypeFiveColumn3Label.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    TypeFiveColumn5Label.Text = CStr(CDbl(TypeFiveColumn5Label.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    TypeFiveColumn6Label.Text = CStr(CDbl(TypeFiveColumn6Label.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    TypeFiveColumn8Label.Text = CStr(CDbl(TypeFiveColumn8Label.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    TypeFiveColumn7Label.Text = CStr(CDbl(TypeFiveColumn7Label.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
            End Select
            ' Any extension that matches no case counts as an other type.
            If _extensionHandled = False Then
                OtherTypesColumn2Label.Text = CStr(CDbl(OtherTypesColumn2Label.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                OtherTypesColumn3Label.Text = CStr(CDbl(OtherTypesColumn3Label.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                OtherTypesColumn5Label.Text = CStr(CDbl(OtherTypesColumn5Label.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                OtherTypesColumn6Label.Text = CStr(CDbl(OtherTypesColumn6Label.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                OtherTypesColumn8Label.Text = CStr(CDbl(OtherTypesColumn8Label.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                OtherTypesColumn7Label.Text = CStr(CDbl(OtherTypesColumn7Label.Text) - CDbl(ItemRemoved.SubItems(7).Text))
            Else
                _extensionHandled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each tab name maps to the list shown on that tab. A tab with no case does nothing.
    ''' </summary>
    Private Sub DeleteFromSelectedTab()
        Select Case TabControl1.SelectedTab.Name
            Case StringTable.GetString496()
                DeleteSelectedItems(ResultsListView)
            Case StringTable.GetString497()
                DeleteSelectedItems(TypeOneListView)
            Case StringTable.GetString500()
                DeleteSelectedItems(ListView2)
            Case StringTable.GetString503()
                DeleteSelectedItems(ListView3)
            Case StringTable.GetString509()
                DeleteSelectedItems(ListView4)
            Case StringTable.GetString506()
                DeleteSelectedItems(TypeFourListView)
            Case StringTable.GetString512()
                DeleteSelectedItems(OtherTypesListView)
        End Select
    End Sub
    ''' <summary>
    ''' Removes each selected row from its per-type list and from ResultsListView by the same key
    ''' (item.Name), so both lists must give a file the same Name.
    ''' </summary>
    Public Sub DeleteSelectedItems(ByVal ActiveListview As ListView)
        Dim MsgRes As MsgBoxResult
        If ActiveListview.Items.Count = 0 Then
            MsgBox(StringTable.GetString780(), MsgBoxStyle.Information, StringTable.GetString781())
            Exit Sub
        End If
        If ActiveListview.SelectedItems.Count = 0 Then
            MsgBox(StringTable.GetString782(), MsgBoxStyle.Information, StringTable.GetString781())
            Exit Sub
        End If
        MsgRes = MsgBox(StringTable.GetString783(), MsgBoxStyle.YesNo, StringTable.GetString784())
        If MsgRes = MsgBoxResult.Yes Then
            VersionLabel.Text = StringTable.GetString785()
            OptionsPanel.Visible = True
            ' Lets the label and panel repaint before the loop ties up the UI thread.
            System.Windows.Forms.Application.DoEvents()
            For Each item As ListViewItem In ActiveListview.SelectedItems()
                ' Totals are read from the row before it leaves the lists.
                SubtractItemTotals(item)
                RemoveItemFromList(item.SubItems(1).Text, item.Name)
                ResultsListView.Items.RemoveByKey(item.Name)
            Next
            ItemCountLabel.Text = CStr(ResultsListView.Items.Count)
        End If
        ' Runs on both answers, so a "No" also restores the idle label.
        VersionLabel.Text = StringTable.GetString37()
        OptionsPanel.Visible = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' The indexer returns Nothing for an unknown key, so a missing row ends in the message box,
    ''' not a silent skip.
    ''' </summary>
    Private Sub RemoveItemFromList(ByVal FileName As String, ByVal ListItemID As String)
        Try
            _extensionHandled = False
            Select Case Mid$(Path.GetExtension(FileName).ToString(), 1, 3).ToLower
                Case StringTable.GetString754()
                    TypeOneListView.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString755()
                    ListView2.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString756()
                    ListView3.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString757()
                    TypeFourListView.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString758()
                    ListView4.Items(ListItemID).Remove()
                    _extensionHandled = True
            End Select
            If _extensionHandled = False Then
                OtherTypesListView.Items(ListItemID).Remove()
            Else
                _extensionHandled = False
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears all seven lists and the counters together, so the lists and totals stay in step.
    ''' </summary>
    Private Sub ClearAllLists()
        Dim UserResponse As MsgBoxResult
        If ResultsListView.Items.Count > 0 Then
            UserResponse = MsgBox(StringTable.GetString786(), MsgBoxStyle.YesNo, StringTable.GetString787())
            If UserResponse = MsgBoxResult.Yes Then
                ResultsListView.Items.Clear()
                TypeOneListView.Items.Clear()
                ListView2.Items.Clear()
                ListView3.Items.Clear()
                TypeFourListView.Items.Clear()
                ListView4.Items.Clear()
                OtherTypesListView.Items.Clear()
                ResetCounters()
            End If
        Else
            MsgBox(StringTable.GetString788())
        End If
        ItemCountLabel.Text = CStr(ResultsListView.Items.Count)
    End Sub
    Private Sub OnAllItemsColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, ResultsListView)
    End Sub
    Private Sub OnImageColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, ListView2)
    End Sub
    Private Sub OnArchiveColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, ListView4)
    End Sub
    Private Sub OnAudioColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, ListView3)
    End Sub
    Private Sub OnUnmatchedColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, OtherTypesListView)
    End Sub
    ''' <summary>
    ''' Sorting only happens while ReadOnlyCheckBox is checked. _sortColumn is one field for every
    ''' list, so clicking a header in another list strips the marker from the last sorted header.
    ''' </summary>
    Private Sub SortListByColumn(ByVal e As System.Windows.Forms.ColumnClickEventArgs, ByVal lstInstance As ListView)
        If ReadOnlyCheckBox.Checked = True Then
            Dim ser = lstInstance.Columns(e.Column)
            Dim order As SortOrder
            If (Me._sortColumn Is Nothing) Then
                order = SortOrder.Ascending
            Else
                ' A second click on the same header flips the order. Any other header starts
                ' ascending.
                If ser.Equals(Me._sortColumn) Then
                    If Me._sortColumn.Text.StartsWith(StringTable.GetString789()) Then
                        order = SortOrder.Descending
                    Else
                        order = SortOrder.Ascending
                    End If
                Else
                    order = SortOrder.Ascending
                End If
                ' Substring(2) strips the old marker, so both markers must stay exactly two
                ' characters long, or header text is cut.
                Me._sortColumn.Text = Me._sortColumn.Text.Substring(2)
            End If
            Me._sortColumn = ser
            If order = SortOrder.Ascending Then
                Me._sortColumn.Text = StringTable.GetString789() & Me._sortColumn.Text
            Else
                Me._sortColumn.Text = StringTable.GetString790() & Me._sortColumn.Text
            End If
            lstInstance.ListViewItemSorter = New ListViewItemComparer(e.Column, order)
            lstInstance.Sort()
        End If
    End Sub
    ''' <summary>
    ''' While ShowHiddenCheckBox is unchecked, every resize is cancelled. The intended widths are
    ''' 226 for the first column and 0 for the rest.
    ''' </summary>
    Private Sub OnColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs)
        On Error Resume Next
        If ShowHiddenCheckBox.Checked = False Then
            If e.ColumnIndex = 0 Then
                e.NewWidth = 226
            Else
                e.NewWidth = 0
            End If
            e.Cancel = True
        End If
    End Sub
    Public Sub UpdateStatusColumns()
        For Each item As ListViewItem In ResultsListView.Items
            ' Sub-item 4 is the per-row status. Each row is reset to the idle text before a new
            ' scan.
            If item.SubItems.Item(4).Text <> StringTable.GetString37() Then
                item.SubItems.Item(4).Text = StringTable.GetString37()
            End If
        Next
    End Sub
    Private Sub OnRunScanClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunScan()
    End Sub


    Private Sub RunScan()
        VersionLabel.Text = StringTable.GetString791()
        If ResultsListView.Items.Count = 0 Then
            MsgBox(StringTable.GetString792())
        Else
            UpdateStatusColumns()
            ' The panel's left edge sits 125 pixels left of the form's centre, so a 1000-wide form
            ' gives Left 375. CInt rounds halves to even.
            OptionsPanel.Left = CInt((Me.Width / 2) - 125)
            OptionsPanel.Top = CInt((Me.Height / 2) - 125)
            OptionsPanel.Visible = True
            System.Windows.Forms.Application.DoEvents()
            ' Counters are zeroed before processing, so the scan rebuilds every total rather than
            ' adding to old ones.
            ResetCounters()
            SetButtonsEnabled(False)
            ProcessItems()
            OptionsPanel.Visible = False
        End If
        VersionLabel.Text = StringTable.GetString37()
    End Sub


End Class
