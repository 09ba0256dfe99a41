' Stand-in for the Excel automation server (Excel.Application): a plain replacement for a program these
' machines lack; only the members the project calls, under Excel's own object-model names. It reads
' the workbook it is given (.xlsx-type zip files; .csv/.txt/.tsv as one sheet of separated cells),
' evaluates just the three SUMPRODUCT formulas that the project builds (no served package evaluates
' them under Mono: ClosedXML 0.105.1 and 0.95.4 both fail on LEN over a range), and writes a workbook
' made with Workbooks.Add to a plain text file once the application is shown.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Namespace Stubs.Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private _visible As Boolean

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>
        ''' IgnoreRemoteRequests and DisplayAlerts are only stored here and nothing reads them, so
        ''' setting them changes no behaviour. In Excel they decide whether requests from other
        ''' programs reach this instance and whether prompts and alert dialogs appear.
        ''' </summary>
        Public Property IgnoreRemoteRequests As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As Workbooks

        ' Showing the application writes out every workbook made with Workbooks.Add.
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value Then Workbooks.WriteReports()
            End Set
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        ' Nothing while no workbook is open.
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return If(ActiveWorkbook Is Nothing, Nothing, ActiveWorkbook.Window)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return If(ActiveWorkbook Is Nothing, Nothing, ActiveWorkbook.ActiveSheet)
            End Get
        End Property

        ' Sheets of the active workbook; with an index, that sheet.
        Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
            Get
                If ActiveWorkbook Is Nothing Then Throw New COMException("No workbook is open.")
                If Index Is Nothing Then Return ActiveWorkbook.Sheets
                Return ActiveWorkbook.Sheets.Item(Index)
            End Get
        End Property

        ' Closes the open workbooks; the object stays usable (it is not a separate process).
        Public Sub Quit()
            Workbooks.CloseAll()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Workbooks
        Private ReadOnly _app As Application
        Private ReadOnly _open As New List(Of Workbook)
        Friend Active As Workbook

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ' Called with named arguments Filename, Password, ReadOnly.
        Public Function Open(Filename As Object, Optional Password As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim book As New Workbook(Me, False)
            book.Read(CStr(Filename))
            _open.Add(book)
            Active = book
            Return book
        End Function

        ' A new workbook with one empty sheet, for a report.
        Public Function Add() As Workbook
            Dim book As New Workbook(Me, True)
            ' The new workbook always gets exactly one sheet here, whereas Excel gives it as many
            ' sheets as its SheetsInNewWorkbook setting names.
            book.Sheets.List.Add(New Worksheet(book, "Sheet1"))
            book.ActiveSheet = book.Sheets.List(0)
            _open.Add(book)
            Active = book
            Return book
        End Function

        Friend ReadOnly Property Shown As Boolean
            Get
                Return _app.Visible
            End Get
        End Property

        Friend Sub CloseAll()
            _open.Clear()
            Active = Nothing
        End Sub

        Friend Sub WriteReports()
            For Each book In _open
                If book.IsReport Then book.WriteReport()
            Next
        End Sub
    End Class

    ' The window of a workbook; the project only checks that there is one.
    <ComVisible(True)>
    Public Class Window
    End Class

    <ComVisible(True)>
    Public Class Workbook
        Private Shared ReadOnly X As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Private Shared ReadOnly XDR As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing"
        Private Shared ReadOnly A As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/main"

        Private ReadOnly _owner As Workbooks
        Friend ReadOnly IsReport As Boolean
        Friend ReadOnly Window As New Window()
        Private _reportPath As String

        Friend Sub New(owner As Workbooks, isReport As Boolean)
            _owner = owner
            Me.IsReport = isReport
        End Sub

        Public ReadOnly Property Sheets As New Sheets()
        Public Property ActiveSheet As Worksheet

        Friend Sub Changed()
            If IsReport AndAlso _owner.Shown Then WriteReport()
        End Sub

        ' Each sheet as tab-separated lines, from A1 to the last used cell.
        Friend Sub WriteReport()
            Dim lines As New List(Of String)
            For Each sheet In Sheets.List
                lines.AddRange(sheet.Lines())
            Next
            ReportFile.Write(_reportPath, "Excel", lines)
        End Sub

        Friend Sub Read(fileName As String)
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".csv", ".txt", ".tsv", ".prn"
                    ReadText(fileName)
                Case Else
                    ReadOpenXml(fileName)
            End Select
            If Sheets.List.Count = 0 Then Throw New InvalidDataException("The workbook has no sheets.")
            ActiveSheet = Sheets.List(0)
        End Sub

        ''' <summary>
        ''' Every cell read from a text file is kept as its text here, while Excel, opening a .csv,
        ''' turns numbers and dates into typed values.
        ''' </summary>
        Private Sub ReadText(fileName As String)
            Dim sheet As New Worksheet(Me, Path.GetFileNameWithoutExtension(fileName))
            Dim lines = File.ReadAllLines(fileName)
            For row = 1 To lines.Length
                Dim fields = SplitLine(lines(row - 1))
                For column = 1 To fields.Count
                    If fields(column - 1) <> "" Then sheet.SetCell(row, column, fields(column - 1))
                Next
            Next
            Sheets.List.Add(sheet)
        End Sub

        ' Tab-separated when the line has a tab, else comma-separated with "quoted" fields.
        Private Shared Function SplitLine(line As String) As List(Of String)
            Dim separator = If(line.Contains(vbTab), ControlChars.Tab, ","c)
            Dim fields As New List(Of String)
            Dim field As New StringBuilder()
            Dim quoted = False
            For i = 0 To line.Length - 1
                Dim ch = line(i)
                If quoted Then
                    If ch = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        field.Append(ch)
                        i += 1
                    ElseIf ch = """"c Then
                        quoted = False
                    Else
                        field.Append(ch)
                    End If
                ElseIf ch = """"c AndAlso field.Length = 0 AndAlso separator = ","c Then
                    quoted = True
                ElseIf ch = separator Then
                    fields.Add(field.ToString())
                    field.Clear()
                Else
                    field.Append(ch)
                End If
            Next
            fields.Add(field.ToString())
            Return fields
        End Function

        Private Sub ReadOpenXml(fileName As String)
            Dim pkg As New OpenXmlPackage(fileName)
            Dim main = pkg.MainPart()

            Dim strings As New List(Of String)
            Dim sst = pkg.Xml(pkg.TargetOfType(main, "sharedStrings"))
            If sst IsNot Nothing Then
                For Each si In sst.Root.Elements(X + "si")
                    strings.Add(RichText(si))
                Next
            End If

            For Each entry In pkg.Xml(main).Root.Element(X + "sheets").Elements(X + "sheet")
                Dim sheet As New Worksheet(Me, CStr(entry.Attribute("name")))
                sheet.Hidden = If(CStr(entry.Attribute("state")), "visible") <> "visible"
                Dim part = pkg.Target(main, CStr(entry.Attribute(OpenXmlPackage.R + "id")))
                Dim xml = pkg.Xml(part)
                If xml IsNot Nothing Then
                    ReadCells(sheet, xml, strings)
                    ReadShapes(sheet, pkg.Xml(pkg.TargetOfType(part, "drawing")))
                End If
                Sheets.List.Add(sheet)
            Next
        End Sub

        ' Text of a shared or inline string: its runs, without the phonetic (rPh) runs.
        Private Shared Function RichText(element As XElement) As String
            Return String.Concat(element.Descendants(X + "t").Where(Function(t) t.Parent.Name <> X + "rPh").Select(Function(t) t.Value))
        End Function

        Private Shared Sub ReadCells(sheet As Worksheet, xml As XDocument, strings As List(Of String))
            Dim data = xml.Root.Element(X + "sheetData")
            If data Is Nothing Then Return
            Dim row = 0
            For Each rowElement In data.Elements(X + "row")
                row = If(rowElement.Attribute("r") Is Nothing, row + 1, CInt(rowElement.Attribute("r")))
                Dim column = 0
                For Each c In rowElement.Elements(X + "c")
                    Dim reference = CStr(c.Attribute("r"))
                    column = If(reference Is Nothing, column + 1, Worksheet.ColumnNumber(reference))
                    Dim kind = If(CStr(c.Attribute("t")), "n")
                    Dim v = c.Element(X + "v")
                    Dim value As Object = Nothing
                    If kind = "inlineStr" Then
                        If c.Element(X + "is") IsNot Nothing Then value = RichText(c.Element(X + "is"))
                    ElseIf v IsNot Nothing Then
                        Select Case kind
                            Case "s" : value = strings(CInt(v.Value))
                            Case "b" : value = If(v.Value = "1", "TRUE", "FALSE")
                            Case "e" : value = New CellError(v.Value)
                            Case Else : value = v.Value
                        End Select
                    End If
                    If value IsNot Nothing Then sheet.SetCell(row, column, value)
                Next
            Next
        End Sub

        ' The shapes of the sheet's drawing: text boxes are type 17, other shapes type 1.
        Private Shared Sub ReadShapes(sheet As Worksheet, drawing As XDocument)
            If drawing Is Nothing Then Return
            For Each anchor In drawing.Root.Elements()
                ' Only xdr:sp elements directly under an anchor become shapes here. Pictures,
                ' charts, connectors and group shapes, which Excel lists in Shapes, are absent,
                ' and so are shapes nested inside groups.
                For Each sp In anchor.Elements(XDR + "sp")
                    Dim nv = sp.Element(XDR + "nvSpPr")
                    Dim isTextBox = nv IsNot Nothing AndAlso nv.Element(XDR + "cNvSpPr") IsNot Nothing AndAlso CStr(nv.Element(XDR + "cNvSpPr").Attribute("txBox")) = "1"
                    Dim text = ""
                    Dim body = sp.Element(XDR + "txBody")
                    If body IsNot Nothing Then
                        text = String.Join(vbLf, body.Elements(A + "p").Select(
                            Function(p) String.Concat(p.Descendants().Where(Function(e) e.Name = A + "t" OrElse e.Name = A + "br").Select(Function(e) If(e.Name = A + "br", vbLf, e.Value)))))
                    End If
                    sheet.Shapes.List.Add(New Shape(If(isTextBox, 17, 1), text))
                Next
            Next
        End Sub
    End Class

    ' An error value stored in a cell (#N/A, #DIV/0! ...).
    Friend Class CellError
        Public ReadOnly Text As String

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        ' The value Excel hands to automation for the error: 0x800A0000 + the xlErr number.
        Public Function Code() As Integer
            Dim number = 2015
            Select Case Text
                Case "#NULL!" : number = 2000
                Case "#DIV/0!" : number = 2007
                Case "#VALUE!" : number = 2015
                Case "#REF!" : number = 2023
                Case "#NAME?" : number = 2029
                Case "#NUM!" : number = 2036
                Case "#N/A" : number = 2042
            End Select
            Return -2146828288 + number
        End Function
    End Class

    <ComVisible(True)>
    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' By 1-based number or by name.
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    For Each sheet In List
                        If String.Equals(sheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return sheet
                    Next
                    Throw New COMException("No sheet named " & CStr(Index) & ".")
                End If
                Dim number = CInt(Index)
                If number < 1 OrElse number > List.Count Then Throw New COMException("Sheet " & number & " does not exist.")
                Return List(number - 1)
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Worksheet
        Private ReadOnly _book As Workbook
        ' Key = (row, column); value = the cell's text, or a CellError.
        Friend ReadOnly _cells As New Dictionary(Of Tuple(Of Integer, Integer), Object)

        Friend Sub New(book As Workbook, name As String)
            _book = book
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Shapes As New Shapes()
        Friend Hidden As Boolean

        ' Like Excel, a hidden sheet cannot be activated.
        Public Sub Activate()
            If Hidden Then Throw New COMException("Sheet " & Name & " is hidden and cannot be activated.")
            _book.ActiveSheet = Me
        End Sub

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, 1048576, 16384)
            End Get
        End Property

        ' From the first to the last row and column that hold a value ($A$1 when the sheet is empty).
        Public ReadOnly Property UsedRange As Range
            Get
                ' Only cells that hold a value count here, while Excel's UsedRange also takes in
                ' cells that are merely formatted.
                If _cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, _cells.Keys.Min(Function(k) k.Item1), _cells.Keys.Min(Function(k) k.Item2),
                                 _cells.Keys.Max(Function(k) k.Item1), _cells.Keys.Max(Function(k) k.Item2))
            End Get
        End Property

        ' Only the three SUMPRODUCT forms the project builds, each over one range address:
        '   words:                   SUMPRODUCT(LEN(TRIM(r))-LEN(SUBSTITUTE(TRIM(r)," ",""))+(LEN(TRIM(r))>0))
        '   characters, no spaces:   SUMPRODUCT(LEN(SUBSTITUTE(r," ","")))
        '   characters with spaces:  SUMPRODUCT(LEN(r))
        ' A cell holding an error value gives that error, as in Excel.
        Public Function Evaluate(Name As Object) As Object
            Dim formula = CStr(Name).Trim().TrimStart("="c)
            Dim address = Regex.Match(formula, "\$?[A-Za-z]{1,3}\$?\d+(:\$?[A-Za-z]{1,3}\$?\d+)?").Value
            Dim q = """"
            Dim words = "SUMPRODUCT(LEN(TRIM(" & address & "))-LEN(SUBSTITUTE(TRIM(" & address & ")," & q & " " & q & "," & q & q & "))+(LEN(TRIM(" & address & "))>0))"
            Dim noSpaces = "SUMPRODUCT(LEN(SUBSTITUTE(" & address & "," & q & " " & q & "," & q & q & ")))"
            Dim withSpaces = "SUMPRODUCT(LEN(" & address & "))"
            Dim form As Integer
            If address = "" Then
                form = 0
            ElseIf String.Equals(formula, words, StringComparison.OrdinalIgnoreCase) Then
                form = 1
            ElseIf String.Equals(formula, noSpaces, StringComparison.OrdinalIgnoreCase) Then
                form = 2
            ElseIf String.Equals(formula, withSpaces, StringComparison.OrdinalIgnoreCase) Then
                form = 3
            End If
            If form = 0 Then Throw New NotSupportedException("The Excel stand-in evaluates only the project's word and character formulas, not: " & formula)

            Dim area = Range.Parse(Me, address)
            Dim total As Double = 0
            For Each entry In _cells
                If Not area.Contains(entry.Key.Item1, entry.Key.Item2) Then Continue For
                If TypeOf entry.Value Is CellError Then Return DirectCast(entry.Value, CellError).Code()
                Dim text = CStr(entry.Value)
                Select Case form
                    Case 1
                        Dim trimmed = String.Join(" ", text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
                        total += trimmed.Length - trimmed.Replace(" ", "").Length + If(trimmed.Length > 0, 1, 0)
                    Case 2
                        total += text.Replace(" ", "").Length
                    Case 3
                        total += text.Length
                End Select
            Next
            Return total
        End Function

        Friend Sub SetCell(row As Integer, column As Integer, value As Object)
            Dim key = Tuple.Create(row, column)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                _cells.Remove(key)
            Else
                _cells(key) = value
            End If
        End Sub

        Friend Function GetCell(row As Integer, column As Integer) As Object
            Dim value As Object = Nothing
            _cells.TryGetValue(Tuple.Create(row, column), value)
            Return value
        End Function

        Friend Sub Changed()
            _book.Changed()
        End Sub

        Friend Iterator Function Lines() As IEnumerable(Of String)
            If _cells.Count = 0 Then Return
            Dim lastRow = _cells.Keys.Max(Function(k) k.Item1)
            Dim lastColumn = _cells.Keys.Max(Function(k) k.Item2)
            For row = 1 To lastRow
                Dim values As New List(Of String)
                For column = 1 To lastColumn
                    Dim value = GetCell(row, column)
                    values.Add(If(TypeOf value Is CellError, DirectCast(value, CellError).Text, Convert.ToString(value)))
                Next
                Yield String.Join(vbTab, values)
            Next
        End Function

        ' "BC12" -> 55
        Friend Shared Function ColumnNumber(reference As String) As Integer
            Dim number = 0
            For Each ch In reference.ToUpperInvariant()
                If ch >= "A"c AndAlso ch <= "Z"c Then number = number * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return number
        End Function

        Friend Shared Function ColumnName(number As Integer) As String
            Dim name = ""
            While number > 0
                name = ChrW(AscW("A"c) + (number - 1) Mod 26) & name
                number = (number - 1) \ 26
            End While
            Return name
        End Function
    End Class

    ' A rectangle of cells of one sheet.
    <ComVisible(True)>
    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _top, _left, _bottom, _right As Integer

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer)
            _sheet = sheet
            _top = top
            _left = left
            _bottom = bottom
            _right = right
        End Sub

        Friend Shared Function Parse(sheet As Worksheet, address As String) As Range
            Dim ends = address.Replace("$", "").Split(":"c)
            Dim last = ends(ends.Length - 1)
            Return New Range(sheet, CInt(Regex.Match(ends(0), "\d+").Value), Worksheet.ColumnNumber(Regex.Match(ends(0), "[A-Za-z]+").Value),
                             CInt(Regex.Match(last, "\d+").Value), Worksheet.ColumnNumber(Regex.Match(last, "[A-Za-z]+").Value))
        End Function

        Friend Function Contains(row As Integer, column As Integer) As Boolean
            Return row >= _top AndAlso row <= _bottom AndAlso column >= _left AndAlso column <= _right
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        ' Like "$A$1:$C$4", or "$B$2" for one cell.
        Public ReadOnly Property Address As String
            Get
                Dim first = "$" & Worksheet.ColumnName(_left) & "$" & _top
                If _top = _bottom AndAlso _left = _right Then Return first
                Return first & ":$" & Worksheet.ColumnName(_right) & "$" & _bottom
            End Get
        End Property

        ' The cell at (RowIndex, ColumnIndex), counted from this range's top left cell.
        Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
            Get
                Dim row = _top + CInt(RowIndex) - 1, column = _left + CInt(ColumnIndex) - 1
                Return New Range(_sheet, row, column, row, column)
            End Get
        End Property

        ' The value of the top left cell.
        Public Property Value As Object
            Get
                ' Numbers come back as the text stored in the file and booleans as the strings
                ' "TRUE" or "FALSE", where Excel returns Double and Boolean values. A multi-cell
                ' range also gives only its top left cell here, while Excel returns a
                ' two-dimensional array.
                Dim v = _sheet.GetCell(_top, _left)
                Return If(TypeOf v Is CellError, DirectCast(v, CellError).Code(), v)
            End Get
            Set(v As Object)
                _sheet.SetCell(_top, _left, v)
                _sheet.Changed()
            End Set
        End Property
    End Class

    <ComVisible(True)>
    Public Class Shapes
        Implements IEnumerable

        Friend ReadOnly List As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    <ComVisible(True)>
    Public Class Shape
        Friend Sub New(type As Integer, text As String)
            Me.Type = type
            TextFrame = New TextFrame(text)
        End Sub

        ' 17 = text box, 1 = other shape (msoTextBox, msoAutoShape).
        Public ReadOnly Property Type As Integer
        Public ReadOnly Property TextFrame As TextFrame
    End Class

    <ComVisible(True)>
    Public Class TextFrame
        Private ReadOnly _text As String

        Friend Sub New(text As String)
            _text = text
        End Sub

        Public ReadOnly Property Characters As Characters
            Get
                Return New Characters(_text)
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Characters
        Friend Sub New(text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property Text As String
    End Class

End Namespace
