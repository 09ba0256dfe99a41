' Counts words and characters in the file named by _currentFile through late-bound automation
' calls, and adds the results to the running totals. CountPowerPointFile opens the file in a
' reused automation object, hands each item of one indexed collection to AddSlideCounts and, when
' chkOtherSlides is checked, up to four more objects. AddSlideCounts only adds to CountedWords,
' CountedChars and CountedCharsSp, so the counters are reset first and totalled only after every
' item has been counted. Any failure is written to sub-item 4 of the file's row, sets _hasError,
' and still closes the opened document.
Partial Public Class MainForm
    Inherits Form


    Private Sub CountPowerPointFile()
        Dim document = Nothing

        ' AddSlideCounts only adds to the counters with +=, so they are cleared here; otherwise
        ' the previous file's counts would carry into this one.
        ResetFileCounts()

        Try
            ' The automation object is created only when the field is Nothing, then kept and
            ' reused for later files.
            If _powerPointApp Is Nothing Then _powerPointApp = CreateObject(Automation.StringTable.GetString890(), Automation.StringTable.GetString37())
            ' Opens _currentFile through a collection property of the automation object and keeps
            ' the result for counting and closing.
            document = CallByName(CallByName(_powerPointApp, Automation.StringTable.GetString891(), CallType.Get), Automation.StringTable.GetString824(), CallType.Get, _currentFile, -1, 0, 0)
            ' The upper bound is read once when the loop starts, and indexes run from 1 up to that
            ' count.
            For i As Integer = 1 To CInt(CallByName(CallByName(document, Automation.StringTable.GetString892(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get))
                Try
                    ' Each item has its own Try, so one item that fails is skipped and the loop
                    ' goes on with the next.
                    AddSlideCounts(CallByName(document, Automation.StringTable.GetString892(), CallType.Get, i))
                Catch ex As Exception

                End Try
            Next
            ' Every extra object has its own Try, so a failure on one does not stop the others or
            ' fail the whole file.
            If chkOtherSlides.Checked Then
                Try
                    AddSlideCounts(CallByName(document, Automation.StringTable.GetString893(), CallType.Get))
                Catch ex As Exception

                End Try
                Try
                    AddSlideCounts(CallByName(document, Automation.StringTable.GetString894(), CallType.Get))
                Catch ex As Exception

                End Try
                Try
                    AddSlideCounts(CallByName(document, Automation.StringTable.GetString895(), CallType.Get))
                Catch ex As Exception

                End Try
                Try
                    ' The second object is counted only when the first property returns a true
                    ' value.
                    If CallByName(document, Automation.StringTable.GetString896(), CallType.Get) Then AddSlideCounts(CallByName(document, Automation.StringTable.GetString897(), CallType.Get))
                Catch ex As Exception

                End Try
            End If

            ' Runs only after all counting has finished and before the counts are added to the
            ' totals.
            ComputeLinesAndPages()
            AddCountsToTotals(Automation.StringTable.GetString756())

            ' On success the document is closed, and the reference is dropped before the method
            ' returns.
            CallByName(document, Automation.StringTable.GetString79(), CallType.Method)
            document = Nothing

        Catch ex As Exception
            ' Needs _currentItem to be the current file's row. Sub-item 4 receives the message,
            ' and _hasError marks the failure.
            SetCellValue(lstFiles, _currentItem.SubItems(4), ex.Message)
            Me._hasError = True
            ' A presentation that was opened is closed here too, so it does not stay open in the
            ' reused automation object.
            Try
                If document IsNot Nothing Then CallByName(document, Automation.StringTable.GetString79(), CallType.Method)
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Walks the elements of one collection on item by index and adds text counts from two kinds of
    ''' element: grids walked cell by cell, and elements that pass two nested flag checks.
    ''' </summary>
    Private Sub AddSlideCounts(ByRef item)
        ' A failing call skips only that statement, so one bad element or cell does not stop the
        ' rest.
        On Error Resume Next
        Dim itemCount, itemIndex, innerIndex, outerIndex As Integer
        itemCount = CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
        For itemIndex = 1 To itemCount
            ' Only elements whose property equals 19 are walked as a grid, with rows from one
            ' count and columns from another.
            If CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString853(), CallType.Get) = 19 Then
                For outerIndex = 1 To CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString898(), CallType.Get), Automation.StringTable.GetString899(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                    ' This bound is read again at the start of each outer pass, and each cell is
                    ' fetched by (outerIndex, innerIndex).
                    For innerIndex = 1 To CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString898(), CallType.Get), Automation.StringTable.GetString900(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                        Dim cell = CallByName(CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString898(), CallType.Get), Automation.StringTable.GetString901(), CallType.Get, outerIndex, innerIndex), Automation.StringTable.GetString840(), CallType.Get), Automation.StringTable.GetString849(), CallType.Get)
                        CountedWords += CallByName(CallByName(CallByName(cell, Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString155(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                        ' The character count is the text's length after one string has been
                        ' replaced, while CountedCharsSp comes from counting a separate
                        ' collection.
                        CountedChars += Len(Replace(CallByName(CallByName(cell, Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString855(), CallType.Get), Automation.StringTable.GetString856(), Automation.StringTable.GetString37()))
                        CountedCharsSp += CallByName(CallByName(CallByName(cell, Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString182(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                        cell = Nothing
                    Next
                Next
            End If
            ' This check runs for every element, including those already walked as grids, so an
            ' element that passes both checks is counted twice.
            If CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString902(), CallType.Get) Then
                If CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString849(), CallType.Get), Automation.StringTable.GetString850(), CallType.Get) Then
                    CountedWords += CallByName(CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString849(), CallType.Get), Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString155(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                    CountedChars += Len(Replace(CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString849(), CallType.Get), Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString855(), CallType.Get), Automation.StringTable.GetString856(), Automation.StringTable.GetString37()))
                    CountedCharsSp += CallByName(CallByName(CallByName(CallByName(CallByName(item, Automation.StringTable.GetString848(), CallType.Get, itemIndex), Automation.StringTable.GetString849(), CallType.Get), Automation.StringTable.GetString851(), CallType.Get), Automation.StringTable.GetString182(), CallType.Get), Automation.StringTable.GetString821(), CallType.Get)
                End If
            End If
        Next
    End Sub

End Class
