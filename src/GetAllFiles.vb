Imports System.IO
Imports Automation

Namespace GetAllFiles

    ''' <summary>
    ''' Reads the files of one folder for ScanFolder, which walks the subfolders itself.
    ''' </summary>
    Public NotInheritable Class CustomDirectory

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The files of folder that match any of the patterns (separated by StringTable.GetString777,
        ''' empty parts ignored), each file once, sorted by path. searchOption is the integer value of
        ''' System.IO.SearchOption (0 this folder only, 1 all subfolders).
        ''' </summary>
        Public Shared Function GetFiles(ByVal folder As String, ByVal patterns As String, ByVal searchOption As Integer) As String()
            Dim found As New HashSet(Of String)(StringComparer.Ordinal)
            Dim parts As String() = patterns.Split(New String() {StringTable.GetString777()}, StringSplitOptions.RemoveEmptyEntries)
            For Each part As String In parts
                Dim pattern As String = part.Trim()
                If pattern.Length = 0 Then Continue For
                For Each file As String In Directory.GetFiles(folder, pattern, CType(searchOption, SearchOption))
                    found.Add(file)
                Next
            Next
            Dim result As String() = found.ToArray()
            Array.Sort(result, StringComparer.OrdinalIgnoreCase)
            Return result
        End Function

    End Class

End Namespace
