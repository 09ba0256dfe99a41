Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents columnHeader40 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader41 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader42 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader43 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader44 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader45 As System.Windows.Forms.ColumnHeader

    Friend WithEvents tabOtherFiles As System.Windows.Forms.TabPage
    ''' <summary>
    ''' ReportFailure writes into column 4 of the row whose Name matches the current item whenever
    ''' the type key matches none of the five known keys. Rows here therefore need at least five
    ''' subitems. ShowSummary reports this list's Items.Count in txtInfo1.
    ''' </summary>
    Friend WithEvents lstOtherFiles As System.Windows.Forms.ListView
    Friend WithEvents columnHeader28 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader29 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader30 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader31 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader32 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader33 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader34 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader35 As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnHeader36 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' This field is Private, unlike most controls here, so only code inside MainForm can read this
    ''' report option.
    ''' </summary>
    Private WithEvents chkAllFilesReport As System.Windows.Forms.CheckBox
    Friend WithEvents panel18 As System.Windows.Forms.Panel
    ''' <summary>
    ''' This field is Private as well, so both report checkboxes are reachable only from this class.
    ''' </summary>
    Private WithEvents chkActiveListReport As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The document statistics labels match the spreadsheet set under grpStatsXls, and only this
    ''' set adds lblAmountDoc and lblFilesDoc.
    ''' </summary>
    Friend WithEvents grpStatsDoc As System.Windows.Forms.GroupBox
    Friend WithEvents panel25 As System.Windows.Forms.Panel
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents panel26 As System.Windows.Forms.Panel
    ''' <summary>
    ''' ResetCounters sets the text of lblLinesDoc, lblCharsSpDoc, lblCharactersDoc, lblPagesDoc,
    ''' lblWordsDoc and lblAmountDoc to "0" by assigning the number 0. Renaming or removing any of
    ''' these means updating that method too.
    ''' </summary>
    Friend WithEvents lblLinesDoc As System.Windows.Forms.Label
    Friend WithEvents lblCharsSpDoc As System.Windows.Forms.Label
    Friend WithEvents lblCharactersDoc As System.Windows.Forms.Label
    Friend WithEvents lblPagesDoc As System.Windows.Forms.Label
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents lblWordsDoc As System.Windows.Forms.Label
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents lblAmountDoc As System.Windows.Forms.Label
    Friend WithEvents panel27 As System.Windows.Forms.Panel
    ''' <summary>
    ''' ResetCounters does not touch lblFilesDoc, so this label keeps whatever text it last had when
    ''' a new count starts.
    ''' </summary>
    Friend WithEvents lblFilesDoc As System.Windows.Forms.Label
    Friend WithEvents label21 As System.Windows.Forms.Label
    Friend WithEvents label22 As System.Windows.Forms.Label
    Friend WithEvents panel28 As System.Windows.Forms.Panel
    Friend WithEvents panel29 As System.Windows.Forms.Panel
    Friend WithEvents label23 As System.Windows.Forms.Label
    Friend WithEvents label24 As System.Windows.Forms.Label
    Friend WithEvents panel30 As System.Windows.Forms.Panel



    ''' <summary>
    ''' The spreadsheet set ends with lblAmountXls and lblFilesXls, and its character label is
    ''' lblCharsXls rather than lblCharactersXls.
    ''' </summary>
    Friend WithEvents grpStatsXls As System.Windows.Forms.GroupBox
    Friend WithEvents panel31 As System.Windows.Forms.Panel
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents panel32 As System.Windows.Forms.Panel
    ''' <summary>
    ''' ResetCounters assigns 0 to lblLinesXls, lblPagesXls, lblWordsXls, lblCharsXls, lblCharsSpXls
    ''' and lblAmountXls, which the label shows as "0". The name lblCharsXls is the one that method
    ''' uses.
    ''' </summary>
    Friend WithEvents lblLinesXls As System.Windows.Forms.Label
    Friend WithEvents lblCharsSpXls As System.Windows.Forms.Label
    Friend WithEvents lblCharsXls As System.Windows.Forms.Label
    Friend WithEvents lblPagesXls As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents lblWordsXls As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents lblAmountXls As System.Windows.Forms.Label
    ''' <summary>
    ''' Like lblFilesDoc, this label is left out of ResetCounters, so its text carries over from one
    ''' run to the next.
    ''' </summary>
    Friend WithEvents lblFilesXls As System.Windows.Forms.Label

End Class
