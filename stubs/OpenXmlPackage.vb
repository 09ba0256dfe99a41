' Helper for the Word, Excel and PowerPoint stand-ins (not a stand-in itself): reads the XML parts
' and relationships of an Office Open XML file (a zip) through System.IO.Compression and XML.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.Linq

Namespace Stubs

    Friend Class Relation
        Public Id As String
        Public Type As String
        ' The part name that the relationship points at, e.g. "word/header1.xml".
        Public Target As String
    End Class

    Friend Class OpenXmlPackage
        Public Shared ReadOnly R As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Private Shared ReadOnly PR As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"

        ' Only the XML parts are kept (media is left in the zip).
        Private ReadOnly _parts As New Dictionary(Of String, XDocument)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(path As String)
            Using stream = File.OpenRead(path), zip As New ZipArchive(stream, ZipArchiveMode.Read)
                For Each entry In zip.Entries
                    If entry.FullName.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) OrElse entry.FullName.EndsWith(".rels", StringComparison.OrdinalIgnoreCase) Then
                        Using s = entry.Open()
                            _parts(entry.FullName.TrimStart("/"c)) = XDocument.Load(s)
                        End Using
                    End If
                Next
            End Using
        End Sub

        ' Nothing when the part is not in the package.
        Public Function Xml(partName As String) As XDocument
            Dim doc As XDocument = Nothing
            If partName IsNot Nothing Then _parts.TryGetValue(partName, doc)
            Return doc
        End Function

        ' The relationships of a part ("" for the package itself), with their targets resolved to part names.
        Public Function Relations(partName As String) As List(Of Relation)
            Dim folder = If(partName.Contains("/"), partName.Substring(0, partName.LastIndexOf("/"c) + 1), "")
            Dim fileName = partName.Substring(folder.Length)
            Dim result As New List(Of Relation)
            Dim rels = Xml(folder & "_rels/" & fileName & ".rels")
            If rels Is Nothing Then Return result
            For Each rel In rels.Root.Elements(PR + "Relationship")
                If CStr(rel.Attribute("TargetMode")) = "External" Then Continue For
                result.Add(New Relation With {.Id = CStr(rel.Attribute("Id")), .Type = CStr(rel.Attribute("Type")), .Target = Resolve(folder, CStr(rel.Attribute("Target")))})
            Next
            Return result
        End Function

        Public Function Target(partName As String, id As String) As String
            For Each rel In Relations(partName)
                If rel.Id = id Then Return rel.Target
            Next
            Return Nothing
        End Function

        ' The first target whose relationship type ends with "/" & typeName, or Nothing.
        Public Function TargetOfType(partName As String, typeName As String) As String
            For Each rel In Relations(partName)
                If rel.Type.EndsWith("/" & typeName) Then Return rel.Target
            Next
            Return Nothing
        End Function

        ' The main part: document.xml, workbook.xml or presentation.xml.
        Public Function MainPart() As String
            Dim main = TargetOfType("", "officeDocument")
            If main Is Nothing OrElse Xml(main) Is Nothing Then Throw New InvalidDataException("The file has no main document part.")
            Return main
        End Function

        Private Shared Function Resolve(folder As String, target As String) As String
            Dim path = If(target.StartsWith("/"), target.Substring(1), folder & target)
            Dim parts As New List(Of String)
            For Each segment In path.Split("/"c)
                If segment = ".." Then
                    If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
                ElseIf segment <> "." AndAlso segment <> "" Then
                    parts.Add(segment)
                End If
            Next
            Return String.Join("/", parts)
        End Function
    End Class

End Namespace
