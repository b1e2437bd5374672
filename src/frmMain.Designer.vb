Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnFile = New System.Windows.Forms.Button
        Me.txtDataFile = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtSrcFiles = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSrcServer = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnImageBrowse = New System.Windows.Forms.Button
        Me.txtSrcImages = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSrcData = New System.Windows.Forms.TextBox
        Me.btnSrcBrowse = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSharedServer = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtStartDoc = New System.Windows.Forms.TextBox
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtDestDatabase = New System.Windows.Forms.TextBox
        Me.txtDestSql = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboDepartments = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnConvert = New System.Windows.Forms.Button
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.lblVersion = New System.Windows.Forms.Label
        Me.chkSearch = New System.Windows.Forms.CheckBox
        Me.gbImageOptions = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.radCopy = New System.Windows.Forms.RadioButton
        Me.radMove = New System.Windows.Forms.RadioButton
        Me.radCopySkip = New System.Windows.Forms.RadioButton
        Me.cboDeptImageList = New System.Windows.Forms.ComboBox
        Me.chkSplitImages = New System.Windows.Forms.CheckBox
        Me.chkImages = New System.Windows.Forms.CheckBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveServerSettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.miDocsWithoutImages = New System.Windows.Forms.ToolStripMenuItem
        Me.BalancingReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DocCountReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MarriageLicenseReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TitlesReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.UnitTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParseAddressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConnectionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckDestinationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckSharedConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewConversionLogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveServerSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConnectionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckDestinationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewConversionLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.dlgFile = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtImageSource = New System.Windows.Forms.TextBox
        Me.txtSrcImageServer = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btnDestImage = New System.Windows.Forms.Button
        Me.txtDestImages = New System.Windows.Forms.TextBox
        Me.cboInstruments = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtProjectCounty = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnLog = New System.Windows.Forms.Button
        Me.txtLogFolder = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkBrands = New System.Windows.Forms.CheckBox
        Me.chkConvMilitary = New System.Windows.Forms.CheckBox
        Me.chkDeath = New System.Windows.Forms.CheckBox
        Me.chkBirth = New System.Windows.Forms.CheckBox
        Me.chkML = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkDocs = New System.Windows.Forms.CheckBox
        Me.chkNames = New System.Windows.Forms.CheckBox
        Me.chkLegal = New System.Windows.Forms.CheckBox
        Me.grpAreas = New System.Windows.Forms.GroupBox
        Me.chkCust = New System.Windows.Forms.CheckBox
        Me.chkSubdiv = New System.Windows.Forms.CheckBox
        Me.chkInst = New System.Windows.Forms.CheckBox
        Me.CheckBoxCancel = New System.Windows.Forms.CheckBox
        Me.gbDataMode = New System.Windows.Forms.GroupBox
        Me.chkDataTable = New System.Windows.Forms.CheckBox
        Me.radUpdateDocs = New System.Windows.Forms.RadioButton
        Me.radAddDocs = New System.Windows.Forms.RadioButton
        Me.gbProvider = New System.Windows.Forms.GroupBox
        Me.radTxt = New System.Windows.Forms.RadioButton
        Me.radDb = New System.Windows.Forms.RadioButton
        Me.chkBirthDeath = New System.Windows.Forms.CheckBox
        Me.gbImageOptions.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpAreas.SuspendLayout()
        Me.gbDataMode.SuspendLayout()
        Me.gbProvider.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(598, 151)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(32, 20)
        Me.btnFile.TabIndex = 7
        Me.btnFile.Text = "..."
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'txtDataFile
        '
        Me.txtDataFile.Location = New System.Drawing.Point(26, 152)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.Size = New System.Drawing.Size(567, 20)
        Me.txtDataFile.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 136)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Data File Name:"
        '
        'txtSrcFiles
        '
        Me.txtSrcFiles.Location = New System.Drawing.Point(26, 109)
        Me.txtSrcFiles.Name = "txtSrcFiles"
        Me.txtSrcFiles.Size = New System.Drawing.Size(567, 20)
        Me.txtSrcFiles.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(23, 93)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Data File Location:"
        '
        'txtSrcServer
        '
        Me.txtSrcServer.Location = New System.Drawing.Point(26, 26)
        Me.txtSrcServer.Name = "txtSrcServer"
        Me.txtSrcServer.Size = New System.Drawing.Size(283, 20)
        Me.txtSrcServer.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(23, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Server for Records:"
        '
        'btnImageBrowse
        '
        Me.btnImageBrowse.Location = New System.Drawing.Point(598, 199)
        Me.btnImageBrowse.Name = "btnImageBrowse"
        Me.btnImageBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnImageBrowse.TabIndex = 10
        Me.btnImageBrowse.Text = "..."
        Me.btnImageBrowse.UseVisualStyleBackColor = True
        '
        'txtSrcImages
        '
        Me.txtSrcImages.Location = New System.Drawing.Point(26, 199)
        Me.txtSrcImages.Name = "txtSrcImages"
        Me.txtSrcImages.Size = New System.Drawing.Size(567, 20)
        Me.txtSrcImages.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(23, 183)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Source Image Location:"
        '
        'txtSrcData
        '
        Me.txtSrcData.Location = New System.Drawing.Point(26, 66)
        Me.txtSrcData.Name = "txtSrcData"
        Me.txtSrcData.Size = New System.Drawing.Size(283, 20)
        Me.txtSrcData.TabIndex = 3
        '
        'btnSrcBrowse
        '
        Me.btnSrcBrowse.Location = New System.Drawing.Point(598, 108)
        Me.btnSrcBrowse.Name = "btnSrcBrowse"
        Me.btnSrcBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnSrcBrowse.TabIndex = 4
        Me.btnSrcBrowse.Text = "..."
        Me.btnSrcBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Database for Records:"
        '
        'txtSharedServer
        '
        Me.txtSharedServer.Location = New System.Drawing.Point(338, 26)
        Me.txtSharedServer.Name = "txtSharedServer"
        Me.txtSharedServer.Size = New System.Drawing.Size(288, 20)
        Me.txtSharedServer.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(335, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(135, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Shared Connection Server:"
        '
        'txtStartDoc
        '
        Me.txtStartDoc.Location = New System.Drawing.Point(16, 118)
        Me.txtStartDoc.Name = "txtStartDoc"
        Me.txtStartDoc.Size = New System.Drawing.Size(111, 20)
        Me.txtStartDoc.TabIndex = 9
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(143, 118)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(115, 20)
        Me.txtDate.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Start with Doc #:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(157, 98)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Date:"
        '
        'txtDestDatabase
        '
        Me.txtDestDatabase.Location = New System.Drawing.Point(16, 67)
        Me.txtDestDatabase.Name = "txtDestDatabase"
        Me.txtDestDatabase.Size = New System.Drawing.Size(295, 20)
        Me.txtDestDatabase.TabIndex = 5
        '
        'txtDestSql
        '
        Me.txtDestSql.Location = New System.Drawing.Point(16, 26)
        Me.txtDestSql.Name = "txtDestSql"
        Me.txtDestSql.Size = New System.Drawing.Size(295, 20)
        Me.txtDestSql.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Database"
        '
        'cboDepartments
        '
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Location = New System.Drawing.Point(16, 165)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.Size = New System.Drawing.Size(186, 21)
        Me.cboDepartments.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Server"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Department:"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(14, 531)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(653, 27)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Status..."
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Location = New System.Drawing.Point(541, 498)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(112, 23)
        Me.btnConvert.TabIndex = 5
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(21, 499)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 6
        Me.lblVersion.Text = "Version"
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Location = New System.Drawing.Point(33, 124)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(189, 17)
        Me.chkSearch.TabIndex = 7
        Me.chkSearch.Text = "Search all folders in image location"
        Me.chkSearch.UseVisualStyleBackColor = True
        Me.chkSearch.Visible = False
        '
        'gbImageOptions
        '
        Me.gbImageOptions.Controls.Add(Me.chkSearch)
        Me.gbImageOptions.Controls.Add(Me.GroupBox4)
        Me.gbImageOptions.Location = New System.Drawing.Point(361, 326)
        Me.gbImageOptions.Name = "gbImageOptions"
        Me.gbImageOptions.Size = New System.Drawing.Size(300, 162)
        Me.gbImageOptions.TabIndex = 8
        Me.gbImageOptions.TabStop = False
        Me.gbImageOptions.Text = "Images"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radCopy)
        Me.GroupBox4.Controls.Add(Me.radMove)
        Me.GroupBox4.Controls.Add(Me.radCopySkip)
        Me.GroupBox4.Location = New System.Drawing.Point(20, 19)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(217, 84)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Image File Options"
        '
        'radCopy
        '
        Me.radCopy.AutoSize = True
        Me.radCopy.Checked = True
        Me.radCopy.Location = New System.Drawing.Point(13, 17)
        Me.radCopy.Name = "radCopy"
        Me.radCopy.Size = New System.Drawing.Size(172, 17)
        Me.radCopy.TabIndex = 0
        Me.radCopy.TabStop = True
        Me.radCopy.Text = "Copy, overwrite existing images"
        Me.radCopy.UseVisualStyleBackColor = True
        '
        'radMove
        '
        Me.radMove.AutoSize = True
        Me.radMove.Location = New System.Drawing.Point(13, 63)
        Me.radMove.Name = "radMove"
        Me.radMove.Size = New System.Drawing.Size(88, 17)
        Me.radMove.TabIndex = 10
        Me.radMove.Text = "Move images"
        Me.radMove.UseVisualStyleBackColor = True
        '
        'radCopySkip
        '
        Me.radCopySkip.AutoSize = True
        Me.radCopySkip.Location = New System.Drawing.Point(13, 40)
        Me.radCopySkip.Name = "radCopySkip"
        Me.radCopySkip.Size = New System.Drawing.Size(148, 17)
        Me.radCopySkip.TabIndex = 9
        Me.radCopySkip.Text = "Copy, skip existing images"
        Me.radCopySkip.UseVisualStyleBackColor = True
        '
        'cboDeptImageList
        '
        Me.cboDeptImageList.FormattingEnabled = True
        Me.cboDeptImageList.Location = New System.Drawing.Point(6, 61)
        Me.cboDeptImageList.Name = "cboDeptImageList"
        Me.cboDeptImageList.Size = New System.Drawing.Size(130, 21)
        Me.cboDeptImageList.TabIndex = 13
        '
        'chkSplitImages
        '
        Me.chkSplitImages.AutoSize = True
        Me.chkSplitImages.Location = New System.Drawing.Point(9, 19)
        Me.chkSplitImages.Name = "chkSplitImages"
        Me.chkSplitImages.Size = New System.Drawing.Size(83, 17)
        Me.chkSplitImages.TabIndex = 14
        Me.chkSplitImages.Text = "Split Images"
        Me.chkSplitImages.UseVisualStyleBackColor = True
        '
        'chkImages
        '
        Me.chkImages.AutoSize = True
        Me.chkImages.Location = New System.Drawing.Point(6, 88)
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Size = New System.Drawing.Size(100, 17)
        Me.chkImages.TabIndex = 11
        Me.chkImages.Text = "Convert Images"
        Me.chkImages.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.ConnectionsToolStripMenuItem1, Me.LogToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(686, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveServerSettingsToolStripMenuItem1, Me.ToolStripSeparator2, Me.miDocsWithoutImages, Me.BalancingReportToolStripMenuItem, Me.DocCountReportToolStripMenuItem, Me.MarriageLicenseReportToolStripMenuItem, Me.TitlesReportToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem1, Me.ToolStripSeparator3, Me.UnitTestToolStripMenuItem})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem1.Text = "File"
        '
        'SaveServerSettingsToolStripMenuItem1
        '
        Me.SaveServerSettingsToolStripMenuItem1.Name = "SaveServerSettingsToolStripMenuItem1"
        Me.SaveServerSettingsToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.SaveServerSettingsToolStripMenuItem1.Text = "SaveServer Settings"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(198, 6)
        '
        'miDocsWithoutImages
        '
        Me.miDocsWithoutImages.Name = "miDocsWithoutImages"
        Me.miDocsWithoutImages.Size = New System.Drawing.Size(201, 22)
        Me.miDocsWithoutImages.Text = "Find Docs w/o Images"
        '
        'BalancingReportToolStripMenuItem
        '
        Me.BalancingReportToolStripMenuItem.Name = "BalancingReportToolStripMenuItem"
        Me.BalancingReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.BalancingReportToolStripMenuItem.Text = "Balancing Report"
        '
        'DocCountReportToolStripMenuItem
        '
        Me.DocCountReportToolStripMenuItem.Name = "DocCountReportToolStripMenuItem"
        Me.DocCountReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DocCountReportToolStripMenuItem.Text = "Doc Count Report"
        '
        'MarriageLicenseReportToolStripMenuItem
        '
        Me.MarriageLicenseReportToolStripMenuItem.Name = "MarriageLicenseReportToolStripMenuItem"
        Me.MarriageLicenseReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.MarriageLicenseReportToolStripMenuItem.Text = "Marriage License Report"
        '
        'TitlesReportToolStripMenuItem
        '
        Me.TitlesReportToolStripMenuItem.Name = "TitlesReportToolStripMenuItem"
        Me.TitlesReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.TitlesReportToolStripMenuItem.Text = "Titles Report"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(198, 6)
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(198, 6)
        '
        'UnitTestToolStripMenuItem
        '
        Me.UnitTestToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParseAddressToolStripMenuItem})
        Me.UnitTestToolStripMenuItem.Name = "UnitTestToolStripMenuItem"
        Me.UnitTestToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.UnitTestToolStripMenuItem.Text = "Unit Tests"
        '
        'ParseAddressToolStripMenuItem
        '
        Me.ParseAddressToolStripMenuItem.Name = "ParseAddressToolStripMenuItem"
        Me.ParseAddressToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ParseAddressToolStripMenuItem.Text = "Parse Address"
        '
        'ConnectionsToolStripMenuItem1
        '
        Me.ConnectionsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSourceToolStripMenuItem1, Me.CheckDestinationToolStripMenuItem1, Me.CheckSharedConnectionToolStripMenuItem})
        Me.ConnectionsToolStripMenuItem1.Name = "ConnectionsToolStripMenuItem1"
        Me.ConnectionsToolStripMenuItem1.Size = New System.Drawing.Size(86, 20)
        Me.ConnectionsToolStripMenuItem1.Text = "Connections"
        '
        'CheckSourceToolStripMenuItem1
        '
        Me.CheckSourceToolStripMenuItem1.Name = "CheckSourceToolStripMenuItem1"
        Me.CheckSourceToolStripMenuItem1.Size = New System.Drawing.Size(211, 22)
        Me.CheckSourceToolStripMenuItem1.Text = "Check Source"
        '
        'CheckDestinationToolStripMenuItem1
        '
        Me.CheckDestinationToolStripMenuItem1.Name = "CheckDestinationToolStripMenuItem1"
        Me.CheckDestinationToolStripMenuItem1.Size = New System.Drawing.Size(211, 22)
        Me.CheckDestinationToolStripMenuItem1.Text = "Check Destination"
        '
        'CheckSharedConnectionToolStripMenuItem
        '
        Me.CheckSharedConnectionToolStripMenuItem.Name = "CheckSharedConnectionToolStripMenuItem"
        Me.CheckSharedConnectionToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.CheckSharedConnectionToolStripMenuItem.Text = "Check Shared Connection"
        '
        'LogToolStripMenuItem1
        '
        Me.LogToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewConversionLogToolStripMenuItem1})
        Me.LogToolStripMenuItem1.Name = "LogToolStripMenuItem1"
        Me.LogToolStripMenuItem1.Size = New System.Drawing.Size(39, 20)
        Me.LogToolStripMenuItem1.Text = "Log"
        '
        'ViewConversionLogToolStripMenuItem1
        '
        Me.ViewConversionLogToolStripMenuItem1.Name = "ViewConversionLogToolStripMenuItem1"
        Me.ViewConversionLogToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.ViewConversionLogToolStripMenuItem1.Text = "View Conversion Log"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveServerSettingsToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SaveServerSettingsToolStripMenuItem
        '
        Me.SaveServerSettingsToolStripMenuItem.Name = "SaveServerSettingsToolStripMenuItem"
        Me.SaveServerSettingsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.SaveServerSettingsToolStripMenuItem.Text = "Save Server Settings"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ReportsToolStripMenuItem.Text = "Balancing Report"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ConnectionsToolStripMenuItem
        '
        Me.ConnectionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSourceToolStripMenuItem, Me.CheckDestinationToolStripMenuItem})
        Me.ConnectionsToolStripMenuItem.Name = "ConnectionsToolStripMenuItem"
        Me.ConnectionsToolStripMenuItem.Size = New System.Drawing.Size(86, 20)
        Me.ConnectionsToolStripMenuItem.Text = "Connections"
        '
        'CheckSourceToolStripMenuItem
        '
        Me.CheckSourceToolStripMenuItem.Name = "CheckSourceToolStripMenuItem"
        Me.CheckSourceToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.CheckSourceToolStripMenuItem.Text = "Check Source"
        '
        'CheckDestinationToolStripMenuItem
        '
        Me.CheckDestinationToolStripMenuItem.Name = "CheckDestinationToolStripMenuItem"
        Me.CheckDestinationToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.CheckDestinationToolStripMenuItem.Text = "Check Destination"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewConversionLogToolStripMenuItem})
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.LogToolStripMenuItem.Text = "Log"
        '
        'ViewConversionLogToolStripMenuItem
        '
        Me.ViewConversionLogToolStripMenuItem.Name = "ViewConversionLogToolStripMenuItem"
        Me.ViewConversionLogToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ViewConversionLogToolStripMenuItem.Text = "View Conversion Log"
        '
        'dlgFile
        '
        Me.dlgFile.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(14, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(653, 279)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtImageSource)
        Me.TabPage1.Controls.Add(Me.txtSrcImageServer)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.btnFile)
        Me.TabPage1.Controls.Add(Me.txtSrcImages)
        Me.TabPage1.Controls.Add(Me.txtDataFile)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.btnSrcBrowse)
        Me.TabPage1.Controls.Add(Me.txtSrcFiles)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtSrcServer)
        Me.TabPage1.Controls.Add(Me.txtSrcData)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.btnImageBrowse)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(645, 253)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Source"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtImageSource
        '
        Me.txtImageSource.Location = New System.Drawing.Point(332, 66)
        Me.txtImageSource.Name = "txtImageSource"
        Me.txtImageSource.Size = New System.Drawing.Size(261, 20)
        Me.txtImageSource.TabIndex = 16
        '
        'txtSrcImageServer
        '
        Me.txtSrcImageServer.Location = New System.Drawing.Point(332, 26)
        Me.txtSrcImageServer.Name = "txtSrcImageServer"
        Me.txtSrcImageServer.Size = New System.Drawing.Size(261, 20)
        Me.txtSrcImageServer.TabIndex = 15
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(329, 50)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(108, 13)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "Database for Images:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(329, 10)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(93, 13)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "Server for Images:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnDestImage)
        Me.TabPage2.Controls.Add(Me.txtDestImages)
        Me.TabPage2.Controls.Add(Me.cboInstruments)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Controls.Add(Me.txtProjectCounty)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.btnLog)
        Me.TabPage2.Controls.Add(Me.txtLogFolder)
        Me.TabPage2.Controls.Add(Me.txtDate)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.txtStartDoc)
        Me.TabPage2.Controls.Add(Me.txtDestSql)
        Me.TabPage2.Controls.Add(Me.txtSharedServer)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.txtDestDatabase)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.cboDepartments)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(645, 253)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Destination"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnDestImage
        '
        Me.btnDestImage.Location = New System.Drawing.Point(594, 214)
        Me.btnDestImage.Name = "btnDestImage"
        Me.btnDestImage.Size = New System.Drawing.Size(32, 20)
        Me.btnDestImage.TabIndex = 19
        Me.btnDestImage.Text = "..."
        Me.btnDestImage.UseVisualStyleBackColor = True
        '
        'txtDestImages
        '
        Me.txtDestImages.Location = New System.Drawing.Point(20, 215)
        Me.txtDestImages.Name = "txtDestImages"
        Me.txtDestImages.Size = New System.Drawing.Size(544, 20)
        Me.txtDestImages.TabIndex = 18
        '
        'cboInstruments
        '
        Me.cboInstruments.FormattingEnabled = True
        Me.cboInstruments.Location = New System.Drawing.Point(338, 118)
        Me.cboInstruments.Name = "cboInstruments"
        Me.cboInstruments.Size = New System.Drawing.Size(288, 21)
        Me.cboInstruments.TabIndex = 17
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(335, 98)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 13)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Instrument:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(17, 199)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(108, 13)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "Dest Image Location:"
        '
        'txtProjectCounty
        '
        Me.txtProjectCounty.Location = New System.Drawing.Point(338, 67)
        Me.txtProjectCounty.Name = "txtProjectCounty"
        Me.txtProjectCounty.Size = New System.Drawing.Size(288, 20)
        Me.txtProjectCounty.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(335, 51)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "County"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(335, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Log Files Folder"
        '
        'btnLog
        '
        Me.btnLog.Location = New System.Drawing.Point(594, 166)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(32, 20)
        Me.btnLog.TabIndex = 15
        Me.btnLog.Text = "..."
        Me.btnLog.UseVisualStyleBackColor = True
        '
        'txtLogFolder
        '
        Me.txtLogFolder.Location = New System.Drawing.Point(338, 166)
        Me.txtLogFolder.Name = "txtLogFolder"
        Me.txtLogFolder.Size = New System.Drawing.Size(226, 20)
        Me.txtLogFolder.TabIndex = 16
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.grpAreas)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(645, 253)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Converison Sections"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.cboDeptImageList)
        Me.GroupBox3.Controls.Add(Me.chkSplitImages)
        Me.GroupBox3.Location = New System.Drawing.Point(481, 23)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(142, 146)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Image Split"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 45)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(67, 13)
        Me.Label18.TabIndex = 15
        Me.Label18.Text = "Departments"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkBirthDeath)
        Me.GroupBox2.Controls.Add(Me.chkBrands)
        Me.GroupBox2.Controls.Add(Me.chkConvMilitary)
        Me.GroupBox2.Controls.Add(Me.chkDeath)
        Me.GroupBox2.Controls.Add(Me.chkBirth)
        Me.GroupBox2.Controls.Add(Me.chkML)
        Me.GroupBox2.Location = New System.Drawing.Point(310, 23)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(142, 165)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Modules"
        '
        'chkBrands
        '
        Me.chkBrands.AutoSize = True
        Me.chkBrands.Location = New System.Drawing.Point(16, 41)
        Me.chkBrands.Name = "chkBrands"
        Me.chkBrands.Size = New System.Drawing.Size(112, 17)
        Me.chkBrands.TabIndex = 14
        Me.chkBrands.Text = "Brands and Marks"
        Me.chkBrands.UseVisualStyleBackColor = True
        '
        'chkConvMilitary
        '
        Me.chkConvMilitary.AutoSize = True
        Me.chkConvMilitary.Location = New System.Drawing.Point(16, 111)
        Me.chkConvMilitary.Name = "chkConvMilitary"
        Me.chkConvMilitary.Size = New System.Drawing.Size(58, 17)
        Me.chkConvMilitary.TabIndex = 14
        Me.chkConvMilitary.Text = "Military"
        Me.chkConvMilitary.UseVisualStyleBackColor = True
        '
        'chkDeath
        '
        Me.chkDeath.AutoSize = True
        Me.chkDeath.Location = New System.Drawing.Point(16, 63)
        Me.chkDeath.Name = "chkDeath"
        Me.chkDeath.Size = New System.Drawing.Size(55, 17)
        Me.chkDeath.TabIndex = 10
        Me.chkDeath.Text = "Death"
        Me.chkDeath.UseVisualStyleBackColor = True
        '
        'chkBirth
        '
        Me.chkBirth.AutoSize = True
        Me.chkBirth.Location = New System.Drawing.Point(16, 19)
        Me.chkBirth.Name = "chkBirth"
        Me.chkBirth.Size = New System.Drawing.Size(47, 17)
        Me.chkBirth.TabIndex = 9
        Me.chkBirth.Text = "Birth"
        Me.chkBirth.UseVisualStyleBackColor = True
        '
        'chkML
        '
        Me.chkML.AutoSize = True
        Me.chkML.Location = New System.Drawing.Point(16, 86)
        Me.chkML.Name = "chkML"
        Me.chkML.Size = New System.Drawing.Size(112, 17)
        Me.chkML.TabIndex = 8
        Me.chkML.Text = "Marriage Licenses"
        Me.chkML.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDocs)
        Me.GroupBox1.Controls.Add(Me.chkImages)
        Me.GroupBox1.Controls.Add(Me.chkNames)
        Me.GroupBox1.Controls.Add(Me.chkLegal)
        Me.GroupBox1.Location = New System.Drawing.Point(156, 23)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(137, 146)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Document Related"
        '
        'chkDocs
        '
        Me.chkDocs.AutoSize = True
        Me.chkDocs.Location = New System.Drawing.Point(6, 18)
        Me.chkDocs.Name = "chkDocs"
        Me.chkDocs.Size = New System.Drawing.Size(80, 17)
        Me.chkDocs.TabIndex = 3
        Me.chkDocs.Text = "Documents"
        Me.chkDocs.UseVisualStyleBackColor = True
        '
        'chkNames
        '
        Me.chkNames.AutoSize = True
        Me.chkNames.Location = New System.Drawing.Point(6, 41)
        Me.chkNames.Name = "chkNames"
        Me.chkNames.Size = New System.Drawing.Size(58, 17)
        Me.chkNames.TabIndex = 4
        Me.chkNames.Text = "Parties"
        Me.chkNames.UseVisualStyleBackColor = True
        '
        'chkLegal
        '
        Me.chkLegal.AutoSize = True
        Me.chkLegal.Location = New System.Drawing.Point(6, 64)
        Me.chkLegal.Name = "chkLegal"
        Me.chkLegal.Size = New System.Drawing.Size(57, 17)
        Me.chkLegal.TabIndex = 5
        Me.chkLegal.Text = "Legals"
        Me.chkLegal.UseVisualStyleBackColor = True
        '
        'grpAreas
        '
        Me.grpAreas.Controls.Add(Me.chkCust)
        Me.grpAreas.Controls.Add(Me.chkSubdiv)
        Me.grpAreas.Controls.Add(Me.chkInst)
        Me.grpAreas.Location = New System.Drawing.Point(6, 23)
        Me.grpAreas.Name = "grpAreas"
        Me.grpAreas.Size = New System.Drawing.Size(134, 100)
        Me.grpAreas.TabIndex = 4
        Me.grpAreas.TabStop = False
        Me.grpAreas.Text = "Lookups"
        '
        'chkCust
        '
        Me.chkCust.AutoSize = True
        Me.chkCust.Location = New System.Drawing.Point(9, 64)
        Me.chkCust.Name = "chkCust"
        Me.chkCust.Size = New System.Drawing.Size(75, 17)
        Me.chkCust.TabIndex = 2
        Me.chkCust.Text = "Customers"
        Me.chkCust.UseVisualStyleBackColor = True
        '
        'chkSubdiv
        '
        Me.chkSubdiv.AutoSize = True
        Me.chkSubdiv.Location = New System.Drawing.Point(9, 41)
        Me.chkSubdiv.Name = "chkSubdiv"
        Me.chkSubdiv.Size = New System.Drawing.Size(107, 17)
        Me.chkSubdiv.TabIndex = 1
        Me.chkSubdiv.Text = "City/Subdivisions"
        Me.chkSubdiv.UseVisualStyleBackColor = True
        '
        'chkInst
        '
        Me.chkInst.AutoSize = True
        Me.chkInst.Location = New System.Drawing.Point(9, 18)
        Me.chkInst.Name = "chkInst"
        Me.chkInst.Size = New System.Drawing.Size(80, 17)
        Me.chkInst.TabIndex = 0
        Me.chkInst.Text = "Instruments"
        Me.chkInst.UseVisualStyleBackColor = True
        '
        'CheckBoxCancel
        '
        Me.CheckBoxCancel.AutoSize = True
        Me.CheckBoxCancel.Enabled = False
        Me.CheckBoxCancel.Location = New System.Drawing.Point(476, 502)
        Me.CheckBoxCancel.Name = "CheckBoxCancel"
        Me.CheckBoxCancel.Size = New System.Drawing.Size(59, 17)
        Me.CheckBoxCancel.TabIndex = 12
        Me.CheckBoxCancel.Text = "Cancel"
        Me.CheckBoxCancel.UseVisualStyleBackColor = True
        '
        'gbDataMode
        '
        Me.gbDataMode.Controls.Add(Me.chkDataTable)
        Me.gbDataMode.Controls.Add(Me.radUpdateDocs)
        Me.gbDataMode.Controls.Add(Me.radAddDocs)
        Me.gbDataMode.Location = New System.Drawing.Point(18, 326)
        Me.gbDataMode.Name = "gbDataMode"
        Me.gbDataMode.Size = New System.Drawing.Size(288, 90)
        Me.gbDataMode.TabIndex = 13
        Me.gbDataMode.TabStop = False
        Me.gbDataMode.Text = "Data Mode"
        '
        'chkDataTable
        '
        Me.chkDataTable.AutoSize = True
        Me.chkDataTable.Location = New System.Drawing.Point(12, 61)
        Me.chkDataTable.Name = "chkDataTable"
        Me.chkDataTable.Size = New System.Drawing.Size(150, 17)
        Me.chkDataTable.TabIndex = 2
        Me.chkDataTable.Text = "Add data table for analysis"
        Me.chkDataTable.UseVisualStyleBackColor = True
        '
        'radUpdateDocs
        '
        Me.radUpdateDocs.AutoSize = True
        Me.radUpdateDocs.Location = New System.Drawing.Point(12, 38)
        Me.radUpdateDocs.Name = "radUpdateDocs"
        Me.radUpdateDocs.Size = New System.Drawing.Size(186, 17)
        Me.radUpdateDocs.TabIndex = 1
        Me.radUpdateDocs.Text = "Update existing document records"
        Me.radUpdateDocs.UseVisualStyleBackColor = True
        '
        'radAddDocs
        '
        Me.radAddDocs.AutoSize = True
        Me.radAddDocs.Checked = True
        Me.radAddDocs.Location = New System.Drawing.Point(12, 16)
        Me.radAddDocs.Name = "radAddDocs"
        Me.radAddDocs.Size = New System.Drawing.Size(167, 17)
        Me.radAddDocs.TabIndex = 0
        Me.radAddDocs.TabStop = True
        Me.radAddDocs.Text = "Create new document records"
        Me.radAddDocs.UseVisualStyleBackColor = True
        '
        'gbProvider
        '
        Me.gbProvider.Controls.Add(Me.radTxt)
        Me.gbProvider.Controls.Add(Me.radDb)
        Me.gbProvider.Location = New System.Drawing.Point(18, 422)
        Me.gbProvider.Name = "gbProvider"
        Me.gbProvider.Size = New System.Drawing.Size(286, 66)
        Me.gbProvider.TabIndex = 14
        Me.gbProvider.TabStop = False
        Me.gbProvider.Text = "Data Provider"
        '
        'radTxt
        '
        Me.radTxt.AutoSize = True
        Me.radTxt.Checked = True
        Me.radTxt.Location = New System.Drawing.Point(12, 39)
        Me.radTxt.Name = "radTxt"
        Me.radTxt.Size = New System.Drawing.Size(177, 17)
        Me.radTxt.TabIndex = 11
        Me.radTxt.TabStop = True
        Me.radTxt.Text = "Text Files (ODBC Data Provider)"
        Me.radTxt.UseVisualStyleBackColor = True
        '
        'radDb
        '
        Me.radDb.AutoSize = True
        Me.radDb.Location = New System.Drawing.Point(12, 16)
        Me.radDb.Name = "radDb"
        Me.radDb.Size = New System.Drawing.Size(178, 17)
        Me.radDb.TabIndex = 11
        Me.radDb.Text = "Database (OleDb Data Provider)"
        Me.radDb.UseVisualStyleBackColor = True
        '
        'chkBirthDeath
        '
        Me.chkBirthDeath.AutoSize = True
        Me.chkBirthDeath.Location = New System.Drawing.Point(16, 134)
        Me.chkBirthDeath.Name = "chkBirthDeath"
        Me.chkBirthDeath.Size = New System.Drawing.Size(110, 17)
        Me.chkBirthDeath.TabIndex = 15
        Me.chkBirthDeath.Text = "Births and Deaths"
        Me.chkBirthDeath.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 567)
        Me.Controls.Add(Me.gbProvider)
        Me.Controls.Add(Me.gbDataMode)
        Me.Controls.Add(Me.CheckBoxCancel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.gbImageOptions)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data and Image Conversion"
        Me.gbImageOptions.ResumeLayout(False)
        Me.gbImageOptions.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpAreas.ResumeLayout(False)
        Me.grpAreas.PerformLayout()
        Me.gbDataMode.ResumeLayout(False)
        Me.gbDataMode.PerformLayout()
        Me.gbProvider.ResumeLayout(False)
        Me.gbProvider.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
