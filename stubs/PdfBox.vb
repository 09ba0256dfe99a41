' Replacement for the PDFBox classes that the project calls (org.pdfbox.pdmodel.PDDocument and
' org.pdfbox.util.PDFTextStripper): they hand the work on to the NuGet package PdfPig.
Imports System.IO
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.WordExtractor

Namespace org.pdfbox.pdmodel

    Public Class PDDocument
        Friend ReadOnly Pdf As PdfDocument

        Private Sub New(pdf As PdfDocument)
            Me.Pdf = pdf
        End Sub

        ' Throws when the file is not a PDF. The bytes are read first, so the file is not kept open.
        Public Shared Function load(path As String) As PDDocument
            Return New PDDocument(PdfDocument.Open(File.ReadAllBytes(path)))
        End Function

        Public Function getNumberOfPages() As Integer
            Return Pdf.NumberOfPages
        End Function

        ' Releases the document; it cannot be read after this.
        Public Sub close()
            Pdf.Dispose()
        End Sub
    End Class

End Namespace

Namespace org.pdfbox.util

    Public Class PDFTextStripper
        Private _startPage As Integer = 1
        Private _endPage As Integer = Integer.MaxValue

        Public Sub setStartPage(startPage As Integer)
            _startPage = startPage
        End Sub

        Public Sub setEndPage(endPage As Integer)
            _endPage = endPage
        End Sub

        ' The words of pages start..end (1-based), found by PdfPig's nearest-neighbour word
        ' extraction, separated by single spaces (also between pages).
        Public Function getText(doc As org.pdfbox.pdmodel.PDDocument) As String
            Dim words As New List(Of String)
            For page = Math.Max(1, _startPage) To Math.Min(_endPage, doc.getNumberOfPages())
                For Each word In doc.Pdf.GetPage(page).GetWords(NearestNeighbourWordExtractor.Instance)
                    Dim text = word.Text.Trim()
                    If text.Length > 0 Then words.Add(text)
                Next
            Next
            Return String.Join(" ", words)
        End Function
    End Class

End Namespace
