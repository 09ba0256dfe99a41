''' <summary>
''' The help window shown by ShowHelpWindow through My.Forms.HelpWindow. Built in code.
''' </summary>
Public Class HelpWindow
    Inherits Form

    ''' <summary>
    ''' The window's only child control, and it carries all of the help text.
    ''' </summary>
    Private ReadOnly txtHelp As TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Help"
        ' This sets the inner area to 520 by 400, and the docked text box fills it.
        Me.ClientSize = New Size(520, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        ' Keeps the help window off the taskbar, so it appears only as a secondary window.
        Me.ShowInTaskbar = False

        txtHelp = New TextBox()
        txtHelp.Name = "txtHelp"
        txtHelp.Multiline = True
        txtHelp.ReadOnly = True
        ' The box scrolls vertically only; long entries wrap at the box's width instead.
        txtHelp.ScrollBars = ScrollBars.Vertical
        txtHelp.Dock = DockStyle.Fill
        ' The lines are joined with CR LF, the break a multiline TextBox displays. The empty
        ' strings give blank lines between sections, and the two-space indent marks each entry
        ' under its heading.
        txtHelp.Text = String.Join(vbCrLf, New String() {
            "Adding files",
            "  Add Files: choose one or more documents. Each file is listed under All Files and under its type (Word, Excel, PowerPoint, Publisher, PDF, Other). A file already listed is skipped.",
            "  Add Folder: choose a folder. With ""show search options"" set you can pick the file types (or load only one pattern) and whether subfolders are searched.",
            "  The free edition takes at most five files.",
            "",
            "Counting",
            "  Start Counting counts words, characters, characters with spaces, lines and pages of every listed file. Stop ends the count after the current file. With ""count after adding"" set, counting starts as soon as files are added.",
            "",
            "Rate and units",
            "  In the settings, enter the rate and choose what it is paid by (words, characters, characters with spaces, lines or pages) and the currency.",
            "  Set the characters a line and a page, and what they are counted in. Use the refresh buttons to recompute amounts, lines and pages.",
            "",
            "Reports and statistics",
            "  Save Report writes the open list, or all files, as a Word document or an Excel workbook.",
            "  Export Statistics writes the totals, with tax and discount, as text, rich text or a web page and opens it.",
            "",
            "Cleaning the list",
            "  Remove Selected removes the selected rows of the open tab, Remove All empties every list; the totals follow.",
            "  The cleaner removes the files whose count failed, or those that hold no words."})

        ' The box is added after all its properties are set; as the only control, DockStyle.Fill
        ' gives it the whole client area.
        Me.Controls.Add(txtHelp)
    End Sub

End Class
