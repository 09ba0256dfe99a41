' Stand-in for the Word automation server (Word.Application): a plain replacement for a program these
' machines lack; only the members the project calls, under Word's own object-model names. It reads
' the file it is given (.docx/.docm/.dotx/.dotm as Office Open XML, anything else as plain text), and
' writes a document made with Documents.Add to a plain text file once the application is shown.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml.Linq

Namespace Stubs.Word

    <ComVisible(True), ProgId("Word.Application")>
    Public Class Application
        Private _visible As Boolean

        Public Sub New()
            Documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents As Documents

        ''' <summary>
        ''' Always "16.0", whatever is installed, unlike Word, which reports its own version.
        ''' </summary>
        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        ' Showing the application writes out every document made with Documents.Add.
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value Then Documents.WriteReports()
            End Set
        End Property

        ' Closes the open documents; the object stays usable (it is not a separate process).
        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is ever saved, unlike Word, which saves, discards
            ' or prompts according to it before ending.
            Documents.CloseAll()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Documents
        Private ReadOnly _app As Application
        Private ReadOnly _open As New List(Of Document)

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>
        ''' ConfirmConversions and ReadOnly are ignored, and the file is only read, never written
        ''' back. Any extension other than the four Open XML ones is read as plain text, where Word
        ''' would convert the file by its format.
        ''' </summary>
        Public Function Open(FileName As Object, Optional ConfirmConversions As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Document
            Dim doc As New Document(Me, False)
            doc.Read(CStr(FileName))
            _open.Add(doc)
            Return doc
        End Function

        ' A new empty document, for a report.
        Public Function Add() As Document
            Dim doc As New Document(Me, True)
            _open.Add(doc)
            Return doc
        End Function

        Friend ReadOnly Property Shown As Boolean
            Get
                Return _app.Visible
            End Get
        End Property

        Friend Sub Remove(doc As Document)
            _open.Remove(doc)
        End Sub

        Friend Sub CloseAll()
            _open.Clear()
        End Sub

        Friend Sub WriteReports()
            For Each doc In _open
                If doc.IsReport Then doc.WriteReport()
            Next
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Document
        Private Shared ReadOnly W As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        Private Shared ReadOnly MC As XNamespace = "http://schemas.openxmlformats.org/markup-compatibility/2006"

        Private ReadOnly _owner As Documents
        ' Index = Word's story type (1 main text ... 11 first-page footer); Nothing = no such story.
        Friend ReadOnly Stories(11) As Range
        Friend ReadOnly TableList As New List(Of Table)
        Friend ReadOnly IsReport As Boolean
        Private _reportPath As String

        Friend Sub New(owner As Documents, isReport As Boolean)
            _owner = owner
            Me.IsReport = isReport
            Stories(1) = New Range(Me, "")
            StoryRanges = New StoryRanges(Me)
            Tables = New Tables(Me)
        End Sub

        Public ReadOnly Property StoryRanges As StoryRanges
        Public ReadOnly Property Tables As Tables

        Public ReadOnly Property Content As Range
            Get
                Return Stories(1)
            End Get
        End Property

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored here; Word would save, discard or prompt according to it.
            _owner.Remove(Me)
        End Sub

        ' Called when text of a report document changes: once shown, the file follows the document.
        Friend Sub Changed()
            If IsReport AndAlso _owner.Shown Then WriteReport()
        End Sub

        Friend Sub WriteReport()
            Dim lines As New List(Of String)
            If Content.Text <> "" Then lines.AddRange(Content.Text.Split(ChrW(13)))
            For Each table In TableList
                lines.AddRange(table.Lines())
            Next
            ReportFile.Write(_reportPath, "Word", lines)
        End Sub

        Friend Sub Read(fileName As String)
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".docx", ".docm", ".dotx", ".dotm"
                    ReadOpenXml(fileName)
                Case Else
                    Dim text = File.ReadAllText(fileName).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                    Stories(1) = New Range(Me, text)
            End Select
        End Sub

        Private Sub ReadOpenXml(fileName As String)
            Dim pkg As New OpenXmlPackage(fileName)
            Dim main = pkg.MainPart()
            Dim body = pkg.Xml(main).Root.Element(W + "body")

            Dim mainText As New List(Of String), frames As New List(Of String)
            Collect(body, mainText, frames, Nothing)
            SetStory(1, mainText)
            If frames.Count > 0 Then SetStory(5, frames)

            SetStory(2, Notes(pkg.Xml(pkg.TargetOfType(main, "footnotes")), "footnote"))
            SetStory(3, Notes(pkg.Xml(pkg.TargetOfType(main, "endnotes")), "endnote"))
            SetStory(4, Notes(pkg.Xml(pkg.TargetOfType(main, "comments")), "comment"))

            ' Headers and footers: every part that a section refers to, by its w:type.
            Dim parts(11) As List(Of String)
            For Each reference In body.Descendants().Where(Function(e) e.Name = W + "headerReference" OrElse e.Name = W + "footerReference")
                Dim kind = If(CStr(reference.Attribute(W + "type")), "default")
                Dim story = If(reference.Name.LocalName = "headerReference",
                               If(kind = "even", 6, If(kind = "first", 10, 7)),
                               If(kind = "even", 8, If(kind = "first", 11, 9)))
                Dim target = pkg.Target(main, CStr(reference.Attribute(OpenXmlPackage.R + "id")))
                If target Is Nothing OrElse pkg.Xml(target) Is Nothing Then Continue For
                If parts(story) Is Nothing Then parts(story) = New List(Of String)
                If Not parts(story).Contains(target) Then parts(story).Add(target)
            Next
            For story = 6 To 11
                If parts(story) Is Nothing Then Continue For
                Dim paragraphs As New List(Of String)
                For Each target In parts(story)
                    Dim root = pkg.Xml(target).Root
                    Collect(root, paragraphs, paragraphs, Nothing)
                Next
                SetStory(story, paragraphs)
            Next
        End Sub

        Private Sub SetStory(story As Integer, paragraphs As List(Of String))
            If paragraphs IsNot Nothing AndAlso (story = 1 OrElse paragraphs.Count > 0) Then Stories(story) = New Range(Me, String.Join(vbCr, paragraphs))
        End Sub

        ' The paragraphs of the notes (or comments) of a part, leaving out the separator notes.
        Private Shared Function Notes(part As XDocument, elementName As String) As List(Of String)
            If part Is Nothing Then Return Nothing
            Dim paragraphs As New List(Of String)
            For Each note In part.Root.Elements(W + elementName)
                Dim kind = CStr(note.Attribute(W + "type"))
                If kind Is Nothing OrElse kind = "normal" Then Collect(note, paragraphs, paragraphs, Nothing)
            Next
            Return paragraphs
        End Function

        ' Walks the XML in document order. Each w:p adds one paragraph to the story it is in; the
        ' paragraphs of a text box (w:txbxContent) go to the text frames list. mc:Fallback repeats
        ' content already read from mc:Choice and is skipped.
        Private Shared Sub Collect(element As XElement, story As List(Of String), frames As List(Of String), paragraph As StringBuilder)
            For Each child In element.Elements()
                Dim name = child.Name
                If name = MC + "Fallback" OrElse name = W + "pPr" OrElse name = W + "rPr" Then
                    Continue For
                ElseIf name = W + "txbxContent" Then
                    Collect(child, frames, frames, Nothing)
                ElseIf name = W + "p" Then
                    Dim text As New StringBuilder()
                    Dim index = story.Count
                    story.Add(Nothing)
                    Collect(child, story, frames, text)
                    story(index) = text.ToString()
                ElseIf paragraph IsNot Nothing AndAlso name = W + "t" Then
                    paragraph.Append(child.Value)
                ElseIf paragraph IsNot Nothing AndAlso name = W + "tab" Then
                    paragraph.Append(vbTab)
                ElseIf paragraph IsNot Nothing AndAlso (name = W + "br" OrElse name = W + "cr") Then
                    paragraph.Append(If(CStr(child.Attribute(W + "type")) = "page", ChrW(12), ChrW(11)))
                Else
                    Collect(child, story, frames, paragraph)
                End If
            Next
        End Sub
    End Class

    <ComVisible(True)>
    Public Class StoryRanges
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ' Index is Word's story type; like Word, a story the document does not have throws.
        Public Function Item(Index As Integer) As Range
            If Index < 1 OrElse Index > 11 OrElse _doc.Stories(Index) Is Nothing Then
                Throw New COMException("The requested member of the collection does not exist.")
            End If
            Return _doc.Stories(Index)
        End Function
    End Class

    <ComVisible(True)>
    Public Class Range
        Private ReadOnly _doc As Document
        Private _text As String

        Friend Sub New(doc As Document, text As String)
            _doc = doc
            _text = text
        End Sub

        ' Paragraphs are separated by vbCr, as in Word.
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                _doc.Changed()
            End Set
        End Property
    End Class

    <ComVisible(True)>
    Public Class Tables
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ''' <summary>
        ''' Range is ignored, unlike Word, which inserts the table at that range. Here each table is
        ''' kept apart and written after the main text in the report, one tab-separated line per
        ''' row.
        ''' </summary>
        Public Function Add(Range As Object, NumRows As Integer, NumColumns As Integer) As Table
            Dim table As New Table(_doc, NumRows, NumColumns)
            _doc.TableList.Add(table)
            _doc.Changed()
            Return table
        End Function
    End Class

    <ComVisible(True)>
    Public Class Table
        Private ReadOnly _cells As Cell(,)

        Friend Sub New(doc As Document, rows As Integer, columns As Integer)
            ReDim _cells(rows - 1, columns - 1)
            For r = 0 To rows - 1
                For c = 0 To columns - 1
                    _cells(r, c) = New Cell(New Range(doc, ""))
                Next
            Next
        End Sub

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return _cells(Row - 1, Column - 1)
        End Function

        ' One tab-separated line per row.
        Friend Iterator Function Lines() As IEnumerable(Of String)
            For r = 0 To _cells.GetLength(0) - 1
                Dim values As New List(Of String)
                For c = 0 To _cells.GetLength(1) - 1
                    values.Add(_cells(r, c).Range.Text.Replace(vbCr, " ").Replace(vbLf, " "))
                Next
                Yield String.Join(vbTab, values)
            Next
        End Function
    End Class

    <ComVisible(True)>
    Public Class Cell
        Friend Sub New(range As Range)
            Me.Range = range
        End Sub

        Public ReadOnly Property Range As Range
    End Class

End Namespace
