Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents clmFileName As ColumnHeader
    Friend WithEvents clmPath As ColumnHeader
    Friend WithEvents clmWords As ColumnHeader
    Friend WithEvents clmStatus As ColumnHeader
    Friend WithEvents clmLine As ColumnHeader
    Friend WithEvents clmPages As ColumnHeader
    Friend WithEvents clmChars As ColumnHeader
    Friend WithEvents statusText As ToolStripStatusLabel
    Friend WithEvents prgBar As ToolStripProgressBar
    Friend WithEvents toolStripSplitButton1 As ToolStripSplitButton
    Friend WithEvents aboutItToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents registerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents helpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents lstFiles As ListView
    Friend WithEvents cmbRatingUnit As ComboBox
    Friend WithEvents label1 As Label
    Friend WithEvents cmbLineUnit As ComboBox
    Friend WithEvents label3 As Label
    Friend WithEvents cmbPageUnit As ComboBox
    Friend WithEvents label4 As Label
    Friend WithEvents lblFilesCap As Label
    Friend WithEvents lblLinesCap As Label
    Friend WithEvents lblCharsCap As Label
    Friend WithEvents lblWordsCap As Label
    Friend WithEvents lblAmountCap As Label
    Friend WithEvents lblPagesCap As Label
    Friend WithEvents label14 As Label
    Friend WithEvents cmbCurrency As ComboBox
    Private WithEvents chkPages As CheckBox
    Private WithEvents chkLine As CheckBox
    Private WithEvents chkChars As CheckBox
    Friend WithEvents btnExportReport As Button
    Private WithEvents chkAmount As CheckBox
    Friend WithEvents clmAmount As ColumnHeader
    Friend WithEvents label15 As Label
    Friend WithEvents panel9 As Panel
    Friend WithEvents lblMinimize As Label
    Friend WithEvents lblClose As Label
    Friend WithEvents openFileDialog1 As OpenFileDialog
    Friend WithEvents lblAmount As Label
    Friend WithEvents lblPages As Label
    Friend WithEvents lblLines As Label
    Friend WithEvents lblChars As Label
    Friend WithEvents lblWords As Label
    Friend WithEvents lblFiles As Label
    Friend WithEvents panel15 As Panel
    Friend WithEvents panel14 As Panel
    Friend WithEvents panel13 As Panel
    Friend WithEvents panel12 As Panel
    Friend WithEvents panel11 As Panel
    Friend WithEvents folderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents clmCharsSp As ColumnHeader

    'Builds every control that a job of the form uses. Fields that nothing uses stay Nothing.
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.SuspendLayout()

        '--- dialogs, workers, images
        openFileDialog1 = New OpenFileDialog() With {.Multiselect = True}
        folderBrowserDialog1 = New FolderBrowserDialog()
        backgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        myBgWorker = New System.ComponentModel.BackgroundWorker()
        imageList1 = New ImageList(Me._components) With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        For i As Integer = 0 To 6
            imageList1.Images.Add(New Bitmap(16, 16))
        Next

        '--- menu
        mnuMain = New MenuStrip()
        fileToolStripMenuItem = New ToolStripMenuItem("&File")
        mnuAddFiles = New ToolStripMenuItem("Add &files...")
        mnuAddFolders = New ToolStripMenuItem("Add f&older...")
        toolStripSeparator8 = New ToolStripSeparator()
        mnuRemove = New ToolStripMenuItem("&Remove selected")
        mnuEmpty = New ToolStripMenuItem("Remove &all")
        toolStripSeparator9 = New ToolStripSeparator()
        mnuSaveReport = New ToolStripMenuItem("&Save report...")
        mnuExit = New ToolStripMenuItem("E&xit")
        fileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {mnuAddFiles, mnuAddFolders, toolStripSeparator8, mnuRemove, mnuEmpty, toolStripSeparator9, mnuSaveReport, mnuExit})
        toolsToolStripMenuItem1 = New ToolStripMenuItem("&Tools")
        mnuStartCounting = New ToolStripMenuItem("&Start counting")
        toolStripSeparator12 = New ToolStripSeparator()
        mnuReportOption = New ToolStripMenuItem("S&ettings")
        mnuSaveOption = New ToolStripMenuItem("Save &report...")
        toolStripSeparator11 = New ToolStripSeparator()
        mnuPreviewReport = New ToolStripMenuItem("R&ates")
        exportStatisticsToolStripMenuItem = New ToolStripMenuItem("Export s&tatistics...")
        toolsToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {mnuStartCounting, toolStripSeparator12, mnuReportOption, mnuSaveOption, toolStripSeparator11, mnuPreviewReport, exportStatisticsToolStripMenuItem})
        helpToolStripMenuItem1 = New ToolStripMenuItem("&Help")
        mnuOnlineHelp = New ToolStripMenuItem("&Online help")
        mnuRegister = New ToolStripMenuItem("&Register")
        toolStripSeparator13 = New ToolStripSeparator()
        mnuAboutIt = New ToolStripMenuItem("&About")
        helpToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {mnuOnlineHelp, mnuRegister, toolStripSeparator13, mnuAboutIt})
        mnuMain.Items.AddRange(New ToolStripItem() {fileToolStripMenuItem, toolsToolStripMenuItem1, helpToolStripMenuItem1})

        '--- toolbar (text buttons)
        tlsMain = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
        cmdAddFiles = New ToolStripButton("Add files")
        cmdAddFolder = New ToolStripButton("Add folder")
        cmdRemoveSelected = New ToolStripButton("Remove")
        cmdRemoveAll = New ToolStripButton("Remove all")
        toolStripSeparator1 = New ToolStripSeparator()
        cmdStartCounting = New ToolStripButton("Start counting")
        cmdSetting = New ToolStripButton("Settings")
        toolStripSeparator2 = New ToolStripSeparator()
        cmdSaveReport = New ToolStripButton("Save report")
        toolStripSeparator3 = New ToolStripSeparator()
        cmdHelp = New ToolStripButton("Help")
        toolStripSeparator10 = New ToolStripSeparator()
        btnRegister = New ToolStripButton("Register")
        tlsMain.Items.AddRange(New ToolStripItem() {cmdAddFiles, cmdAddFolder, cmdRemoveSelected, cmdRemoveAll, toolStripSeparator1, cmdStartCounting, cmdSetting, toolStripSeparator2, cmdSaveReport, toolStripSeparator3, cmdHelp, toolStripSeparator10, btnRegister})
        For Each item As ToolStripItem In tlsMain.Items
            item.DisplayStyle = ToolStripItemDisplayStyle.Text
        Next

        '--- status strip
        statusStrip1 = New StatusStrip()
        statusText = New ToolStripStatusLabel("Ready") With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        prgBar = New ToolStripProgressBar() With {.Size = New Size(150, 16), .Visible = False}
        toolStripSplitButton1 = New ToolStripSplitButton("Help") With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
        aboutItToolStripMenuItem = New ToolStripMenuItem("About")
        registerToolStripMenuItem = New ToolStripMenuItem("Register")
        helpToolStripMenuItem = New ToolStripMenuItem("Online help")
        toolStripSplitButton1.DropDownItems.AddRange(New ToolStripItem() {aboutItToolStripMenuItem, registerToolStripMenuItem, helpToolStripMenuItem})
        statusStrip1.Items.AddRange(New ToolStripItem() {statusText, prgBar, toolStripSplitButton1})

        '--- file lists (tab names and captions from the string table; tabs are matched by caption)
        tabMain = New TabControl() With {.Dock = DockStyle.Fill}
        BuildFileTab(tabAllFile, Automation.StringTable.GetString496(), Automation.StringTable.GetString478(), lstFiles, clmFileName, clmPath, clmWords, clmLine, clmStatus, clmPages, clmChars, clmAmount, clmCharsSp)
        BuildFileTab(tabWordFiles, Automation.StringTable.GetString497(), Automation.StringTable.GetString498(), lstWordFiles, columnHeader1, columnHeader2, columnHeader3, columnHeader4, columnHeader5, columnHeader6, columnHeader7, columnHeader8, columnHeader9)
        BuildFileTab(tabExcelFiles, Automation.StringTable.GetString500(), Automation.StringTable.GetString501(), lstExcelFiles, columnHeader10, columnHeader11, columnHeader12, columnHeader13, columnHeader14, columnHeader15, columnHeader16, columnHeader17, columnHeader18)
        BuildFileTab(tabPowerPointFiles, Automation.StringTable.GetString503(), Automation.StringTable.GetString504(), lstPowerPointFiles, columnHeader19, columnHeader20, columnHeader21, columnHeader22, columnHeader23, columnHeader24, columnHeader25, columnHeader26, columnHeader27)
        BuildFileTab(tabPublisher, Automation.StringTable.GetString506(), Automation.StringTable.GetString507(), lstPublisherFiles, columnHeader46, columnHeader47, columnHeader48, columnHeader49, columnHeader50, columnHeader51, columnHeader52, columnHeader53, columnHeader54)
        BuildFileTab(tabPDFFiles, Automation.StringTable.GetString509(), Automation.StringTable.GetString510(), lstPDFFiles, columnHeader37, columnHeader38, columnHeader39, columnHeader40, columnHeader41, columnHeader42, columnHeader43, columnHeader44, columnHeader45)
        BuildFileTab(tabOtherFiles, Automation.StringTable.GetString512(), Automation.StringTable.GetString513(), lstOtherFiles, columnHeader28, columnHeader29, columnHeader30, columnHeader31, columnHeader32, columnHeader33, columnHeader34, columnHeader35, columnHeader36)
        tabMain.TabPages.AddRange(New TabPage() {tabAllFile, tabWordFiles, tabExcelFiles, tabPowerPointFiles, tabPublisher, tabPDFFiles, tabOtherFiles})

        '--- totals: one container, one group a list; the tab change brings the chosen one to front
        Dim pnlTotals As New Panel() With {.Dock = DockStyle.Fill, .Margin = New Padding(3, 0, 3, 3)}
        BuildTotals(grpStats, Automation.StringTable.GetString478(), lblFiles, lblWords, lblChars, lblCharsSp, lblLines, lblPages, lblAmount)
        BuildTotals(grpStatsDoc, Automation.StringTable.GetString498(), lblFilesDoc, lblWordsDoc, lblCharactersDoc, lblCharsSpDoc, lblLinesDoc, lblPagesDoc, lblAmountDoc)
        BuildTotals(grpStatsXls, Automation.StringTable.GetString501(), lblFilesXls, lblWordsXls, lblCharsXls, lblCharsSpXls, lblLinesXls, lblPagesXls, lblAmountXls)
        BuildTotals(grpStatsPpt, Automation.StringTable.GetString504(), lblFilesPpt, lblWordsPpt, lblCharsPpt, lblCharsSpPpt, lblLinesPpt, lblPagesPpt, lblAmountPpt)
        BuildTotals(grpStatsPub, Automation.StringTable.GetString507(), lblFilesPub, lblWordsPub, lblCharsPub, lblCharsSpPub, lblLinesPub, lblPagesPub, lblAmountPub)
        BuildTotals(grpStatsPdf, Automation.StringTable.GetString510(), lblFilesPdf, lblWordsPdf, lblCharsPdf, lblCharsSpPdf, lblLinesPdf, lblPagesPdf, lblAmountPdf)
        BuildTotals(grpStatsOther, Automation.StringTable.GetString513(), lblFilesOther, lblWordsOther, lblCharsOther, lblCharsSpOther, lblLinesOther, lblPagesOther, lblAmountOther)
        pnlTotals.Controls.AddRange(New Control() {grpStats, grpStatsDoc, grpStatsXls, grpStatsPpt, grpStatsPub, grpStatsPdf, grpStatsOther})
        grpStats.Visible = True

        '--- rates (tabPage1)
        tabControl1 = New TabControl() With {.Dock = DockStyle.Fill, .Margin = New Padding(3, 0, 3, 3)}
        tabPage1 = New TabPage("Rates") With {.Padding = New Padding(3)}
        txtRate = New DecimalTextBox() With {.Text = Automation.StringTable.GetString265(), .Location = New Point(124, 10), .Size = New Size(60, 20)}
        cmbRatingUnit = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(218, 9), .Size = New Size(150, 21)}
        cmbRatingUnit.Items.AddRange(New Object() {Automation.StringTable.GetString155(), Automation.StringTable.GetString182(), Automation.StringTable.GetString183(), Automation.StringTable.GetString156(), Automation.StringTable.GetString158()})
        cmbCurrency = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(446, 9), .Size = New Size(70, 21)}
        cmbCurrency.Items.AddRange(New Object() {"USD", "EUR", "GBP", "CHF", "JPY", "CAD", "AUD"})
        txtLine = New DecimalTextBox() With {.Text = "55", .Location = New Point(124, 40), .Size = New Size(60, 20)}
        cmbLineUnit = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(218, 39), .Size = New Size(150, 21)}
        cmbLineUnit.Items.AddRange(New Object() {Automation.StringTable.GetString182(), Automation.StringTable.GetString161(), Automation.StringTable.GetString155()})
        txtPage = New DecimalTextBox() With {.Text = "1024", .Location = New Point(124, 70), .Size = New Size(60, 20)}
        cmbPageUnit = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(218, 69), .Size = New Size(150, 21)}
        cmbPageUnit.Items.AddRange(New Object() {Automation.StringTable.GetString182(), Automation.StringTable.GetString161(), Automation.StringTable.GetString155(), Automation.StringTable.GetString187()})
        txtTax = New DecimalTextBox() With {.Text = "0", .Location = New Point(124, 100), .Size = New Size(60, 20)}
        txtDiscount = New DecimalTextBox() With {.Text = "0", .Location = New Point(308, 100), .Size = New Size(60, 20)}
        cmdRefreshAmount = New Button() With {.Text = "Refresh amounts", .Location = New Point(8, 130), .Size = New Size(176, 26)}
        cmdRefreshReport = New Button() With {.Text = "Refresh lines and pages", .Location = New Point(192, 130), .Size = New Size(176, 26)}
        grpButtons = New Panel() With {.Location = New Point(4, 164), .Size = New Size(520, 32)}
        btnExportReport = New Button() With {.Text = "Save report...", .Location = New Point(4, 2), .Size = New Size(140, 28)}
        btnExportStats = New Button() With {.Text = "Statistics...", .Location = New Point(152, 2), .Size = New Size(140, 28)}
        btnOpenCleaner = New Button() With {.Text = "Cleaner...", .Location = New Point(300, 2), .Size = New Size(140, 28)}
        grpButtons.Controls.AddRange(New Control() {btnExportReport, btnExportStats, btnOpenCleaner})
        tabPage1.Controls.AddRange(New Control() {
            Caption("Rate:", 8, 13, 112), txtRate, Caption("per", 188, 13, 28), cmbRatingUnit,
            Caption("Currency:", 378, 13, 66), cmbCurrency,
            Caption("A line is:", 8, 43, 112), txtLine, cmbLineUnit,
            Caption("A page is:", 8, 73, 112), txtPage, cmbPageUnit,
            Caption("Tax %:", 8, 103, 112), txtTax, Caption("Discount %:", 218, 103, 88), txtDiscount,
            cmdRefreshAmount, cmdRefreshReport, grpButtons})

        '--- settings (tabPage2)
        tabPage2 = New TabPage("Settings") With {.Padding = New Padding(3)}
        groupBox2 = New GroupBox() With {.Text = "Word: count also", .Location = New Point(6, 4), .Size = New Size(262, 96)}
        chkTextFrame = New CheckBox() With {.Text = "Text frames", .Checked = True, .Location = New Point(10, 18), .Size = New Size(120, 22)}
        chkHeader = New CheckBox() With {.Text = "Headers", .Checked = True, .Location = New Point(10, 42), .Size = New Size(120, 22)}
        chkFooter = New CheckBox() With {.Text = "Footers", .Checked = True, .Location = New Point(10, 66), .Size = New Size(120, 22)}
        chkFootNote = New CheckBox() With {.Text = "Footnotes", .Checked = True, .Location = New Point(136, 18), .Size = New Size(120, 22)}
        chkEndNote = New CheckBox() With {.Text = "Endnotes", .Checked = True, .Location = New Point(136, 42), .Size = New Size(120, 22)}
        chkComment = New CheckBox() With {.Text = "Comments", .Location = New Point(136, 66), .Size = New Size(120, 22)}
        groupBox2.Controls.AddRange(New Control() {chkTextFrame, chkHeader, chkFooter, chkFootNote, chkEndNote, chkComment})
        groupBox3 = New GroupBox() With {.Text = "Excel and PowerPoint: count also", .Location = New Point(6, 104), .Size = New Size(262, 72)}
        chkExcelShapes = New CheckBox() With {.Text = "Excel: text in shapes", .Location = New Point(10, 18), .Size = New Size(246, 22)}
        chkOtherSlides = New CheckBox() With {.Text = "PowerPoint: masters and notes", .Location = New Point(10, 42), .Size = New Size(246, 22)}
        groupBox3.Controls.AddRange(New Control() {chkExcelShapes, chkOtherSlides})
        groupBox4 = New GroupBox() With {.Text = "General", .Location = New Point(274, 4), .Size = New Size(250, 120)}
        chkAuto = New CheckBox() With {.Text = "Count right after adding", .Location = New Point(10, 18), .Size = New Size(234, 22)}
        chkAllSorting = New CheckBox() With {.Text = "Sort by clicking a column", .Checked = True, .Location = New Point(10, 42), .Size = New Size(234, 22)}
        chkAllowResizing = New CheckBox() With {.Text = "Allow resizing columns", .Location = New Point(10, 66), .Size = New Size(234, 22)}
        chkShowSer = New CheckBox() With {.Text = "Show search options for folders", .Checked = True, .Location = New Point(10, 90), .Size = New Size(234, 22)}
        groupBox4.Controls.AddRange(New Control() {chkAuto, chkAllSorting, chkAllowResizing, chkShowSer})
        tabPage2.Controls.AddRange(New Control() {groupBox2, groupBox3, groupBox4})
        tabControl1.TabPages.AddRange(New TabPage() {tabPage1, tabPage2})

        '--- start and exit buttons
        Dim pnlActions As New Panel() With {.Dock = DockStyle.Fill, .Margin = New Padding(3, 22, 3, 3)}
        btnStartCounting = New Button() With {.Text = "Start counting", .Location = New Point(4, 4), .Size = New Size(126, 44)}
        cmdExit = New Button() With {.Text = "Exit", .Location = New Point(4, 56), .Size = New Size(126, 28)}
        lblClose = New Label() With {.Text = "Close", .Location = New Point(4, 92), .Size = New Size(126, 20), .TextAlign = ContentAlignment.MiddleCenter, .ForeColor = Color.Blue, .Cursor = Cursors.Hand}
        pnlActions.Controls.AddRange(New Control() {btnStartCounting, cmdExit, lblClose})

        '--- main content: the lists above; totals, rates/settings and buttons below
        tblMain = New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 3, .RowCount = 2}
        tblMain.SuspendLayout()
        tblMain.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 310.0F))
        tblMain.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        tblMain.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 140.0F))
        tblMain.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        tblMain.RowStyles.Add(New RowStyle(SizeType.Absolute, 245.0F))
        tblMain.Controls.Add(tabMain, 0, 0)
        tblMain.SetColumnSpan(tabMain, 3)
        tblMain.Controls.Add(pnlTotals, 0, 1)
        tblMain.Controls.Add(tabControl1, 1, 1)
        tblMain.Controls.Add(pnlActions, 2, 1)

        '--- panels over the form (direct children of the form; the code centres and shows them)
        panelSearchDir = NewOverlay(400, 420)
        lblSelectedDir = New Label() With {.Location = New Point(10, 52), .Size = New Size(378, 34), .BorderStyle = BorderStyle.Fixed3D, .AutoEllipsis = True}
        groupBox1 = New GroupBox() With {.Text = "File types", .Location = New Point(10, 92), .Size = New Size(378, 170)}
        chkWordFiles = New CheckBox() With {.Text = "Word (*.doc*)", .Location = New Point(12, 20), .Size = New Size(170, 22)}
        chkExcelFiles = New CheckBox() With {.Text = "Excel (*.xls*)", .Location = New Point(190, 20), .Size = New Size(170, 22)}
        chkPowerpointFiles = New CheckBox() With {.Text = "PowerPoint (*.ppt*)", .Location = New Point(12, 46), .Size = New Size(170, 22)}
        chkTextFiles = New CheckBox() With {.Text = "Text (*.txt)", .Location = New Point(190, 46), .Size = New Size(170, 22)}
        chkPDFFiles = New CheckBox() With {.Text = "PDF (*.pdf)", .Location = New Point(12, 72), .Size = New Size(170, 22)}
        chkPublisherFiles = New CheckBox() With {.Text = "Publisher (*.pub)", .Location = New Point(190, 72), .Size = New Size(170, 22)}
        chkAllFilesSerOn = New CheckBox() With {.Text = "All files (*.*)", .Checked = True, .Location = New Point(12, 98), .Size = New Size(300, 22)}
        chkLoadOnly = New CheckBox() With {.Text = "Load only:", .Location = New Point(12, 132), .Size = New Size(100, 22)}
        cmbLoadOnly = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Enabled = False, .Location = New Point(120, 132), .Size = New Size(150, 21)}
        cmbLoadOnly.Items.AddRange(New Object() {"*.rtf", "*.odt", "*.htm*", "*.csv", "*.xml"})
        groupBox1.Controls.AddRange(New Control() {chkWordFiles, chkExcelFiles, chkPowerpointFiles, chkTextFiles, chkPDFFiles, chkPublisherFiles, chkAllFilesSerOn, chkLoadOnly, cmbLoadOnly})
        Dim grpScope As New GroupBox() With {.Text = "Search in", .Location = New Point(10, 270), .Size = New Size(378, 80)}
        optNativeDirectory = New RadioButton() With {.Text = "This folder only", .Checked = True, .Location = New Point(12, 20), .Size = New Size(350, 22)}
        optAllDirectories = New RadioButton() With {.Text = "This folder and all its subfolders", .Location = New Point(12, 46), .Size = New Size(350, 22)}
        grpScope.Controls.AddRange(New Control() {optNativeDirectory, optAllDirectories})
        btnLoadFiles = New Button() With {.Text = "Load", .Location = New Point(10, 372), .Size = New Size(120, 30)}
        btnChangeFolder = New Button() With {.Text = "Change folder...", .Location = New Point(139, 372), .Size = New Size(120, 30)}
        btnCancelSer = New Button() With {.Text = "Cancel", .Location = New Point(268, 372), .Size = New Size(120, 30)}
        panelSearchDir.Controls.AddRange(New Control() {Title("Add a folder", 400), Caption("Folder:", 10, 34, 200), lblSelectedDir, groupBox1, grpScope, btnLoadFiles, btnChangeFolder, btnCancelSer})

        panelFileProcessing = NewOverlay(250, 250)
        lblStatusPro = New Label() With {.Location = New Point(10, 44), .Size = New Size(228, 96), .TextAlign = ContentAlignment.MiddleCenter}
        pb1 = New ProgressBar() With {.Location = New Point(10, 150), .Size = New Size(228, 22)}
        cmdStop = New Button() With {.Text = "Stop", .Location = New Point(75, 196), .Size = New Size(100, 30)}
        panelFileProcessing.Controls.AddRange(New Control() {Title("Please wait", 250), lblStatusPro, pb1, cmdStop})

        panelReport = NewOverlay(300, 300)
        optDocReport = New RadioButton() With {.Text = "Word document", .Checked = True, .Location = New Point(20, 62), .Size = New Size(260, 22)}
        optXlReport = New RadioButton() With {.Text = "Excel workbook", .Location = New Point(20, 86), .Size = New Size(260, 22)}
        chkActiveListReport = New CheckBox() With {.Text = "Open list only", .Location = New Point(20, 144), .Size = New Size(260, 22)}
        chkAllFilesReport = New CheckBox() With {.Text = "All files", .Checked = True, .Location = New Point(20, 168), .Size = New Size(260, 22)}
        btnOpenReport = New Button() With {.Text = "Save", .Location = New Point(40, 244), .Size = New Size(100, 30)}
        btnCancelReport = New Button() With {.Text = "Cancel", .Location = New Point(158, 244), .Size = New Size(100, 30)}
        panelReport.Controls.AddRange(New Control() {Title("Save report", 300), Caption("Save as:", 10, 40, 200), optDocReport, optXlReport, Caption("Files in the report:", 10, 122, 200), chkActiveListReport, chkAllFilesReport, btnOpenReport, btnCancelReport})

        panelStats = NewOverlay(300, 300)
        optNotepadStats = New RadioButton() With {.Text = "Text file (Notepad)", .Location = New Point(20, 36), .Size = New Size(260, 22)}
        optWordStats = New RadioButton() With {.Text = "Rich text (WordPad, Word)", .Location = New Point(20, 58), .Size = New Size(260, 22)}
        optBrowserStats = New RadioButton() With {.Text = "Web page (browser)", .Checked = True, .Location = New Point(20, 80), .Size = New Size(260, 22)}
        txtFinalTax = New DecimalTextBox() With {.Text = "0", .Location = New Point(120, 112), .Size = New Size(60, 20)}
        txtFinalDiscount = New DecimalTextBox() With {.Text = "0", .Location = New Point(120, 140), .Size = New Size(60, 20)}
        chkActiveListStats = New CheckBox() With {.Text = "Open list only", .Location = New Point(20, 174), .Size = New Size(260, 22)}
        chkAllFilesStats = New CheckBox() With {.Text = "All files", .Checked = True, .Location = New Point(20, 198), .Size = New Size(260, 22)}
        btnOpenStats = New Button() With {.Text = "Export", .Location = New Point(40, 250), .Size = New Size(100, 30)}
        btnCancelStats = New Button() With {.Text = "Cancel", .Location = New Point(158, 250), .Size = New Size(100, 30)}
        panelStats.Controls.AddRange(New Control() {Title("Export statistics", 300), optNotepadStats, optWordStats, optBrowserStats, Caption("Tax %:", 20, 115, 96), txtFinalTax, Caption("Discount %:", 20, 143, 96), txtFinalDiscount, chkActiveListStats, chkAllFilesStats, btnOpenStats, btnCancelStats})

        panelExit = NewOverlay(250, 250)
        btnExitCancel = New Button() With {.Text = "Cancel", .Location = New Point(20, 190), .Size = New Size(95, 30)}
        btnExit = New Button() With {.Text = "Exit", .Location = New Point(133, 190), .Size = New Size(95, 30)}
        Dim lblExitQuestion As Label = Caption("Exit the word counter now?", 10, 50, 228)
        lblExitQuestion.Size = New Size(228, 100)
        lblExitQuestion.TextAlign = ContentAlignment.MiddleCenter
        panelExit.Controls.AddRange(New Control() {Title("Exit", 250), lblExitQuestion, btnExitCancel, btnExit})

        panelRC = NewOverlay(300, 250)
        optRemoveErrorRC = New RadioButton() With {.Text = "Rows whose count failed", .Checked = True, .Location = New Point(20, 68), .Size = New Size(260, 22)}
        optRemoveZeroRC = New RadioButton() With {.Text = "Rows with no words", .Location = New Point(20, 94), .Size = New Size(260, 22)}
        btnClean = New Button() With {.Text = "Clean", .Location = New Point(40, 196), .Size = New Size(100, 30)}
        btnCancelCleaner = New Button() With {.Text = "Cancel", .Location = New Point(158, 196), .Size = New Size(100, 30)}
        panelRC.Controls.AddRange(New Control() {Title("Cleaner", 300), Caption("Remove from the lists:", 10, 40, 260), optRemoveErrorRC, optRemoveZeroRC, btnClean, btnCancelCleaner})

        '--- summary after counting
        grpStatsPopup = New GroupBox() With {.Text = "Counting finished", .Size = New Size(420, 330), .Location = New Point(290, 175), .Anchor = AnchorStyles.None, .Visible = False, .BackColor = SystemColors.Control}
        lblFiles1 = New Label() : lblWords1 = New Label() : lblChars1 = New Label() : lblCharsSp1 = New Label()
        lblLines1 = New Label() : lblPages1 = New Label() : lblAmount1 = New Label()
        label81 = New Label() With {.Text = "Amount:"}
        AddValueRows(grpStatsPopup, 10, 24, 120, 80, New Label() {Caption("Files counted:"), Caption("Words:"), Caption("Characters:"), Caption("With spaces:"), Caption("Lines:"), Caption("Pages:"), label81}, New Label() {lblFiles1, lblWords1, lblChars1, lblCharsSp1, lblLines1, lblPages1, lblAmount1})
        txtInfo1 = New TextBox() : txtInfo2 = New TextBox() : txtInfo3 = New TextBox() : txtInfo4 = New TextBox() : txtInfo5 = New TextBox()
        txtInfo6 = New TextBox() : txtInfo7 = New TextBox() : txtInfo8 = New TextBox() : txtInfo9 = New TextBox()
        Dim infoBoxes() As TextBox = {txtInfo9, txtInfo8, txtInfo7, txtInfo6, txtInfo5, txtInfo4, txtInfo3, txtInfo2, txtInfo1}
        For i As Integer = 0 To infoBoxes.Length - 1
            infoBoxes(i).ReadOnly = True
            infoBoxes(i).TabStop = False
            infoBoxes(i).Location = New Point(218, 22 + i * 27)
            infoBoxes(i).Size = New Size(192, 20)
        Next
        grpStatsPopup.Controls.AddRange(infoBoxes)
        btnExportStats1 = New Button() With {.Text = "Export statistics...", .Location = New Point(148, 286), .Size = New Size(150, 30)}
        btnCloseStats1 = New Button() With {.Text = "Close", .Location = New Point(306, 286), .Size = New Size(100, 30)}
        grpStatsPopup.Controls.AddRange(New Control() {btnExportStats1, btnCloseStats1})

        '--- start hint over the list area
        panelOtp = New Panel() With {.Size = New Size(420, 90), .Location = New Point(290, 190), .Anchor = AnchorStyles.None, .BorderStyle = BorderStyle.FixedSingle, .BackColor = SystemColors.Info}
        lblProcessStat = New Label() With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "Add files or a folder to start counting.", .Font = New Font(Me.Font.FontFamily, 11.0F)}
        panelOtp.Controls.Add(lblProcessStat)

        txtTemp = New RichTextBox() With {.Visible = False, .Size = New Size(100, 50)}

        '--- form
        Me.ClientSize = New Size(1000, 680)
        Me.MinimumSize = New Size(900, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Word Counter"
        Me.MainMenuStrip = mnuMain
        Me.Controls.AddRange(New Control() {grpStatsPopup, panelSearchDir, panelFileProcessing, panelReport, panelStats, panelExit, panelRC, panelOtp, txtTemp, tblMain, statusStrip1, tlsMain, mnuMain})

        '--- handlers
        AddHandler cmdAddFiles.Click, AddressOf OnAddFilesClick
        AddHandler cmdAddFolder.Click, AddressOf OnAddFolderClick
        AddHandler cmdRemoveSelected.Click, AddressOf OnRemoveSelectedClick
        AddHandler cmdRemoveAll.Click, AddressOf OnRemoveAllClick
        AddHandler cmdStartCounting.Click, AddressOf OnStartCountingClick
        AddHandler cmdSetting.Click, AddressOf SelectSecondTab
        AddHandler cmdSaveReport.Click, AddressOf OnSaveReportClick
        AddHandler cmdHelp.Click, AddressOf ShowHelpWindow
        AddHandler btnRegister.Click, AddressOf OpenRegisterLink
        AddHandler mnuAddFiles.Click, AddressOf OnAddFilesMenuClick
        AddHandler mnuAddFolders.Click, AddressOf OnAddFolderMenuClick
        AddHandler mnuRemove.Click, AddressOf OnRemoveSelectedMenuClick
        AddHandler mnuEmpty.Click, AddressOf OnRemoveAllMenuClick
        AddHandler mnuSaveReport.Click, AddressOf OnSaveReportMenuClick
        AddHandler mnuExit.Click, AddressOf CloseForm
        AddHandler mnuStartCounting.Click, AddressOf OnStartCountingMenuClick
        AddHandler mnuReportOption.Click, AddressOf SelectSecondTabAlt
        AddHandler mnuSaveOption.Click, AddressOf OnToolsSaveReportClick
        AddHandler mnuPreviewReport.Click, AddressOf SelectFirstTab
        AddHandler exportStatisticsToolStripMenuItem.Click, AddressOf OnExportStatisticsClick
        AddHandler mnuOnlineHelp.Click, AddressOf OpenSupportLink
        AddHandler mnuRegister.Click, AddressOf OpenRegisterLink
        AddHandler mnuAboutIt.Click, AddressOf ShowHelpWindow
        AddHandler aboutItToolStripMenuItem.Click, AddressOf ShowHelpWindow
        AddHandler registerToolStripMenuItem.Click, AddressOf OpenRegisterLink
        AddHandler helpToolStripMenuItem.Click, AddressOf OpenSupportLink
        AddHandler btnStartCounting.Click, AddressOf OnStartCountingButtonClick
        AddHandler btnExportReport.Click, AddressOf OnExportReportClick
        AddHandler btnExportStats.Click, AddressOf OnExportStatsClick
        AddHandler cmdRefreshAmount.Click, AddressOf RecalculateAllAmounts
        AddHandler cmdRefreshReport.Click, AddressOf RecalculateAllLinesAndPages
        AddHandler cmdExit.Click, AddressOf ShowExitPanel
        AddHandler lblClose.Click, AddressOf CancelAndClose
        AddHandler btnLoadFiles.Click, AddressOf OnConfirmScanClick
        AddHandler btnCancelSer.Click, AddressOf HideSearchPanelAndEnable
        AddHandler btnChangeFolder.Click, AddressOf HideSearchPanelAndBrowse
        AddHandler chkWordFiles.CheckedChanged, AddressOf OnWordFilesCheckedChanged
        AddHandler chkExcelFiles.CheckedChanged, AddressOf OnExcelFilesCheckedChanged
        AddHandler chkPowerpointFiles.CheckedChanged, AddressOf OnPowerPointFilesCheckedChanged
        AddHandler chkTextFiles.CheckedChanged, AddressOf OnTextFilesCheckedChanged
        AddHandler chkPDFFiles.CheckedChanged, AddressOf OnPdfFilesCheckedChanged
        AddHandler chkPublisherFiles.CheckedChanged, AddressOf OnPublisherFilesCheckedChanged
        AddHandler chkLoadOnly.CheckedChanged, AddressOf EnableComboWhenChecked
        AddHandler chkAllFilesSerOn.CheckedChanged, AddressOf ClearOthersWhenChecked
        AddHandler btnOpenStats.Click, AddressOf OnOpenStatsClick
        AddHandler btnCancelStats.Click, AddressOf HideStatsPanelAndEnable
        AddHandler chkActiveListStats.CheckedChanged, AddressOf MirrorActiveListStatsCheck
        AddHandler chkAllFilesStats.CheckedChanged, AddressOf ResetTabWhenAllFilesStatsChecked
        AddHandler btnOpenReport.Click, AddressOf OnOpenReportClick
        AddHandler chkActiveListReport.CheckedChanged, AddressOf MirrorActiveListReportCheck
        AddHandler chkAllFilesReport.CheckedChanged, AddressOf ResetTabWhenAllFilesReportChecked
        AddHandler btnCancelReport.Click, Sub(sender As Object, e As EventArgs)
                                              panelReport.Visible = False
                                              grpButtons.Enabled = True
                                          End Sub
        AddHandler cmdStop.Click, AddressOf ConfirmStop
        AddHandler btnExitCancel.Click, AddressOf HideExitPanelAndEnable
        AddHandler btnExit.Click, AddressOf KillCurrentProcess
        AddHandler btnCloseStats1.Click, AddressOf HideSummaryAndEnable
        AddHandler btnExportStats1.Click, AddressOf OnExportStatisticsClick
        AddHandler btnClean.Click, AddressOf OnCleanClick
        AddHandler btnOpenCleaner.Click, Sub(sender As Object, e As EventArgs)
                                             panelRC.Left = (Me.ClientSize.Width - panelRC.Width) \ 2
                                             panelRC.Top = (Me.ClientSize.Height - panelRC.Height) \ 2
                                             panelRC.BringToFront()
                                             panelRC.Visible = True
                                         End Sub
        AddHandler btnCancelCleaner.Click, Sub(sender As Object, e As EventArgs) panelRC.Visible = False
        AddHandler tabMain.SelectedIndexChanged, AddressOf UpdateTabCheckStates
        AddHandler lstFiles.ColumnClick, AddressOf OnAllItemsColumnClick
        AddHandler lstWordFiles.ColumnClick, AddressOf OnWordColumnClick
        AddHandler lstExcelFiles.ColumnClick, AddressOf OnExcelColumnClick
        AddHandler lstPowerPointFiles.ColumnClick, AddressOf OnPowerPointColumnClick
        AddHandler lstPDFFiles.ColumnClick, AddressOf OnPdfColumnClick
        AddHandler lstOtherFiles.ColumnClick, AddressOf OnOtherColumnClick
        For Each list As ListView In New ListView() {lstFiles, lstWordFiles, lstExcelFiles, lstPowerPointFiles, lstPublisherFiles, lstPDFFiles, lstOtherFiles}
            AddHandler list.ColumnWidthChanging, AddressOf OnColumnWidthChanging
        Next
        AddHandler lstFiles.MouseDoubleClick, AddressOf OpenSelectedItemLink
        AddHandler txtRate.Leave, AddressOf DefaultEmptyRate
        AddHandler txtLine.Leave, AddressOf DefaultEmptyLineLength
        AddHandler txtPage.Leave, AddressOf DefaultEmptyPageLength
        AddHandler txtFinalTax.Leave, AddressOf DefaultEmptyFinalTax
        AddHandler txtFinalDiscount.Leave, AddressOf DefaultEmptyFinalDiscount
        AddHandler txtTax.Leave, AddressOf DefaultEmptyTax
        AddHandler txtDiscount.Leave, AddressOf DefaultEmptyDiscount
        AddHandler txtTax.TextChanged, AddressOf CopyTaxToFinalTax
        AddHandler txtFinalTax.TextChanged, AddressOf CopyFinalTaxToTax
        AddHandler txtDiscount.TextChanged, AddressOf CopyDiscountToFinalDiscount
        AddHandler txtFinalDiscount.TextChanged, AddressOf CopyFinalDiscountToDiscount
        AddHandler backgroundWorker1.DoWork, AddressOf OnLoadWorkerDoWork
        AddHandler myBgWorker.DoWork, AddressOf OnWorkerDoWork

        cmbRatingUnit.SelectedIndex = 0 : cmbLineUnit.SelectedIndex = 0 : cmbPageUnit.SelectedIndex = 0
        cmbCurrency.SelectedIndex = 0 : cmbLoadOnly.SelectedIndex = 0
        tblMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    'One tab of tabMain with its list: nine columns in the order of the sub-items.
    Private Sub BuildFileTab(ByRef page As TabPage, pageName As String, pageText As String, ByRef list As ListView,
                             ByRef c0 As ColumnHeader, ByRef c1 As ColumnHeader, ByRef c2 As ColumnHeader, ByRef c3 As ColumnHeader, ByRef c4 As ColumnHeader,
                             ByRef c5 As ColumnHeader, ByRef c6 As ColumnHeader, ByRef c7 As ColumnHeader, ByRef c8 As ColumnHeader)
        page = New TabPage() With {.Name = pageName, .Text = pageText}
        list = New ListView() With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = True, .HideSelection = False, .SmallImageList = imageList1}
        c0 = New ColumnHeader() With {.Text = "File name", .Width = 226}
        c1 = New ColumnHeader() With {.Text = "Path", .Width = 150}
        c2 = New ColumnHeader() With {.Text = "Words", .Width = 65, .TextAlign = HorizontalAlignment.Right}
        c3 = New ColumnHeader() With {.Text = "Lines", .Width = 60, .TextAlign = HorizontalAlignment.Right}
        c4 = New ColumnHeader() With {.Text = "Status", .Width = 80}
        c5 = New ColumnHeader() With {.Text = "Pages", .Width = 55, .TextAlign = HorizontalAlignment.Right}
        c6 = New ColumnHeader() With {.Text = "Characters", .Width = 75, .TextAlign = HorizontalAlignment.Right}
        c7 = New ColumnHeader() With {.Text = "Amount", .Width = 65, .TextAlign = HorizontalAlignment.Right}
        c8 = New ColumnHeader() With {.Text = "With spaces", .Width = 80, .TextAlign = HorizontalAlignment.Right}
        list.Columns.AddRange(New ColumnHeader() {c0, c1, c2, c3, c4, c5, c6, c7, c8})
        page.Controls.Add(list)
    End Sub

    'One totals group (hidden), its seven value labels reading "0" beside their captions.
    Private Sub BuildTotals(ByRef grp As GroupBox, listName As String, ByRef files As Label, ByRef words As Label, ByRef chars As Label,
                            ByRef charsSp As Label, ByRef lines As Label, ByRef pages As Label, ByRef amount As Label)
        grp = New GroupBox() With {.Text = "Totals: " & listName, .Dock = DockStyle.Fill, .Visible = False}
        files = New Label() : words = New Label() : chars = New Label() : charsSp = New Label()
        lines = New Label() : pages = New Label() : amount = New Label()
        AddValueRows(grp, 10, 22, 170, 110, New Label() {Caption("Files:"), Caption("Words:"), Caption("Characters:"), Caption("Characters (with spaces):"), Caption("Lines:"), Caption("Pages:"), Caption("Amount:")},
                     New Label() {files, words, chars, charsSp, lines, pages, amount})
    End Sub

    Private Sub AddValueRows(parent As Control, x As Integer, y As Integer, captionWidth As Integer, valueWidth As Integer, captions As Label(), values As Label())
        For i As Integer = 0 To values.Length - 1
            captions(i).Location = New Point(x, y + i * 28)
            captions(i).Size = New Size(captionWidth, 22)
            captions(i).TextAlign = ContentAlignment.MiddleLeft
            values(i).Text = "0"
            values(i).Location = New Point(x + captionWidth, y + i * 28)
            values(i).Size = New Size(valueWidth, 22)
            values(i).TextAlign = ContentAlignment.MiddleRight
            values(i).BorderStyle = BorderStyle.Fixed3D
            parent.Controls.Add(captions(i))
            parent.Controls.Add(values(i))
        Next
    End Sub

    Private Function Caption(text As String, Optional x As Integer = 0, Optional y As Integer = 0, Optional width As Integer = 100) As Label
        Return New Label() With {.Text = text, .Location = New Point(x, y), .Size = New Size(width, 18)}
    End Function

    Private Function Title(text As String, panelWidth As Integer) As Label
        Return New Label() With {.Text = text, .Location = New Point(8, 8), .Size = New Size(panelWidth - 18, 22), .Font = New Font(Me.Font, FontStyle.Bold)}
    End Function

    Private Function NewOverlay(width As Integer, height As Integer) As Panel
        Return New Panel() With {.Size = New Size(width, height), .BorderStyle = BorderStyle.FixedSingle, .Visible = False}
    End Function
End Class
