''' <summary>
''' Delegates handed to Me.Invoke when a list, label or combo box is reached from the counting or
''' loading worker. Each one has the signature of the MainForm method that it wraps.
''' </summary>

' AddListItem (MainForm.AddFiles.vb): adds a row (key, text, image) to a list.
Public Delegate Sub ItemUpdateHandler(ByVal target As Object, ByVal imageIndex As Integer, ByVal text As String, ByVal key As String)

' AddSubItem (MainForm.AddFiles.vb): adds one sub-item to row index of a list.
Public Delegate Sub ItemTextHandler(ByVal target As Object, ByVal index As Integer, ByVal text As String)

' GetText (MainForm.PublisherPdfCounters.vb): reads the Text of a control.
Public Delegate Function GetTextHandler(ByVal control As Object) As String

' SetCellValue (MainForm.PublisherPdfCounters.vb): writes the Text of a label or a list cell.
Public Delegate Sub ItemCallback(ByVal control As Object, ByVal target As Object, ByVal value As String)

' SetSubItemValue (MainForm.PublisherPdfCounters.vb): writes a number into a sub-item of the row with that key.
Public Delegate Sub ListViewValueAction(ByVal listView As System.Windows.Forms.ListView, ByVal key As String, ByVal index As Integer, ByVal value As Double)

' SetSubItemText (MainForm.PublisherPdfCounters.vb): writes a text into a sub-item of the row with that key.
Public Delegate Sub ListViewAction(ByVal listView As System.Windows.Forms.ListView, ByVal key As String, ByVal index As Integer, ByVal value As String)
