' Stand-in for the PowerPoint automation server (PowerPoint.Application): a plain replacement for a
' program these machines lack; only the members the project calls, under PowerPoint's own
' object-model names. It reads the .pptx-type zip file it is given: the slides in presentation.xml
' order, the first slide master, the notes master and the handout master.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Stubs.PowerPoint

    <ComVisible(True), ProgId("PowerPoint.Application")>
    Public Class Application
        Public ReadOnly Property Presentations As New Presentations()

        ' The object stays usable after Quit (it is not a separate process).
        Public Sub Quit()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Presentations
        ' The project calls it as CallByName(presentations, "Open", CallType.Get, file, -1, 0, 0).
        Public Function Open(FileName As Object, Optional [ReadOnly] As Object = Nothing, Optional Untitled As Object = Nothing, Optional WithWindow As Object = Nothing) As Presentation
            Return New Presentation(CStr(FileName))
        End Function
    End Class

    <ComVisible(True)>
    Public Class Presentation
        Private Shared ReadOnly P As XNamespace = "http://schemas.openxmlformats.org/presentationml/2006/main"

        Private ReadOnly _slides As New Slides()
        Private ReadOnly _slideMaster, _notesMaster, _handoutMaster As Slide

        Friend Sub New(fileName As String)
            Dim pkg As New OpenXmlPackage(fileName)
            Dim main = pkg.MainPart()
            Dim root = pkg.Xml(main).Root
            For Each id In root.Elements(P + "sldIdLst").Elements(P + "sldId")
                _slides.List.Add(ReadPart(pkg, main, id))
            Next
            _slideMaster = ReadPart(pkg, main, root.Elements(P + "sldMasterIdLst").Elements(P + "sldMasterId").FirstOrDefault())
            _notesMaster = ReadPart(pkg, main, root.Elements(P + "notesMasterIdLst").Elements(P + "notesMasterId").FirstOrDefault())
            _handoutMaster = ReadPart(pkg, main, root.Elements(P + "handoutMasterIdLst").Elements(P + "handoutMasterId").FirstOrDefault())
        End Sub

        ' The slide or master that an id element of presentation.xml points at; Nothing when absent.
        Private Shared Function ReadPart(pkg As OpenXmlPackage, main As String, id As XElement) As Slide
            If id Is Nothing Then Return Nothing
            Dim part = pkg.Xml(pkg.Target(main, CStr(id.Attribute(OpenXmlPackage.R + "id"))))
            If part Is Nothing Then Return Nothing
            Return New Slide(part.Root.Element(P + "cSld").Element(P + "spTree"))
        End Function

        ' The slides; with an index, that slide.
        Public ReadOnly Property Slides(Optional Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return _slides
                Return _slides.Item(Index)
            End Get
        End Property

        Public ReadOnly Property SlideMaster As Slide
            Get
                Return Present(_slideMaster, "slide master")
            End Get
        End Property

        Public ReadOnly Property NotesMaster As Slide
            Get
                Return Present(_notesMaster, "notes master")
            End Get
        End Property

        Public ReadOnly Property HandoutMaster As Slide
            Get
                Return Present(_handoutMaster, "handout master")
            End Get
        End Property

        ' Title masters belong to the old binary format only.
        Public ReadOnly Property HasTitleMaster As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property TitleMaster As Slide
            Get
                Return Present(Nothing, "title master")
            End Get
        End Property

        Public Sub Close()
        End Sub

        Private Shared Function Present(master As Slide, what As String) As Slide
            If master Is Nothing Then Throw New COMException("This presentation has no " & what & ".")
            Return master
        End Function
    End Class

    <ComVisible(True)>
    Public Class Slides
        Friend ReadOnly List As New List(Of Slide)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Slide
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ' A slide, or a master: both only offer their shapes here.
    <ComVisible(True)>
    Public Class Slide
        Private ReadOnly _shapes As New Shapes()

        Friend Sub New(tree As XElement)
            If tree Is Nothing Then Return
            For Each element In tree.Elements()
                Select Case element.Name.LocalName
                    Case "nvGrpSpPr", "grpSpPr", "extLst"
                    Case Else
                        _shapes.List.Add(New Shape(element))
                End Select
            Next
        End Sub

        ' The shapes; with an index, that shape.
        Public ReadOnly Property Shapes(Optional Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return _shapes
                Return _shapes.List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Shapes
        Friend ReadOnly List As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Shape
        Private Shared ReadOnly P As XNamespace = "http://schemas.openxmlformats.org/presentationml/2006/main"
        Private Shared ReadOnly A As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/main"
        Private ReadOnly _textFrame As TextFrame
        Private ReadOnly _table As Table

        ' From a child of spTree: p:sp (placeholder 14, text box 17, other 1), a table frame (19),
        ' anything else (1, without a text frame).
        Friend Sub New(element As XElement)
            Type = 1
            If element.Name = P + "sp" Then
                Dim nv = element.Element(P + "nvSpPr")
                If nv IsNot Nothing AndAlso nv.Element(P + "nvPr") IsNot Nothing AndAlso nv.Element(P + "nvPr").Element(P + "ph") IsNot Nothing Then
                    Type = 14
                ElseIf nv IsNot Nothing AndAlso nv.Element(P + "cNvSpPr") IsNot Nothing AndAlso CStr(nv.Element(P + "cNvSpPr").Attribute("txBox")) = "1" Then
                    Type = 17
                End If
                Dim body = element.Element(P + "txBody")
                If body IsNot Nothing Then _textFrame = New TextFrame(Paragraphs(body))
            ElseIf element.Name = P + "graphicFrame" AndAlso element.Descendants(A + "tbl").Any() Then
                Type = 19
                _table = New Table(element.Descendants(A + "tbl").First())
            End If
        End Sub

        ' A table cell's shape, holding the cell's text.
        Friend Sub New(text As String)
            Type = 1
            _textFrame = New TextFrame(text)
        End Sub

        ' Paragraphs separated by vbCr, line breaks as Chr(11), as PowerPoint gives them.
        Friend Shared Function Paragraphs(body As XElement) As String
            Return String.Join(vbCr, body.Elements(A + "p").Select(
                Function(p) String.Concat(p.Descendants().Where(Function(e) e.Name = A + "t" OrElse e.Name = A + "br").Select(Function(e) If(e.Name = A + "br", ChrW(11).ToString(), e.Value)))))
        End Function

        Public ReadOnly Property Type As Integer

        Public ReadOnly Property HasTextFrame As Boolean
            Get
                Return _textFrame IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                If _textFrame Is Nothing Then Throw New COMException("This shape has no text frame.")
                Return _textFrame
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                If _table Is Nothing Then Throw New COMException("This shape has no table.")
                Return _table
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class TextFrame
        Friend Sub New(text As String)
            TextRange = New TextRange(text, text.Length)
        End Sub

        Public ReadOnly Property TextRange As TextRange

        Public ReadOnly Property HasText As Boolean
            Get
                Return TextRange.Text.Length > 0
            End Get
        End Property
    End Class

    ' Text with a Count: the number of characters, or of words for the range that Words gives.
    <ComVisible(True)>
    Public Class TextRange
        Friend Sub New(text As String, count As Integer)
            Me.Text = text
            Me.Count = count
        End Sub

        Public ReadOnly Property Text As String
        Public ReadOnly Property Count As Integer

        ' Words are the runs of text between white space (spaces, tabs, paragraph and line breaks).
        Public Function Words() As TextRange
            Return New TextRange(Text, Text.Split(CType(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries).Length)
        End Function

        Public Function Characters() As TextRange
            Return New TextRange(Text, Text.Length)
        End Function
    End Class

    <ComVisible(True)>
    Public Class Table
        Private Shared ReadOnly A As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/main"
        Private ReadOnly _cells As New List(Of List(Of Cell))

        Friend Sub New(table As XElement)
            For Each row In table.Elements(A + "tr")
                _cells.Add(row.Elements(A + "tc").Select(
                    Function(tc) New Cell(If(tc.Element(A + "txBody") Is Nothing, "", Shape.Paragraphs(tc.Element(A + "txBody"))))).ToList())
            Next
            Rows = New Counted(_cells.Count)
            Columns = New Counted(table.Elements(A + "tblGrid").Elements(A + "gridCol").Count())
        End Sub

        Public ReadOnly Property Rows As Counted
        Public ReadOnly Property Columns As Counted

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return _cells(Row - 1)(Column - 1)
        End Function
    End Class

    <ComVisible(True)>
    Public Class Cell
        Friend Sub New(text As String)
            Shape = New Shape(text)
        End Sub

        Public ReadOnly Property Shape As Shape
    End Class

    ' The rows or the columns of a table: the project reads only their Count.
    <ComVisible(True)>
    Public Class Counted
        Friend Sub New(count As Integer)
            Me.Count = count
        End Sub

        Public ReadOnly Property Count As Integer
    End Class

End Namespace
