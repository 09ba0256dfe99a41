' Declares the controls of MainForm as fields: option check boxes, a two-page tab control, a main
' tool strip of command buttons and separators, a status strip with a label, group boxes, panels,
' labels, buttons, an image list and a rich text box. Every field is WithEvents, so any method of
' the partial class can handle its events with a Handles clause, and assigning a new control to a
' field moves those handlers onto it. No control is created here, so each field stays Nothing
' until assigned, and touching it before then throws a NullReferenceException. Friend fields are
' visible to the whole assembly, Private ones only inside MainForm.
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents panel17 As System.Windows.Forms.Panel
    Friend WithEvents lblCharsSp As System.Windows.Forms.Label
    Friend WithEvents lblCharsSpCap As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike most fields here these check boxes are Private, as are chkExcelShapes and checkBox6
    ''' below, so code outside MainForm cannot read or set them.
    ''' </summary>
    Private WithEvents chkTextFrame As System.Windows.Forms.CheckBox
    Private WithEvents chkFooter As System.Windows.Forms.CheckBox
    Private WithEvents chkHeader As System.Windows.Forms.CheckBox
    Private WithEvents chkFootNote As System.Windows.Forms.CheckBox
    Private WithEvents chkCharSpaces As System.Windows.Forms.CheckBox
    Private WithEvents chkEndNote As System.Windows.Forms.CheckBox
    Private WithEvents chkComment As System.Windows.Forms.CheckBox
    Friend WithEvents tabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tlsMain As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' The order of these declarations does not set the order of the buttons and separators on
    ''' tlsMain.
    ''' </summary>
    Friend WithEvents cmdAddFiles As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdAddFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdRemoveSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdStartCounting As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdSetting As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSaveReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' A ToolStripStatusLabel is an item of statusStrip1 rather than a Control, so it has no window
    ''' handle or Controls collection of its own.
    ''' </summary>
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents chkExcelShapes As System.Windows.Forms.CheckBox
    Friend WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllowResizing As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllSorting As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Private WithEvents checkBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents groupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' An ImageList only stores images, which other controls show by index or key.
    ''' </summary>
    Friend WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnExportStats As System.Windows.Forms.Button
    Friend WithEvents txtTemp As System.Windows.Forms.RichTextBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents grpStats As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents panelReport As System.Windows.Forms.Panel
    Friend WithEvents panel19 As System.Windows.Forms.Panel
End Class
