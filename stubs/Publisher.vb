' Stand-in for the Publisher automation server (Publisher.Application): a plain replacement for a
' program these machines lack; only the members the project calls, under Publisher's own
' object-model names. The file it is given is read as plain text, a form feed (Chr(12)) between
' pages; each page that has text holds one text box (shape type 17, pbTextFrame) with that text.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Stubs.Publisher

    <ComVisible(True), ProgId("Publisher.Application")>
    Public Class Application
        Private _document As Document

        Public ReadOnly Property ActiveWindow As New Window()

        Public ReadOnly Property ActiveDocument As Document
            Get
                If _document Is Nothing Then Throw New COMException("No publication is open.")
                Return _document
            End Get
        End Property

        ' The project calls it as CallByName(app, "Open", CallType.Method, file, True, False, 3).
        Public Function Open(Filename As String, Optional [ReadOnly] As Object = Nothing, Optional AddToRecentFiles As Object = Nothing, Optional SaveChanges As Object = Nothing) As Document
            _document = New Document(Me, File.ReadAllText(Filename))
            Return _document
        End Function

        Friend Sub Closed(document As Document)
            If _document Is document Then _document = Nothing
        End Sub

        ' The object stays usable after Quit (it is not a separate process).
        Public Sub Quit()
            _document = Nothing
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Window
        Public Property Visible As Boolean
    End Class

    <ComVisible(True)>
    Public Class Document
        Private ReadOnly _app As Application
        Private ReadOnly _pages As New Pages()

        Friend Sub New(app As Application, text As String)
            _app = app
            For Each pageText In text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(ChrW(12))
                _pages.List.Add(New Page(pageText))
            Next
        End Sub

        ' The pages; with an index, that page.
        Public ReadOnly Property Pages(Optional Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return _pages
                Return _pages.List(CInt(Index) - 1)
            End Get
        End Property

        Public Sub Close()
            _app.Closed(Me)
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Pages
        Friend ReadOnly List As New List(Of Page)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Page
        Friend Sub New(text As String)
            If text.Trim().Length > 0 Then Shapes.List.Add(New Shape(text))
        End Sub

        Public ReadOnly Property Shapes As New Shapes()
    End Class

    <ComVisible(True)>
    Public Class Shapes
        Implements IEnumerable

        Friend ReadOnly List As New List(Of Shape)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    <ComVisible(True)>
    Public Class Shape
        Friend Sub New(text As String)
            TextFrame = New TextFrame(text)
        End Sub

        ' 17 = pbTextFrame.
        Public ReadOnly Property Type As Integer
            Get
                Return 17
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
    End Class

    <ComVisible(True)>
    Public Class TextFrame
        Friend Sub New(text As String)
            TextRange = New TextRange(text)
        End Sub

        Public ReadOnly Property TextRange As TextRange
    End Class

    <ComVisible(True)>
    Public Class TextRange
        Friend Sub New(text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property Text As String
    End Class

End Namespace
