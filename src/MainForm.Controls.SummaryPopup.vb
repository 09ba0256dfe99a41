' Declares controls for a form, split across parts of one Partial class, and holds four click
' handlers that each call a browse routine and then write the same string-table text to
' lblStatusPro. Because MainForm is Partial, these fields and handlers join its other parts as a
' single type. No handler has a Handles clause, so each runs only after it is attached with
' AddHandler.
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuSaveOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPreviewReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents exportStatisticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents helpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOnlineHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAboutIt As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declaring a field creates no control: each one stays Nothing until it is assigned, so
    ''' reading one of these before setup raises a NullReferenceException.
    ''' </summary>
    Friend WithEvents grpStatsPopup As System.Windows.Forms.GroupBox
    Friend WithEvents panel89 As System.Windows.Forms.Panel
    Friend WithEvents label68 As System.Windows.Forms.Label
    Friend WithEvents panel90 As System.Windows.Forms.Panel
    Friend WithEvents lblLines1 As System.Windows.Forms.Label
    Friend WithEvents lblCharsSp1 As System.Windows.Forms.Label
    Friend WithEvents lblChars1 As System.Windows.Forms.Label
    Friend WithEvents lblPages1 As System.Windows.Forms.Label
    Friend WithEvents label79 As System.Windows.Forms.Label
    Friend WithEvents lblWords1 As System.Windows.Forms.Label
    Friend WithEvents label81 As System.Windows.Forms.Label
    Friend WithEvents lblAmount1 As System.Windows.Forms.Label
    Friend WithEvents panel91 As System.Windows.Forms.Panel
    Friend WithEvents lblFiles1 As System.Windows.Forms.Label
    Friend WithEvents label84 As System.Windows.Forms.Label
    Friend WithEvents label85 As System.Windows.Forms.Label
    Friend WithEvents panel98 As System.Windows.Forms.Panel
    Friend WithEvents panel99 As System.Windows.Forms.Panel
    Friend WithEvents label86 As System.Windows.Forms.Label
    Friend WithEvents label87 As System.Windows.Forms.Label
    Friend WithEvents panel100 As System.Windows.Forms.Panel
    Friend WithEvents btnExportStats1 As System.Windows.Forms.Button
    Friend WithEvents btnCloseStats1 As System.Windows.Forms.Button
    Friend WithEvents panel101 As System.Windows.Forms.Panel
    Friend WithEvents txtInfo1 As System.Windows.Forms.TextBox
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents panelInfo As System.Windows.Forms.Panel
    ''' <summary>
    ''' These fields are declared from txtInfo9 down to txtInfo2, but declaration order has no
    ''' effect on layout or tab order.
    ''' </summary>
    Friend WithEvents txtInfo9 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo8 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo7 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo6 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo5 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo4 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo3 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These three are Private, so unlike the Friend fields above, only code inside MainForm's
    ''' parts can reach them.
    ''' </summary>
    Private WithEvents panelOtp As System.Windows.Forms.Panel
    Private WithEvents lblProcessStat As System.Windows.Forms.Label
    Private WithEvents label70 As System.Windows.Forms.Label

    ''' <summary>
    ''' Each add handler takes the same two steps, choosing files or a folder first and then
    ''' setting lblStatusPro.
    ''' </summary>
    Private Sub OnAddFilesClick(sender As Object, e As EventArgs)
        BrowseFiles()
        ' Set only after BrowseFiles returns, so this text replaces anything the browse step wrote
        ' to lblStatusPro.
        lblStatusPro.Text = Automation.StringTable.GetString37()
    End Sub

    ''' <summary>
    ''' Mirrors OnAddFilesClick but browses for a folder instead of files.
    ''' </summary>
    Private Sub OnAddFolderClick(sender As Object, e As EventArgs)
        BrowseFolder()
        ' Set only after BrowseFolder returns, so this text replaces anything the browse step
        ' wrote to lblStatusPro.
        lblStatusPro.Text = Automation.StringTable.GetString37()
    End Sub

    ''' <summary>
    ''' Does the same as OnAddFilesClick, so the menu item and the toolbar button leave the same
    ''' result.
    ''' </summary>
    Private Sub OnAddFilesMenuClick(sender As Object, e As EventArgs)
        ' Repeats the two calls rather than calling OnAddFilesClick, so a change to either handler
        ' must be copied to the other to keep their results matching.
        BrowseFiles()
        ' GetString37 is called on each click, so the label shows whatever the string table
        ' returns at that moment.
        lblStatusPro.Text = Automation.StringTable.GetString37()
    End Sub

    ''' <summary>
    ''' Menu counterpart of OnAddFolderClick. Its body is a copy, so edits must be made in both
    ''' places.
    ''' </summary>
    Private Sub OnAddFolderMenuClick(sender As Object, e As EventArgs)
        BrowseFolder()
        lblStatusPro.Text = Automation.StringTable.GetString37()
    End Sub
End Class
