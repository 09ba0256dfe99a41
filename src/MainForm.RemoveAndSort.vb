' Removes files from the form's file lists while keeping the running total labels in step, and
' also sorts, guards and resets those lists. Removal treats each file as a row in lstFiles plus
' one row in a per-type list, both under the same item Name. The per-type list is chosen from the
' first three characters of the file's extension. DeleteSelectedItems drives removal: for each
' selected row, SubtractItemTotals takes its numbers off the labels, then RemoveItemFromList and
' RemoveByKey drop it from both lists. Sorting keeps one header field, _sortColumn, for all lists,
' and StartCounting prepares rows and the panel before ProcessItems runs.
Imports System.IO
Imports Automation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the header whose text currently carries a sort-direction prefix. It is Nothing until
    ''' the first sort and is shared by every list that SortListByColumn handles.
    ''' </summary>
    Private _sortColumn As ColumnHeader

    ''' <summary>
    ''' Subtracts one row's numbers from the overall total labels and from one per-type label group.
    ''' Each label keeps its total as text, which is parsed with CDbl and written back with CStr;
    ''' for example, lblWords "1500" minus a row whose SubItems(2) is "300" gives "1200". Subitem 2
    ''' feeds words, 3 lines, 5 pages, 6 characters, 8 characters with spaces and 7 amount. If any
    ''' conversion fails, control goes to the empty Catch, so labels already changed stay changed
    ''' and the later ones are left alone.
    ''' </summary>
    Private Sub SubtractItemTotals(ByVal ItemRemoved As System.Windows.Forms.ListViewItem)
        Try
            lblWords.Text = CStr(CDbl(lblWords.Text) - CDbl(ItemRemoved.SubItems(2).Text))
            lblLines.Text = CStr(CDbl(lblLines.Text) - CDbl(ItemRemoved.SubItems(3).Text))
            lblPages.Text = CStr(CDbl(lblPages.Text) - CDbl(ItemRemoved.SubItems(5).Text))
            lblChars.Text = CStr(CDbl(lblChars.Text) - CDbl(ItemRemoved.SubItems(6).Text))
            lblCharsSp.Text = CStr(CDbl(lblCharsSp.Text) - CDbl(ItemRemoved.SubItems(8).Text))
            lblAmount.Text = CStr(CDbl(lblAmount.Text) - CDbl(ItemRemoved.SubItems(7).Text))
            _extensionHandled = False
            ' The key is the extension with its dot, cut to three characters and lowercased:
            ' "notes.Text" gives ".Text", then ".Te", then ".te". RemoveItemFromList uses the same
            ' expression and cases, so a row's totals and its list entry are picked the same way.
            Select Case Mid$(Path.GetExtension(ItemRemoved.SubItems(1).Text), 1, 3).ToLower
                Case StringTable.GetString754()
                    lblWordsDoc.Text = CStr(CDbl(lblWordsDoc.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    lblLinesDoc.Text = CStr(CDbl(lblLinesDoc.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    lblPagesDoc.Text = CStr(CDbl(lblPagesDoc.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    lblCharactersDoc.Text = CStr(CDbl(lblCharactersDoc.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    lblCharsSpDoc.Text = CStr(CDbl(lblCharsSpDoc.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    lblAmountDoc.Text = CStr(CDbl(lblAmountDoc.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString755()
                    lblWordsXls.Text = CStr(CDbl(lblWordsXls.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    lblLinesXls.Text = CStr(CDbl(lblLinesXls.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    lblPagesXls.Text = CStr(CDbl(lblPagesXls.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    lblCharsXls.Text = CStr(CDbl(lblCharsXls.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    lblCharsSpXls.Text = CStr(CDbl(lblCharsSpXls.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    lblAmountXls.Text = CStr(CDbl(lblAmountXls.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString756()
                    lblWordsPpt.Text = CStr(CDbl(lblWordsPpt.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    lblLinesPpt.Text = CStr(CDbl(lblLinesPpt.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    lblPagesPpt.Text = CStr(CDbl(lblPagesPpt.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    lblCharsPpt.Text = CStr(CDbl(lblCharsPpt.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    lblCharsSpPpt.Text = CStr(CDbl(lblCharsSpPpt.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    lblAmountPpt.Text = CStr(CDbl(lblAmountPpt.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString757()
                    lblWordsPub.Text = CStr(CDbl(lblWordsPub.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    lblLinesPub.Text = CStr(CDbl(lblLinesPub.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    lblPagesPub.Text = CStr(CDbl(lblPagesPub.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    lblCharsPub.Text = CStr(CDbl(lblCharsPub.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    lblCharsSpPub.Text = CStr(CDbl(lblCharsSpPub.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    lblAmountPub.Text = CStr(CDbl(lblAmountPub.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
                Case StringTable.GetString758()
                    lblWordsPdf.Text = CStr(CDbl(lblWordsPdf.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                    lblLinesPdf.Text = CStr(CDbl(lblLinesPdf.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                    lblPagesPdf.Text = CStr(CDbl(lblPagesPdf.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                    lblCharsPdf.Text = CStr(CDbl(lblCharsPdf.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                    lblCharsSpPdf.Text = CStr(CDbl(lblCharsSpPdf.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                    lblAmountPdf.Text = CStr(CDbl(lblAmountPdf.Text) - CDbl(ItemRemoved.SubItems(7).Text))
                    _extensionHandled = True
            End Select
            ' When no case matched, the row's numbers come off the Other labels. Otherwise the
            ' flag is cleared so the next Select Case starts from False.
            If _extensionHandled = False Then
                lblWordsOther.Text = CStr(CDbl(lblWordsOther.Text) - CDbl(ItemRemoved.SubItems(2).Text))
                lblLinesOther.Text = CStr(CDbl(lblLinesOther.Text) - CDbl(ItemRemoved.SubItems(3).Text))
                lblPagesOther.Text = CStr(CDbl(lblPagesOther.Text) - CDbl(ItemRemoved.SubItems(5).Text))
                lblCharsOther.Text = CStr(CDbl(lblCharsOther.Text) - CDbl(ItemRemoved.SubItems(6).Text))
                lblCharsSpOther.Text = CStr(CDbl(lblCharsSpOther.Text) - CDbl(ItemRemoved.SubItems(8).Text))
                lblAmountOther.Text = CStr(CDbl(lblAmountOther.Text) - CDbl(ItemRemoved.SubItems(7).Text))
            Else
                _extensionHandled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Routes deletion to the list for the active tab, matched by the tab's Name. A tab name that
    ''' matches no case does nothing.
    ''' </summary>
    Private Sub DeleteFromSelectedTab()
        Select Case tabMain.SelectedTab.Name
            Case StringTable.GetString496()
                DeleteSelectedItems(lstFiles)
            Case StringTable.GetString497()
                DeleteSelectedItems(lstWordFiles)
            Case StringTable.GetString500()
                DeleteSelectedItems(lstExcelFiles)
            Case StringTable.GetString503()
                DeleteSelectedItems(lstPowerPointFiles)
            Case StringTable.GetString509()
                DeleteSelectedItems(lstPDFFiles)
            Case StringTable.GetString506()
                DeleteSelectedItems(lstPublisherFiles)
            Case StringTable.GetString512()
                DeleteSelectedItems(lstOtherFiles)
        End Select
    End Sub
    ''' <summary>
    ''' Removes each selected row from its per-type list and from lstFiles by the same key
    ''' (item.Name), so both lists must give a file the same Name.
    ''' </summary>
    Public Sub DeleteSelectedItems(ByVal ActiveListview As ListView)
        Dim MsgRes As MsgBoxResult
        ' An empty list and an empty selection each show a message and return before the
        ' confirmation prompt.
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
            ' DoEvents lets the status text and the processing panel paint before the removal loop
            ' runs on the UI thread.
            lblStatusPro.Text = StringTable.GetString785()
            panelFileProcessing.Visible = True
            System.Windows.Forms.Application.DoEvents()
            For Each item As ListViewItem In ActiveListview.SelectedItems()
                ' Totals are subtracted while the row still holds its values. The file is then
                ' removed from its per-type list, found by extension, and from lstFiles by Name.
                SubtractItemTotals(item)
                RemoveItemFromList(item.SubItems(1).Text, item.Name)
                lstFiles.Items.RemoveByKey(item.Name)
            Next
            lblFiles.Text = CStr(lstFiles.Items.Count)
        End If
        ' The status text and panel are reset whether the user answered Yes or No.
        lblStatusPro.Text = StringTable.GetString37()
        panelFileProcessing.Visible = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Removes the row keyed ListItemID from the per-type list picked by the extension rule,
    ''' falling back to lstOtherFiles. If that list has no item with the key, the string indexer
    ''' returns Nothing. The resulting exception's message is then shown in a box rather than raised
    ''' to DeleteSelectedItems.
    ''' </summary>
    Private Sub RemoveItemFromList(ByVal FileName As String, ByVal ListItemID As String)
        Try
            _extensionHandled = False
            Select Case Mid$(Path.GetExtension(FileName), 1, 3).ToLower
                Case StringTable.GetString754()
                    lstWordFiles.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString755()
                    lstExcelFiles.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString756()
                    lstPowerPointFiles.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString757()
                    lstPublisherFiles.Items(ListItemID).Remove()
                    _extensionHandled = True
                Case StringTable.GetString758()
                    lstPDFFiles.Items(ListItemID).Remove()
                    _extensionHandled = True
            End Select
            If _extensionHandled = False Then
                lstOtherFiles.Items(ListItemID).Remove()
            Else
                _extensionHandled = False
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears lstFiles and the six per-type lists together, then calls ResetCounters. This happens
    ''' only when lstFiles has rows and the user confirms; an empty lstFiles shows a message
    ''' instead. lblFiles is refreshed in every branch.
    ''' </summary>
    Private Sub ClearAllLists()
        Dim UserResponse As MsgBoxResult
        If lstFiles.Items.Count > 0 Then
            UserResponse = MsgBox(StringTable.GetString786(), MsgBoxStyle.YesNo, StringTable.GetString787())
            If UserResponse = MsgBoxResult.Yes Then
                lstFiles.Items.Clear()
                lstWordFiles.Items.Clear()
                lstExcelFiles.Items.Clear()
                lstPowerPointFiles.Items.Clear()
                lstPublisherFiles.Items.Clear()
                lstPDFFiles.Items.Clear()
                lstOtherFiles.Items.Clear()
                ResetCounters()
            End If
        Else
            MsgBox(StringTable.GetString788())
        End If
        lblFiles.Text = CStr(lstFiles.Items.Count)
    End Sub
    ''' <summary>
    ''' Each column-click handler passes its own ListView, so one sorting routine serves several
    ''' lists.
    ''' </summary>
    Private Sub OnAllItemsColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstFiles)
    End Sub
    Private Sub OnExcelColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstExcelFiles)
    End Sub
    Private Sub OnPdfColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstPDFFiles)
    End Sub
    Private Sub OnPowerPointColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstPowerPointFiles)
    End Sub
    Private Sub OnOtherColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        SortListByColumn(e, lstOtherFiles)
    End Sub
    ''' <summary>
    ''' Sorting only happens while chkAllSorting is checked. _sortColumn is one field for every
    ''' list, so clicking a header in another list strips the marker from the last sorted header.
    ''' </summary>
    Private Sub SortListByColumn(ByVal e As System.Windows.Forms.ColumnClickEventArgs, ByVal lstInstance As ListView)
        If chkAllSorting.Checked = True Then
            Dim column = lstInstance.Columns(e.Column)
            Dim order As SortOrder
            ' The first sort is ascending. Clicking the header that is already marked flips the
            ' direction based on which prefix its text starts with. Clicking any other header
            ' starts ascending again.
            If (Me._sortColumn Is Nothing) Then
                order = SortOrder.Ascending
            Else
                If column.Equals(Me._sortColumn) Then
                    If Me._sortColumn.Text.StartsWith(StringTable.GetString789()) Then
                        order = SortOrder.Descending
                    Else
                        order = SortOrder.Ascending
                    End If
                Else
                    order = SortOrder.Ascending
                End If
                ' The old header loses its prefix by dropping the first two characters of its
                ' text, so both prefixes added below must be exactly two characters long to
                ' round-trip. When the same header is clicked again, the direction is read before
                ' this strip and the new prefix is added after it.
                Me._sortColumn.Text = Me._sortColumn.Text.Substring(2)
            End If
            Me._sortColumn = column
            If order = SortOrder.Ascending Then
                Me._sortColumn.Text = StringTable.GetString789() & Me._sortColumn.Text
            Else
                Me._sortColumn.Text = StringTable.GetString790() & Me._sortColumn.Text
            End If
            ' A fresh comparer is built on each click from the column index and the chosen order,
            ' and Sort applies it at once.
            lstInstance.ListViewItemSorter = New ListViewItemComparer(e.Column, order)
            lstInstance.Sort()
        End If
    End Sub
    ''' <summary>
    ''' While chkAllowResizing is unchecked, every resize is cancelled. The intended widths are
    ''' 226 for the first column and 0 for the rest.
    ''' </summary>
    Private Sub OnColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs)
        On Error Resume Next
        If chkAllowResizing.Checked = False Then
            If e.ColumnIndex = 0 Then
                e.NewWidth = 226
            Else
                e.NewWidth = 0
            End If
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Sets subitem 4 of every lstFiles row to the same string StartCounting writes back to
    ''' lblStatusPro when it finishes. Rows that already hold that string are not written.
    ''' </summary>
    Public Sub UpdateStatusColumns()
        For Each item As ListViewItem In lstFiles.Items
            If item.SubItems.Item(4).Text <> StringTable.GetString37() Then
                item.SubItems.Item(4).Text = StringTable.GetString37()
            End If
        Next
    End Sub
    Private Sub OnStartCountingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StartCounting()
    End Sub


    ''' <summary>
    ''' With no rows, this only shows a message. Otherwise it resets row status, centres and paints
    ''' the panel, resets counters and disables buttons, all before ProcessItems. The status label
    ''' returns to its idle text in both branches.
    ''' </summary>
    Private Sub StartCounting()
        lblStatusPro.Text = StringTable.GetString791()
        If lstFiles.Items.Count = 0 Then
            MsgBox(StringTable.GetString792())
        Else
            UpdateStatusColumns()
            ' The panel sits 125 pixels left of and above the form's centre. CInt rounds half to
            ' even, so a Width of 1001 gives 500.5 - 125 = 375.5, which becomes 376, and a Width
            ' of 1000 gives 375.
            panelFileProcessing.Left = CInt((Me.Width / 2) - 125)
            panelFileProcessing.Top = CInt((Me.Height / 2) - 125)
            panelFileProcessing.Visible = True
            System.Windows.Forms.Application.DoEvents()
            ResetCounters()
            SetButtonsEnabled(False)
            ProcessItems()
            panelFileProcessing.Visible = False
        End If
        lblStatusPro.Text = StringTable.GetString37()
    End Sub


End Class
