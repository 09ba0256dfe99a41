' Helper for the Word and Excel stand-ins (not a stand-in itself): writes a shown report document to
' a plain text file in the temp folder, and prints that file's path the first time.
Imports System.IO

Namespace Stubs

    Friend Module ReportFile
        Friend Sub Write(ByRef reportPath As String, program As String, lines As IEnumerable(Of String))
            Dim first = reportPath Is Nothing
            If first Then reportPath = Path.Combine(Path.GetTempPath(), program.ToLowerInvariant() & "-report-" & Guid.NewGuid().ToString("N") & ".txt")
            File.WriteAllLines(reportPath, lines)
            If first Then Console.WriteLine(program & " stand-in: report written to " & reportPath)
        End Sub
    End Module

End Namespace
