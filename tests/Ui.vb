Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports App.Views

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Helpers of the tests: the main window as the program builds it, its private steps, its message
' boxes answered, and small documents made on the spot.
Module Ui
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Private ReadOnly forms As New List(Of Form)

    ' A new main window, shown (under Xvfb) so that its workers can Invoke onto it.
    Function NewForm() As MainForm
        Dim f As New MainForm()
        forms.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' Disposes the windows of a test here, not in a finalizer, where Mono's tool strips fail.
    Sub DisposeForms()
        For Each f In forms.Concat(Application.OpenForms.OfType(Of Form)()).ToArray()
            f.Dispose()
        Next
        forms.Clear()
    End Sub

    Function Part(f As Object, name As String) As Object
        Dim p = f.GetType().GetProperty(name, Any)
        If p IsNot Nothing Then Return p.GetValue(f)
        Return f.GetType().GetField(name, Any).GetValue(f)
    End Function

    Sub SetPart(f As Object, name As String, value As Object)
        f.GetType().GetField(name, Any).SetValue(f, value)
    End Sub

    Function Run(f As Object, name As String, ParamArray args() As Object) As Object
        Try
            Return f.GetType().GetMethod(name, Any).Invoke(f, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ' Runs a step and answers every message box that it shows; gives back the boxes' texts.
    Function Boxes(answer As DialogResult, stepToRun As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each box As Form In Application.OpenForms.OfType(Of Form)().ToArray()
                                   If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible AndAlso box.DialogResult = DialogResult.None Then
                                       texts.Add(CStr(box.GetType().GetField("msgbox_text", Any).GetValue(box)))
                                       box.DialogResult = answer
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            stepToRun()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texts
    End Function

    ' Lists files as Add Files does once the dialog has returned them.
    Sub Add(f As MainForm, ParamArray paths() As String)
        SetPart(f, "_selectedFiles", paths)
        Run(f, "LoadFiles")
    End Sub

    ' Counts every listed file (Start Counting) and closes the summary; fails on any message box.
    Sub Count(f As MainForm)
        Assert.Empty(Boxes(DialogResult.OK, Sub() f.btnStartCounting.PerformClick()))
        Assert.True(f.grpStatsPopup.Visible)
        f.btnCloseStats1.PerformClick()
    End Sub

    ' Opens a panel with its button, then presses a button on it.
    Sub ShowAndClick(opener As Button, button As Button)
        opener.PerformClick()
        button.PerformClick()
    End Sub

    ' What a stand-in printed as its report file while the step ran, read back.
    Function Report(stepToRun As Action) As String
        Dim out As New StringWriter()
        Dim before = Console.Out
        Console.SetOut(out)
        Try
            Assert.Empty(Boxes(DialogResult.OK, stepToRun))
        Finally
            Console.SetOut(before)
        End Try
        Return File.ReadAllText(out.ToString().Split(New String() {"report written to "}, StringSplitOptions.None)(1).Trim())
    End Function

    Function Row(list As ListView, path As String) As String()
        Return list.Items(path).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "wc-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Function TextFile(dir As String, name As String, text As String) As String
        Dim p = Path.Combine(dir, name)
        File.WriteAllText(p, text)
        Return p
    End Function

    Private Const W As String = "xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"""

    Private Function Paragraphs(text As String) As String
        Return String.Concat(text.Split(CChar(vbLf)).Select(Function(p) "<w:p><w:r><w:t xml:space=""preserve"">" & p & "</w:t></w:r></w:p>"))
    End Function

    Private Function Rels(ParamArray items() As String) As String
        Dim s = "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">"
        For i = 0 To items.Length - 1 Step 3
            s &= "<Relationship Id=""" & items(i) & """ Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/" & items(i + 1) & """ Target=""" & items(i + 2) & """/>"
        Next
        Return s & "</Relationships>"
    End Function

    ' A Word document: paragraphs split on vbLf, with an optional primary header and one footnote.
    Function Docx(dir As String, name As String, body As String, Optional header As String = Nothing, Optional footnote As String = Nothing) As String
        Dim parts As New Dictionary(Of String, String) From {
            {"_rels/.rels", Rels("rId1", "officeDocument", "word/document.xml")},
            {"word/_rels/document.xml.rels", Rels("rId2", "header", "header1.xml", "rId3", "footnotes", "footnotes.xml")},
            {"word/document.xml", "<w:document " & W & "><w:body>" & Paragraphs(body) &
                If(header Is Nothing, "", "<w:sectPr><w:headerReference w:type=""default"" r:id=""rId2""/></w:sectPr>") & "</w:body></w:document>"}}
        If header IsNot Nothing Then parts.Add("word/header1.xml", "<w:hdr " & W & ">" & Paragraphs(header) & "</w:hdr>")
        If footnote IsNot Nothing Then parts.Add("word/footnotes.xml", "<w:footnotes " & W & "><w:footnote w:id=""1"">" & Paragraphs(footnote) & "</w:footnote></w:footnotes>")
        Return Zip(Path.Combine(dir, name), parts)
    End Function

    ' An Excel workbook: each text in its own row of column A of sheet One, and of a hidden sheet Two.
    Function Xlsx(dir As String, name As String, cells As String(), hidden As String()) As String
        Const X As String = "xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"""
        Dim sheet = Function(texts As String()) "<worksheet " & X & "><sheetData>" & String.Concat(texts.Select(Function(t, i) "<row r=""" & (i + 1) & """><c r=""A" & (i + 1) & """ t=""inlineStr""><is><t>" & t & "</t></is></c></row>")) & "</sheetData></worksheet>"
        Return Zip(Path.Combine(dir, name), New Dictionary(Of String, String) From {
            {"_rels/.rels", Rels("rId1", "officeDocument", "xl/workbook.xml")},
            {"xl/_rels/workbook.xml.rels", Rels("rId1", "worksheet", "worksheets/sheet1.xml", "rId2", "worksheet", "worksheets/sheet2.xml")},
            {"xl/workbook.xml", "<workbook " & X & "><sheets><sheet name=""One"" sheetId=""1"" r:id=""rId1""/><sheet name=""Two"" sheetId=""2"" state=""hidden"" r:id=""rId2""/></sheets></workbook>"},
            {"xl/worksheets/sheet1.xml", sheet(cells)},
            {"xl/worksheets/sheet2.xml", sheet(hidden)}})
    End Function

    ' A PowerPoint presentation with one slide holding one text box, and a slide master with another.
    Function Pptx(dir As String, name As String, slideText As String, masterText As String) As String
        Const P As String = "xmlns:p=""http://schemas.openxmlformats.org/presentationml/2006/main"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"""
        Dim tree = Function(t As String) "<p:cSld><p:spTree><p:sp><p:nvSpPr><p:cNvPr id=""2"" name=""s""/><p:cNvSpPr txBox=""1""/><p:nvPr/></p:nvSpPr><p:spPr/><p:txBody><a:bodyPr/><a:p><a:r><a:t>" & t & "</a:t></a:r></a:p></p:txBody></p:sp></p:spTree></p:cSld>"
        Return Zip(Path.Combine(dir, name), New Dictionary(Of String, String) From {
            {"_rels/.rels", Rels("rId1", "officeDocument", "ppt/presentation.xml")},
            {"ppt/_rels/presentation.xml.rels", Rels("rId1", "slideMaster", "slideMasters/slideMaster1.xml", "rId2", "slide", "slides/slide1.xml")},
            {"ppt/presentation.xml", "<p:presentation " & P & "><p:sldMasterIdLst><p:sldMasterId r:id=""rId1""/></p:sldMasterIdLst><p:sldIdLst><p:sldId id=""256"" r:id=""rId2""/></p:sldIdLst></p:presentation>"},
            {"ppt/slides/slide1.xml", "<p:sld " & P & ">" & tree(slideText) & "</p:sld>"},
            {"ppt/slideMasters/slideMaster1.xml", "<p:sldMaster " & P & ">" & tree(masterText) & "</p:sldMaster>"}})
    End Function

    ' A PDF with one line of text a page.
    Function Pdf(dir As String, name As String, ParamArray pages() As String) As String
        Dim builder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
        Dim font = builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica)
        For Each pageText In pages
            builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText(pageText, 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
        Next
        Dim p = Path.Combine(dir, name)
        File.WriteAllBytes(p, builder.Build())
        Return p
    End Function

    Function Zip(p As String, parts As Dictionary(Of String, String)) As String
        Using fs = File.Create(p), z As New ZipArchive(fs, ZipArchiveMode.Create)
            For Each kv In parts
                Using w As New StreamWriter(z.CreateEntry(kv.Key).Open())
                    w.Write(kv.Value)
                End Using
            Next
        End Using
        Return p
    End Function
End Module
