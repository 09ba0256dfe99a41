Imports System.IO 'For file/folder operations.
Imports System.ComponentModel 'For BackgroundWorker. (for multi-threading)
Imports Automation
Partial Public Class MainForm
    Inherits Form

    Private _selectedFiles As String()

    Private Sub AddFileEntries(ByVal list As ListView, ByVal fileName As String, ByVal filePath As String, ByVal imageIndex As Integer)
        ' Every entry goes into lstFiles as well as its type list.
        AddListItem(lstFiles, imageIndex, fileName, filePath)
        ' Read before the row is added, so it is the new row's index. For example, 3 existing rows
        ' gives index 3.
        Dim itemIndex As Integer = list.Items.Count
        AddListItem(list, imageIndex, fileName, filePath)

        'fill the name column with filepath for later handling
        AddSubItem(list, itemIndex, filePath)
        'fill the remaining columns
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
        AddSubItem(list, itemIndex, StringTable.GetString37())
    End Sub

    Private Sub LoadFiles()
        ' Any failing statement is skipped and the loop continues with the next one.
        On Error Resume Next
        _cancelRequested = False
        ' An empty selection gives -1, so the loop does not run.
        Dim lastIndex As Integer = _selectedFiles.Length - 1
        If Not Links.IsFullVersion Then
            If lstFiles.Items.Count >= 5 Then
                MsgBox(StringTable.GetString750())
                _cancelRequested = True
                Return
            ElseIf lastIndex > 4 Then
                ' Free limit of five rows. With 2 rows already present, lastIndex becomes 2,
                ' giving passes 0 to 2 and a total of 5.
                lastIndex = 4 - lstFiles.Items.Count
            End If
        End If
        Dim prefix As String
        Dim extension As String
        Dim itemIndex As Integer = 0
        itemIndex = lstFiles.Items.Count
        For i As Integer = 0 To lastIndex
            'To prevent the user from adding more than 5 items.
            If Not Links.IsFullVersion Then
                ' Rechecked on every pass because lstFiles grows inside the loop. With 3
                ' rows present and 4 files chosen, lastIndex stays 3, but only two more are added.
                If lstFiles.Items.Count >= 5 Then
                    MsgBox(StringTable.GetString750())
                    _cancelRequested = True
                    Exit For
                End If
            End If


            SetCellValue(lblStatusPro, lblStatusPro, StringTable.GetString751() + CStr(itemIndex) + StringTable.GetString752())
            SetCellValue(lblFiles, lblFiles, CStr(itemIndex))

            'If the File Adding is stopped, then return from the function completely.
            If _cancelRequested = True Then Return

            Dim strFilePath As String = _selectedFiles(i)
            Dim strFilename As String = Path.GetFileName(strFilePath)
            ' Files whose first two name characters equal GetString753 are skipped and leave
            ' itemIndex unchanged.
            prefix = Mid(strFilename, 1, 2)
            If prefix = StringTable.GetString753() Then
            Else
                ' Rows are keyed by full path, so the same file is added only once.
                If lstFiles.Items.ContainsKey(strFilePath) Then
                    'Ignore, coz this file already exists in the added Files List
                Else
                    ' Keeps the dot plus two characters, lowercased. ".DOCX" and ".doc" both
                    ' become ".do".
                    extension = Mid(Path.GetExtension(strFilePath), 1, 3).ToLower
                    Select Case extension
                        Case StringTable.GetString754()
                            _extensionHandled = True
                            AddFileEntries(lstWordFiles, strFilename, strFilePath, 0)
                        Case StringTable.GetString755()
                            _extensionHandled = True
                            AddFileEntries(lstExcelFiles, strFilename, strFilePath, 1)
                        Case StringTable.GetString756()
                            _extensionHandled = True
                            AddFileEntries(lstPowerPointFiles, strFilename, strFilePath, 2)
                        Case StringTable.GetString757()
                            _extensionHandled = True
                            AddFileEntries(lstPublisherFiles, strFilename, strFilePath, 6)
                        Case StringTable.GetString758()
                            _extensionHandled = True
                            AddFileEntries(lstPDFFiles, strFilename, strFilePath, 4)
                    End Select

                    If Me._extensionHandled = False Then 'Check if the File type is supported or not
                        AddFileEntries(lstOtherFiles, strFilename, strFilePath, 3)
                    Else
                        ' Reset so the next file starts as unsupported until a case matches.
                        Me._extensionHandled = False
                    End If

                    'fill the name column with filepath for later handling
                    AddSubItem(lstFiles, itemIndex, strFilePath)

                    'fill the remaining columns
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    AddSubItem(lstFiles, itemIndex, StringTable.GetString37())
                    ' Advances only when a row was added, keeping it aligned with lstFiles.
                    itemIndex += 1
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Members are reached late-bound through CallByName. When the property named by GetString759
    ''' is true, Me.Invoke runs this method again on the form's thread, and the caller waits for it
    ''' to finish.
    ''' </summary>
    Private Sub AddListItem(ByVal target As Object, ByVal imageIndex As Integer, ByVal text As String, ByVal key As String)

        'If the Control requires a invoke then it wil use the Invoke method. (from the Form)
        If CBool(CallByName(target, StringTable.GetString759(), CallType.Get)) Then

            Dim handler = New ItemUpdateHandler(AddressOf AddListItem)
            Me.Invoke(handler, New Object() {target, imageIndex, text, key})

        Else 'Dirrect Access (Invoke not required)

            Dim items As Object = CallByName(target, StringTable.GetString760(), CallType.Get)
            CallByName(items, StringTable.GetString761(), CallType.Method, key, text, imageIndex)

        End If
    End Sub

    Private Sub AddSubItem(ByVal target As Object, ByVal index As Integer, ByVal text As String)
        'If the Control requires a invoke then it wil use the Invoke method. (from the Form)
        If CBool(CallByName(target, StringTable.GetString759(), CallType.Get)) Then
            Dim handler = New ItemTextHandler(AddressOf AddSubItem)
            Me.Invoke(handler, New Object() {target, index, text})
        Else 'Dirrect Access (Invoke not required)
            ' index must name an existing row of target.
            Dim item As Object = CallByName(target, StringTable.GetString760(), CallType.Get, index)
            Dim subItems As Object = CallByName(item, StringTable.GetString762(), CallType.Get)
            CallByName(subItems, StringTable.GetString761(), CallType.Method, text)
        End If
    End Sub

    Private Sub BrowseFiles()
        'This function will add all the files selected in the dialog.

        SetButtonsEnabled(False)
        openFileDialog1.Filter = StringTable.GetString763()
        ' Clears the previous selection. A cancelled dialog then yields an empty FileNames array,
        ' handled below.
        openFileDialog1.FileName = Nothing
        openFileDialog1.ShowDialog()
        _selectedFiles = openFileDialog1.FileNames
        If _selectedFiles.Length = 0 Then
            SetButtonsEnabled(True)
            Return
        End If

        'Do all the GUI changes to Tinker with the GUI
        statusText.Text = StringTable.GetString764()
        lblStatusPro.Text = StringTable.GetString765()
        panelOtp.Visible = False
        panelFileProcessing.Left = Me.Width / 2 - 125 : panelFileProcessing.Top = Me.Height / 2 - 125 : panelFileProcessing.BringToFront() : panelFileProcessing.Visible = True
        ' Lets the progress panel paint before loading starts on this thread.
        Application.DoEvents()
        ' Must be matched by EndUpdate on every exit path, or the list stops redrawing.
        lstFiles.BeginUpdate()

        If _selectedFiles.Length > 0 Then
            LoadFiles()
            _selectedFiles = Nothing
        End If


        lblFiles.Text = lstFiles.Items.Count
        panelFileProcessing.Visible = False

        'Tinkering done with the GUI
        statusText.Text = StringTable.GetString766()
        lstFiles.EndUpdate()
        SetButtonsEnabled(True)
        ' Runs only after the buttons are enabled again.
        If chkAuto.Checked Then StartCounting()
    End Sub

    Private Sub BrowseFolder()
        'This function will add all files in the selected DIR it is asked for, if thats possible.
        'It will check for the Sub-Dirs too.

        SetButtonsEnabled(False)

        On Error Resume Next

        folderBrowserDialog1.Description = StringTable.GetString767()
        ' Reset so a cancelled dialog leaves this value, which the next check treats as no folder
        ' chosen.
        folderBrowserDialog1.SelectedPath = StringTable.GetString37()
        folderBrowserDialog1.ShowDialog()
        lblSelectedDir.Text = folderBrowserDialog1.SelectedPath

        If lblSelectedDir.Text = StringTable.GetString37() Then
            MsgBox(StringTable.GetString768())
            SetButtonsEnabled(True)
            Return
        Else
            'On "Include Subfolders" checked
            If chkShowSer.Checked Then

                'Do all the GUI changes to Tinker with the GUI
                panelSearchDir.Top = Me.Height / 2 - 210 : panelSearchDir.Left = Me.Width / 2 - 200
                panelSearchDir.BringToFront()
                panelSearchDir.Visible = True
                ' With subfolders included, nothing is scanned here. ScanFolder waits for the
                ' confirm button, and the buttons stay disabled until it finishes.
                Return
            End If
        End If


        ScanFolder()
    End Sub

    Private Sub OnConfirmScanClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Its the Button1_Click for "Include Subfolders"

        ScanFolder()

    End Sub

    Private Sub ScanFolder()

        panelSearchDir.Visible = False

        'Tinkering done with the GUI
        statusText.Text = StringTable.GetString764()
        lblStatusPro.Text = StringTable.GetString765()
        panelOtp.Visible = False

        panelFileProcessing.Left = Me.Width / 2 - 125 : panelFileProcessing.Top = Me.Height / 2 - 125 : panelFileProcessing.BringToFront() : panelFileProcessing.Visible = True
        Application.DoEvents()

        ' Clears a stop left by an earlier run. LoadFiles sets it when the free limit is reached.
        _cancelRequested = False 'Set it back to false.
        lstFiles.BeginUpdate()

        If Directory.Exists(lblSelectedDir.Text) Then

            Dim pattern As String = StringTable.GetString769()

            If Not chkAllFilesSerOn.Checked Then
                pattern = StringTable.GetString37()
                If chkWordFiles.Checked Then
                    pattern = StringTable.GetString770()
                End If
                If chkExcelFiles.Checked Then
                    pattern += StringTable.GetString771()
                End If
                If chkPowerpointFiles.Checked Then
                    pattern += StringTable.GetString772()
                End If
                If chkTextFiles.Checked Then
                    pattern += StringTable.GetString773()
                End If
                If chkPDFFiles.Checked Then
                    pattern += StringTable.GetString774()
                End If
                If chkPublisherFiles.Checked Then
                    pattern += StringTable.GetString775()
                End If
                If chkLoadOnly.Checked Then
                    ' This filter replaces every pattern chosen above rather than adding to it.
                    pattern = StringTable.GetString776() & cmbLoadOnly.Text
                End If

                ' If no filter contributed anything, the scan falls back to chkAllFilesSerOn and its
                ' pattern.
                If pattern = StringTable.GetString37() Then chkAllFilesSerOn.Checked = True : pattern = StringTable.GetString769()
            End If

            Dim searchOption As Integer = 0
            ' Unless optAllDirectories is checked, only the chosen folder itself is read.
            If Not optAllDirectories.Checked Then

                ' The worker is awaited with a DoEvents loop rather than a blocking wait. Its list
                ' updates go through Me.Invoke, which only completes when this thread pumps
                ' messages, so a plain wait would hang. _selectedFiles is replaced only after
                ' IsBusy turns false, and RunWorkerAsync is never called while the worker is still
                ' busy.
                Try
                    _selectedFiles = GetAllFiles.CustomDirectory.GetFiles(lblSelectedDir.Text, pattern.Replace(StringTable.GetString776(), StringTable.GetString777()), searchOption)
                    If _selectedFiles.Length > 0 Then
                        backgroundWorker1.RunWorkerAsync()
                        Do Until backgroundWorker1.IsBusy = False
                            Application.DoEvents() 'We need to keep the UI responsive while the files are being added.
                        Loop
                        _selectedFiles = Nothing
                    End If
                Catch ex As Exception
                End Try

                'THE MAIN SEARCHING PART
            Else

                Dim folders As New List(Of String)
                Dim folderIndex As Integer = Nothing
                Dim folderCount As Integer = Nothing

                folders.Add(lblSelectedDir.Text)
                folderCount = 1
                folderIndex = 0
                ' Breadth-first walk. folders is the queue, folderIndex is the next entry, and
                ' folderCount tracks folders.Count. For example, a root with two subfolders gives
                ' folderCount 3 after the first pass, and the loop ends once folderIndex reaches
                ' 3.
                Do
                    'Break the loop if the BGW is cancelled.
                    If _cancelRequested = True Then Exit Do

                    Dim currentFolder = folders(folderIndex) 'Get the current DIR from the List
                    'Get Current DIRs Files
                    Try
                        _selectedFiles = GetAllFiles.CustomDirectory.GetFiles(currentFolder, pattern.Replace(StringTable.GetString776(), StringTable.GetString777()), searchOption)
                        If _selectedFiles.Length > 0 Then
                            backgroundWorker1.RunWorkerAsync()
                            Do Until backgroundWorker1.IsBusy = False
                                Application.DoEvents() 'We need to keep the UI responsive while the files are being added.
                            Loop
                            _selectedFiles = Nothing
                        End If
                    Catch ex As Exception
                    Finally
                        ' folderIndex advances even when reading the folder's files throws, so the
                        ' same entry is not read again; the error is swallowed and the walk goes on.
                        folderIndex += 1
                    End Try


                    'Break the loop if the BGW is cancelled.
                    If _cancelRequested = True Then Exit Do

                    'Get Current DIRs Sub-DIRs
                    Try
                        ' _selectedFiles briefly holds subfolder paths here. Errors from
                        ' GetDirectories are swallowed, so an unreadable folder adds no children
                        ' and the walk goes on.
                        _selectedFiles = Directory.GetDirectories(currentFolder)
                        If _selectedFiles.Length > 0 Then
                            folderCount = folderCount + _selectedFiles.Length
                            folders.AddRange(_selectedFiles)
                        End If
                        _selectedFiles = Nothing
                    Catch ex As Exception
                    End Try


                    'Break the loop if the BGW is cancelled.
                    If _cancelRequested = True Then Exit Do
                Loop While folderIndex < folderCount
            End If
        Else 'if mentiond folder doesnt exists.
            MsgBox(StringTable.GetString778())
            ' The missing-folder exit ends the update and enables the buttons, the same as the
            ' normal end.
            lstFiles.EndUpdate()
            SetButtonsEnabled(True)
            panelFileProcessing.Visible = False
            statusText.Text = StringTable.GetString465()
            Return
        End If

        lblFiles.Text = lstFiles.Items.Count
        panelFileProcessing.Visible = False

        'Tinkering done with the GUI
        statusText.Text = StringTable.GetString465()
        lstFiles.EndUpdate()
        SetButtonsEnabled(True)
        ' StartCounting is only offered when something was loaded.
        If lstFiles.Items.Count = 0 Then
            MsgBox(StringTable.GetString779())
        Else
            If chkAuto.Checked Then StartCounting()
        End If

    End Sub

    Private Sub OnLoadWorkerDoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on the worker thread, which is why AddListItem and AddSubItem can take the
        ' Invoke branch.
        LoadFiles()

    End Sub

    Private Sub OnRemoveSelectedClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DeleteFromSelectedTab()
    End Sub

    Private Sub OnRemoveAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearAllLists()
    End Sub

    Private Sub OnRemoveSelectedMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DeleteFromSelectedTab()
    End Sub

    Private Sub OnRemoveAllMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearAllLists()
    End Sub

End Class
