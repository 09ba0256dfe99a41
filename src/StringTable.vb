' Automation.StringTable: the program's string table. Every text that the code shows to the user,
' and every name it hands to the Office programs by late binding (members, ProgIDs, formulas,
' extension keys, search patterns, tab names, export file names), is read from here through
' GetStringN(). Only the numbers that the code calls are defined.

Namespace Global.Automation

    ''' <summary>
    ''' Holds no state: each function returns a fixed literal, so equal calls give equal texts and
    ''' callers can compare them with =, as AddCountsToTotals does with the type keys and
    ''' RemoveFailedOrEmptyRows does with the status. Some numbers return the same text, but each
    ''' caller reads its own number, so editing one text leaves the others unchanged.
    ''' </summary>
    Public NotInheritable Class StringTable

        ''' <summary>
        ''' The only constructor is private, so no code outside the class can create an instance,
        ''' and every text is reached as StringTable.GetStringN().
        ''' </summary>
        Private Sub New()
        End Sub

        ' Word's version, empty texts, separators.
        Public Shared Function GetString21() As String
            Return "Version"
        End Function
        ''' <summary>
        ''' ReadStoryText returns this for a story that throws when read. AppendListRecord puts it
        ''' in the cells past a row's last subitem and in the status cell of the totals row.
        ''' RemoveFailedOrEmptyRows treats a status equal to this, or to GetString807, as not
        ''' failed, so such rows stay when optRemoveErrorRC is checked.
        ''' </summary>
        Public Shared Function GetString37() As String
            Return ""
        End Function
        Public Shared Function GetString70() As String
            Return "."
        End Function
        ''' <summary>
        ''' CountWordFile calls Close with False after counting and again in its Catch. For Word's
        ''' Document.Close that first argument is SaveChanges, so neither call saves the opened
        ''' file.
        ''' </summary>
        Public Shared Function GetString79() As String
            Return "Close"
        End Function
        Public Shared Function GetString151() As String
            Return ""
        End Function

        ' Units of the rate, the line and the page.
        Public Shared Function GetString155() As String
            ' After File, AppendListRecord writes the header labels 155, 156, 158, 182 and 183.
            ' They match columns 2, 3, 5, 6 and 8, the words, lines, pages, characters and
            ' characters-with-spaces cells that AddCountsToTotals fills; GetString161 holds the
            ' same text as 183.
            Return "Words"
        End Function
        Public Shared Function GetString156() As String
            Return "Lines"
        End Function
        Public Shared Function GetString158() As String
            Return "Pages"
        End Function
        Public Shared Function GetString161() As String
            Return "Characters (with spaces)"
        End Function
        Public Shared Function GetString182() As String
            Return "Characters"
        End Function
        Public Shared Function GetString183() As String
            Return "Characters (with spaces)"
        End Function
        Public Shared Function GetString187() As String
            Return "Lines"
        End Function
        Public Shared Function GetString265() As String
            Return "0.1"
        End Function

        ' Status bar when idle.
        Public Shared Function GetString465() As String
            Return "Ready"
        End Function

        ' Tab names and captions.
        Public Shared Function GetString478() As String
            Return "All Files"
        End Function
        ''' <summary>
        ''' Tab names and captions alternate, name then caption, for Word, Excel, PowerPoint,
        ''' Publisher, PDF and Other. This is the same order as the type keys GetString754 to
        ''' GetString758 and the lists AddCountsToTotals fills.
        ''' </summary>
        Public Shared Function GetString496() As String
            Return "tabAllFile"
        End Function
        Public Shared Function GetString497() As String
            Return "tabWordFiles"
        End Function
        Public Shared Function GetString498() As String
            Return "Word Files"
        End Function
        Public Shared Function GetString500() As String
            Return "tabExcelFiles"
        End Function
        Public Shared Function GetString501() As String
            Return "Excel Files"
        End Function
        Public Shared Function GetString503() As String
            Return "tabPowerPointFiles"
        End Function
        Public Shared Function GetString504() As String
            Return "PowerPoint Files"
        End Function
        Public Shared Function GetString506() As String
            Return "tabPublisher"
        End Function
        Public Shared Function GetString507() As String
            Return "Publisher Files"
        End Function
        Public Shared Function GetString509() As String
            Return "tabPDFFiles"
        End Function
        Public Shared Function GetString510() As String
            Return "PDF Files"
        End Function
        Public Shared Function GetString512() As String
            Return "tabOtherFiles"
        End Function
        Public Shared Function GetString513() As String
            Return "Other Files"
        End Function

        Public Shared Function GetString601() As String

            Return "Activate"

        End Function

        ' Adding files.
        Public Shared Function GetString750() As String
            Return "The free edition counts at most five files. Remove some files from the list to add others."
        End Function
        ''' <summary>
        ''' The trailing space here and the leading space in GetString752 let a file name sit
        ''' between them, as in "Adding file report.docx ...".
        ''' </summary>
        Public Shared Function GetString751() As String
            Return "Adding file "
        End Function
        Public Shared Function GetString752() As String
            Return " ..."
        End Function
        Public Shared Function GetString753() As String
            Return "~$"
        End Function
        ''' <summary>
        ''' These are the five type keys that AddCountsToTotals compares with its typeKey, in the
        ''' order Word, Excel, PowerPoint, Publisher, PDF. A key equal to none of the five lands in
        ''' lstOtherFiles and the Other labels, so a key text here that no longer equals what
        ''' callers pass sends those files to Other.
        ''' </summary>
        Public Shared Function GetString754() As String
            Return ".do"
        End Function
        Public Shared Function GetString755() As String
            Return ".xl"
        End Function
        Public Shared Function GetString756() As String
            Return ".pp"
        End Function
        Public Shared Function GetString757() As String
            Return ".pu"
        End Function
        Public Shared Function GetString758() As String
            Return ".pd"
        End Function
        Public Shared Function GetString759() As String
            Return "InvokeRequired"
        End Function
        Public Shared Function GetString760() As String
            Return "Items"
        End Function
        ''' <summary>
        ''' AppendListRecord calls Add through this name three times: Workbooks.Add for a new
        ''' workbook, Documents.Add for a new Word document, and Tables.Add with the document's
        ''' content, the row count and the column count. With 3 files in the list the Word table is
        ''' 5 by 8: a header row, three file rows and the totals row.
        ''' </summary>
        Public Shared Function GetString761() As String
            Return "Add"
        End Function
        Public Shared Function GetString762() As String
            Return "SubItems"
        End Function

        ''' <summary>
        ''' Pairs of a description and its patterns are all separated by |, with ; between the
        ''' patterns of one pair, the form a FileDialog Filter takes. The first pair joins every
        ''' supported pattern and the last takes any file, so the eight pairs give eight choices.
        ''' </summary>
        Public Shared Function GetString763() As String
            Return "All supported documents|*.doc;*.docx;*.xls;*.xlsx;*.ppt;*.pptx;*.pub;*.pdf;*.txt" &
                "|Word documents (*.doc;*.docx)|*.doc;*.docx" &
                "|Excel workbooks (*.xls;*.xlsx)|*.xls;*.xlsx" &
                "|PowerPoint presentations (*.ppt;*.pptx)|*.ppt;*.pptx" &
                "|Publisher publications (*.pub)|*.pub" &
                "|PDF documents (*.pdf)|*.pdf" &
                "|Text files (*.txt)|*.txt" &
                "|All files (*.*)|*.*"
        End Function

        Public Shared Function GetString764() As String

            Return "Adding files..."

        End Function
        Public Shared Function GetString765() As String
            Return "Please wait..."
        End Function
        Public Shared Function GetString766() As String
            Return "Files added."
        End Function

        ' Adding a folder.
        Public Shared Function GetString767() As String
            Return "Choose the folder whose documents you want to add."
        End Function
        Public Shared Function GetString768() As String
            Return "No folder was chosen."
        End Function
        Public Shared Function GetString769() As String
            Return "*.*"
        End Function
        ''' <summary>
        ''' Only 771 to 775 begin with |, so appending them after 770 gives one text with | between
        ''' the patterns: *.doc*|*.xls*|*.ppt*|*.txt|*.pdf|*.pub. GetString776 is that bare
        ''' separator.
        ''' </summary>
        Public Shared Function GetString770() As String
            Return "*.doc*"
        End Function
        Public Shared Function GetString771() As String
            Return "|*.xls*"
        End Function
        Public Shared Function GetString772() As String
            Return "|*.ppt*"
        End Function
        Public Shared Function GetString773() As String
            Return "|*.txt"
        End Function
        Public Shared Function GetString774() As String
            Return "|*.pdf"
        End Function
        Public Shared Function GetString775() As String
            Return "|*.pub"
        End Function
        Public Shared Function GetString776() As String
            Return "|"
        End Function
        Public Shared Function GetString777() As String
            Return ";"
        End Function
        Public Shared Function GetString778() As String
            Return "The selected folder does not exist."
        End Function
        Public Shared Function GetString779() As String
            Return "No files were found in the selected folder."
        End Function

        ' Removing rows.
        Public Shared Function GetString780() As String
            Return "This list has no files to remove."
        End Function
        Public Shared Function GetString781() As String
            Return "Remove Files"
        End Function
        Public Shared Function GetString782() As String
            Return "Select the files that you want to remove first."
        End Function
        Public Shared Function GetString783() As String
            Return "Remove the selected files from the list?"
        End Function
        Public Shared Function GetString784() As String
            Return "Confirm Remove"
        End Function
        Public Shared Function GetString785() As String
            Return "Removing selected files..."
        End Function
        Public Shared Function GetString786() As String
            Return "Remove all files from every list?"
        End Function
        Public Shared Function GetString787() As String
            Return "Remove All"
        End Function
        Public Shared Function GetString788() As String
            Return "There are no files to remove."
        End Function

        ' Sort markers: a symbol and a space, two characters each.
        Public Shared Function GetString789() As String
            Return "▲ "
        End Function
        Public Shared Function GetString790() As String
            Return "▼ "
        End Function

        ' Counting.
        Public Shared Function GetString791() As String
            Return "Counting..."
        End Function
        Public Shared Function GetString792() As String
            Return "There are no files to count. Add files first."
        End Function
        ''' <summary>
        ''' WScript.Shell is the Windows Script Host object whose RegRead method, named by
        ''' GetString795, reads a registry value. A path ending in a backslash, as
        ''' HKEY_CLASSES_ROOT\ followed by GetString796 does, reads the default value of that key.
        ''' </summary>
        Public Shared Function GetString793() As String
            Return "WScript.Shell"
        End Function
        Public Shared Function GetString794() As String
            Return "HKEY_CLASSES_ROOT\"
        End Function
        Public Shared Function GetString795() As String
            Return "RegRead"
        End Function
        Public Shared Function GetString796() As String
            Return "Word.Document.12\"
        End Function
        Public Shared Function GetString797() As String
            Return "Microsoft Word Document"
        End Function
        ''' <summary>
        ''' CountWordFile and AppendListRecord (flag False) pass this ProgID to CreateObject.
        ''' CountWordFile keeps its instance in _wordApp and creates it only while that is Nothing,
        ''' while AppendListRecord starts a new instance for each report and makes it visible.
        ''' </summary>
        Public Shared Function GetString798() As String
            Return "Word.Application"
        End Function
        Public Shared Function GetString799() As String
            Return "Quit"
        End Function
        Public Shared Function GetString800() As String
            Return "Counting..."
        End Function
        Public Shared Function GetString801() As String
            Return " of "
        End Function
        Public Shared Function GetString802() As String
            Return ": "
        End Function
        Public Shared Function GetString803() As String
            Return "Counting file "
        End Function
        Public Shared Function GetString804() As String
            Return " of "
        End Function
        Public Shared Function GetString805() As String
            Return ".html"
        End Function
        Public Shared Function GetString806() As String
            Return "Not supported by the installed Office version"
        End Function
        ''' <summary>
        ''' RemoveFailedOrEmptyRows compares column 4 of lstFiles with this text. A row whose status
        ''' equals it, or equals GetString37, is kept; any other status, such as the exception
        ''' message CountWordFile writes there, is removed when optRemoveErrorRC is checked.
        ''' GetString908 holds the same text under its own number.
        ''' </summary>
        Public Shared Function GetString807() As String
            Return "Done"
        End Function
        Public Shared Function GetString808() As String
            Return "Counting finished."
        End Function

        ' Summary after counting.
        Public Shared Function GetString809() As String
            ' AppendListRecord builds the amount header from GetString809, then cmbCurrency.Text,
            ' then GetString810, so a currency text of EUR gives the header Amount (EUR).
            Return "Amount ("
        End Function
        Public Shared Function GetString810() As String
            Return ")"
        End Function
        Public Shared Function GetString811() As String
            Return "Total files: "
        End Function
        Public Shared Function GetString812() As String
            Return "Counted: "
        End Function
        Public Shared Function GetString813() As String
            Return "Failed: "
        End Function
        Public Shared Function GetString814() As String
            Return "Word files: "
        End Function
        Public Shared Function GetString815() As String
            Return "Excel files: "
        End Function
        Public Shared Function GetString816() As String
            Return "PowerPoint files: "
        End Function
        Public Shared Function GetString817() As String
            Return "PDF files: "
        End Function
        Public Shared Function GetString818() As String
            Return "Publisher files: "
        End Function
        Public Shared Function GetString819() As String
            Return "Other files: "
        End Function

        ' Word object model.
        Public Shared Function GetString821() As String
            Return "Count"
        End Function
        ''' <summary>
        ''' CountWordFile sets Visible to False when it creates _wordApp, so counting runs without a
        ''' Word window. AppendListRecord sets it to True at its end, so the new report is shown.
        ''' </summary>
        Public Shared Function GetString822() As String
            Return "Visible"
        End Function
        ''' <summary>
        ''' This is called on the Documents collection. The name is resolved only when CallByName
        ''' runs, so a misspelling fails inside CountWordFile's Try and lands in the row's column 4
        ''' as error text.
        ''' </summary>
        Public Shared Function GetString824() As String
            Return "Open"
        End Function
        Public Shared Function GetString827() As String
            Return "ReadOnly"
        End Function
        Public Shared Function GetString840() As String
            Return "Shape"
        End Function
        Public Shared Function GetString847() As String
            Return "ActiveDocument"
        End Function
        Public Shared Function GetString848() As String
            Return "Shapes"
        End Function
        Public Shared Function GetString849() As String
            Return "TextFrame"
        End Function
        Public Shared Function GetString850() As String
            Return "HasText"
        End Function
        Public Shared Function GetString851() As String
            Return "TextRange"
        End Function
        Public Shared Function GetString853() As String
            Return "Type"
        End Function
        Public Shared Function GetString854() As String
            Return "TextEffect"
        End Function
        ''' <summary>
        ''' This one name is both read and written. ReadStoryText and CountWordFile read a story
        ''' range's Text, and AppendListRecord writes each cell's Range.Text in the Word table.
        ''' GetString907 returns the same text.
        ''' </summary>
        Public Shared Function GetString855() As String
            Return "Text"
        End Function
        ''' <summary>
        ''' AddStoryCounts splits words on this whole text, but it uses only the first character,
        ''' through CChar, to replace control marks and Chr(160) and to trim, so the counts assume a
        ''' single character. For example, "a" &amp; vbTab &amp; "b" &amp; vbCr becomes "a b",
        ''' giving 2 words, 2 characters without spaces and 3 with spaces.
        ''' </summary>
        Public Shared Function GetString856() As String
            Return " "
        End Function

        ' Excel object model and formulas.
        Public Shared Function GetString864() As String
            Return "en-US"
        End Function
        ''' <summary>
        ''' AppendListRecord uses this Excel ProgID when its flag is True; it creates a new instance
        ''' for each report and makes it visible at the end.
        ''' </summary>
        Public Shared Function GetString865() As String
            Return "Excel.Application"
        End Function
        Public Shared Function GetString866() As String
            Return "IgnoreRemoteRequests"
        End Function
        Public Shared Function GetString867() As String
            Return "DisplayAlerts"
        End Function
        ''' <summary>
        ''' AppendListRecord reads Workbooks, calls Add on it through GetString761, and takes the
        ''' new workbook's ActiveSheet through GetString874 to write the report into.
        ''' </summary>
        Public Shared Function GetString868() As String
            Return "Workbooks"
        End Function
        Public Shared Function GetString869() As String
            Return "Filename"
        End Function
        Public Shared Function GetString870() As String
            Return "Password"
        End Function
        Public Shared Function GetString871() As String
            Return "ActiveWindow"
        End Function
        Public Shared Function GetString872() As String
            Return "ActiveWorkbook"
        End Function
        Public Shared Function GetString873() As String
            Return "Sheets"
        End Function
        Public Shared Function GetString874() As String
            Return "ActiveSheet"
        End Function
        Public Shared Function GetString875() As String
            Return "UsedRange"
        End Function
        ''' <summary>
        ''' Cells is read on the sheet, and Item (GetString889) takes a 1-based row and column, so
        ''' cells(r, c) goes to Item(r + 1, c + 1). The header at r = 0 lands in row 1, and with two
        ''' files the totals row at r = 3 lands in row 4.
        ''' </summary>
        Public Shared Function GetString876() As String
            Return "Cells"
        End Function
        Public Shared Function GetString877() As String
            Return "Address"
        End Function
        ''' <summary>
        ''' Evaluate, on Excel's Application, computes a formula passed as text and returns its
        ''' result.
        ''' </summary>
        Public Shared Function GetString878() As String
            Return "Evaluate"
        End Function
        ''' <summary>
        ''' With a range reference after each of 879, 880 and 881, these four pieces give
        ''' SUMPRODUCT(LEN(TRIM(r))-LEN(SUBSTITUTE(TRIM(r)," ",""))+(LEN(TRIM(r))&gt;0)). For each
        ''' cell it counts the spaces left after TRIM, plus one for a non-empty cell: "a  b" trims
        ''' to "a b", so 3 - 2 + 1 gives 2 words. The doubled quotes put one quote in a VB literal.
        ''' </summary>
        Public Shared Function GetString879() As String
            Return "SUMPRODUCT(LEN(TRIM("
        End Function
        Public Shared Function GetString880() As String
            Return "))-LEN(SUBSTITUTE(TRIM("
        End Function
        Public Shared Function GetString881() As String
            Return "),"" "",""""))+(LEN(TRIM("
        End Function
        Public Shared Function GetString882() As String
            Return "))>0))"
        End Function
        Public Shared Function GetString883() As String
            Return "-"
        End Function
        ''' <summary>
        ''' With a range reference after it, 884 and 885 give SUMPRODUCT(LEN(SUBSTITUTE(r," ",""))),
        ''' the characters without spaces. 886 and 887 around a reference give SUMPRODUCT(LEN(r)),
        ''' the characters with spaces; for a single cell "a b" these are 2 and 3.
        ''' </summary>
        Public Shared Function GetString884() As String
            Return "SUMPRODUCT(LEN(SUBSTITUTE("
        End Function
        Public Shared Function GetString885() As String
            Return ","" "","""")))"
        End Function
        Public Shared Function GetString886() As String
            Return "SUMPRODUCT(LEN("
        End Function
        Public Shared Function GetString887() As String
            Return "))"
        End Function
        Public Shared Function GetString888() As String
            Return "GroupItems"
        End Function
        Public Shared Function GetString889() As String
            Return "Item"
        End Function

        ' PowerPoint object model.
        Public Shared Function GetString890() As String
            Return "PowerPoint.Application"
        End Function
        Public Shared Function GetString891() As String
            Return "Presentations"
        End Function
        Public Shared Function GetString892() As String
            Return "Slides"
        End Function
        Public Shared Function GetString893() As String
            Return "NotesMaster"
        End Function
        Public Shared Function GetString894() As String
            Return "SlideMaster"
        End Function
        Public Shared Function GetString895() As String
            Return "HandoutMaster"
        End Function
        Public Shared Function GetString896() As String
            Return "HasTitleMaster"
        End Function
        Public Shared Function GetString897() As String
            Return "TitleMaster"
        End Function
        Public Shared Function GetString898() As String
            Return "Table"
        End Function
        Public Shared Function GetString899() As String
            Return "Rows"
        End Function
        Public Shared Function GetString900() As String
            Return "Columns"
        End Function
        ''' <summary>
        ''' Cell is called on the Word table with a 1-based row and column, like Cells.Item in
        ''' Excel, so cells(0, 0) goes to Cell(1, 1).
        ''' </summary>
        Public Shared Function GetString901() As String
            Return "Cell"
        End Function
        Public Shared Function GetString902() As String
            Return "HasTextFrame"
        End Function

        ' Publisher, PDF text stripper, cell updates.
        Public Shared Function GetString903() As String
            Return "Publisher.Application"
        End Function
        Public Shared Function GetString904() As String
            Return "setStartPage"
        End Function
        Public Shared Function GetString905() As String
            Return "setEndPage"
        End Function
        Public Shared Function GetString906() As String
            Return "getText"
        End Function
        Public Shared Function GetString907() As String
            Return "Text"
        End Function
        ''' <summary>
        ''' AddCountsToTotals writes this into column 4 of the file's row in whichever type list it
        ''' fills.
        ''' </summary>
        Public Shared Function GetString908() As String
            Return "Done"
        End Function

        ' Report and statistics.
        Public Shared Function GetString909() As String
            ' ShowReportPanel shows this, captioned with GetString910, when lstFiles has no rows,
            ' and it returns before disabling grpButtons.
            Return "There is nothing to save: the list has no files."
        End Function
        Public Shared Function GetString910() As String
            Return "Save Report"
        End Function
        ''' <summary>
        ''' FillSummary joins 911 to 922 with figures between them. Each label except 911 and 919
        ''' begins with vbCrLf and so starts a new line, while 919 closes the tax or discount
        ''' percentage on its line. With base 200 and tax 10 the lines read "Tax (10%): 20" and
        ''' "Amount with tax: 220".
        ''' </summary>
        Public Shared Function GetString911() As String
            Return "Files: "
        End Function
        Public Shared Function GetString912() As String
            Return vbCrLf & "Words: "
        End Function
        Public Shared Function GetString913() As String
            Return vbCrLf & "Characters: "
        End Function
        Public Shared Function GetString914() As String
            Return vbCrLf & "Characters (with spaces): "
        End Function
        Public Shared Function GetString915() As String
            Return vbCrLf & "Lines: "
        End Function
        Public Shared Function GetString916() As String
            Return vbCrLf & "Pages: "
        End Function
        Public Shared Function GetString917() As String
            Return vbCrLf & "Amount: "
        End Function
        Public Shared Function GetString918() As String
            Return vbCrLf & "Tax ("
        End Function
        Public Shared Function GetString919() As String
            Return "%): "
        End Function
        Public Shared Function GetString920() As String
            Return vbCrLf & "Amount with tax: "
        End Function
        Public Shared Function GetString921() As String
            Return vbCrLf & "Discount ("
        End Function
        Public Shared Function GetString922() As String
            Return vbCrLf & "Final amount: "
        End Function
        Public Shared Function GetString923() As String
            Return "Tax and discount must be numbers."
        End Function
        ''' <summary>
        ''' Each export name begins with a backslash, since OnOpenStatsClick appends it directly to
        ''' the folder path from GetFolderPath without adding a separator.
        ''' </summary>
        Public Shared Function GetString924() As String
            Return "\Statistics.txt"
        End Function
        ''' <summary>
        ''' OnOpenStatsClick tests for the file with 925, deletes it with 926, and retries the
        ''' delete with 928 after a failure. The three must name the same file for the delete to
        ''' remove what the test found.
        ''' </summary>
        Public Shared Function GetString925() As String
            Return "\Statistics.rtf"
        End Function
        Public Shared Function GetString926() As String
            Return "\Statistics.rtf"
        End Function
        Public Shared Function GetString927() As String
            Return "The statistics file is in use. Close it and try again."
        End Function
        Public Shared Function GetString928() As String
            Return "\Statistics.rtf"
        End Function
        Public Shared Function GetString929() As String
            Return "The old statistics file could not be deleted."
        End Function
        Public Shared Function GetString930() As String
            Return "The statistics file could not be saved or opened."
        End Function
        Public Shared Function GetString931() As String
            Return "\Statistics.html"
        End Function
        ''' <summary>
        ''' OnOpenStatsClick puts 932 before txtTemp.Text and 933 after it, then replaces each
        ''' GetString934 line feed with GetString935. So "Files: 3" &amp; vbLf &amp; "Words: 120" is
        ''' written as "&lt;html&gt;&lt;body&gt;Files: 3&lt;br&gt;Words:
        ''' 120&lt;/body&gt;&lt;/html&gt;".
        ''' </summary>
        Public Shared Function GetString932() As String
            Return "<html><body>"
        End Function
        Public Shared Function GetString933() As String
            Return "</body></html>"
        End Function
        Public Shared Function GetString934() As String
            Return vbLf
        End Function
        Public Shared Function GetString935() As String
            Return "<br>"
        End Function
        Public Shared Function GetString936() As String
            Return "Export Statistics"
        End Function
        Public Shared Function GetString937() As String
            Return "Saving the report..."
        End Function

        ' Tab options, exit and stop.
        Public Shared Function GetString969() As String
            ' The leading space keeps this apart from the text it follows, as in "Word Files
            ' only".
            Return " only"
        End Function
        Public Shared Function GetString970() As String
            Return "Do you want to exit?"
        End Function
        Public Shared Function GetString971() As String
            Return "Exit"
        End Function
        Public Shared Function GetString972() As String
            Return "Stopping..."
        End Function
        Public Shared Function GetString973() As String
            Return "Do you want to stop after the current file?"
        End Function
        Public Shared Function GetString974() As String
            Return "Stop"
        End Function

    End Class

End Namespace
