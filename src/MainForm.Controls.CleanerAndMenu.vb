' Declares, as form fields, the controls behind a cleaner panel (two radio-button options with
' clean and cancel buttons), a main menu strip with file and tools items, two decimal entry boxes,
' a check box and several layout panels; the class holds declarations only and runs no logic.
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Each field is Friend, so other code in the assembly can reach it, and WithEvents, so methods
    ''' can attach to it with Handles clauses; assigning a new control to a field moves those
    ''' handlers to that control.
    ''' </summary>
    Friend WithEvents panel84 As Panel
    Friend WithEvents panel83 As Panel
    Friend WithEvents panel74 As Panel
    Friend WithEvents txtFinalDiscount As DecimalTextBox
    Friend WithEvents txtFinalTax As DecimalTextBox
    Friend WithEvents label65 As Label
    Friend WithEvents label66 As Label
    Friend WithEvents panel86 As Panel
    Friend WithEvents tableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents tableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents panel87 As Panel
    Friend WithEvents chkShowSer As CheckBox
    Friend WithEvents tableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents tableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents btnOpenCleaner As Button
    Friend WithEvents tableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents tableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents panel16 As Panel
    Friend WithEvents panel88 As Panel
    Friend WithEvents panelRC As Panel
    Friend WithEvents panel92 As Panel
    Friend WithEvents panel93 As Panel
    Friend WithEvents panel94 As Panel
    Friend WithEvents panel95 As Panel
    Friend WithEvents panel96 As Panel
    Friend WithEvents btnCancelCleaner As Button
    Friend WithEvents btnClean As Button
    Friend WithEvents panel97 As Panel
    Friend WithEvents label71 As Label
    ''' <summary>
    ''' If these two radio buttons share one parent, Windows Forms lets only one of them be checked
    ''' at a time.
    ''' </summary>
    Friend WithEvents optRemoveErrorRC As RadioButton
    Friend WithEvents optRemoveZeroRC As RadioButton
    Friend WithEvents toolStripSeparator10 As ToolStripSeparator
    Friend WithEvents btnRegister As ToolStripButton
    ''' <summary>
    ''' The menu items declared below appear in this strip only once they are added to its Items
    ''' collection or to a parent item's DropDownItems collection.
    ''' </summary>
    Friend WithEvents mnuMain As MenuStrip
    Friend WithEvents fileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuAddFiles As ToolStripMenuItem
    Friend WithEvents mnuAddFolders As ToolStripMenuItem
    Friend WithEvents toolStripSeparator8 As ToolStripSeparator
    Friend WithEvents mnuRemove As ToolStripMenuItem
    Friend WithEvents mnuEmpty As ToolStripMenuItem
    Friend WithEvents toolStripSeparator9 As ToolStripSeparator
    Friend WithEvents mnuSaveReport As ToolStripMenuItem
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents toolsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents mnuStartCounting As ToolStripMenuItem
    Friend WithEvents toolStripSeparator12 As ToolStripSeparator
    Friend WithEvents mnuReportOption As ToolStripMenuItem
End Class
