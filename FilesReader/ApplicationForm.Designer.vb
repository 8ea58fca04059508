Partial Class ApplicationForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicationForm))
        Me.btoStart = New System.Windows.Forms.Button()
        Me.txtINFO = New System.Windows.Forms.TextBox()
        Me.chkShowLog = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tpJobBoxExport = New System.Windows.Forms.TabPage()
        Me.btoCopyDBCredentials = New System.Windows.Forms.Button()
        Me.cboSqlDatabaseJobBox = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkSqlIntegratedSecurityJobBox = New System.Windows.Forms.CheckBox()
        Me.lblMetadata = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtJobnameJobBox = New System.Windows.Forms.TextBox()
        Me.txtSqlPasswordJobBox = New System.Windows.Forms.TextBox()
        Me.txtSqlUserJobBox = New System.Windows.Forms.TextBox()
        Me.txtSqlServerJobBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tpDatabaseExport = New System.Windows.Forms.TabPage()
        Me.chrRefsOutsiteSeachPath = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.chkSEImport = New System.Windows.Forms.CheckBox()
        Me.chkInvImport = New System.Windows.Forms.CheckBox()
        Me.chkSWXImport = New System.Windows.Forms.CheckBox()
        Me.cboSqlDatabase = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkSqlIntegratedSecurity = New System.Windows.Forms.CheckBox()
        Me.txtLogCircularReferences = New System.Windows.Forms.TextBox()
        Me.txtSqlPassword = New System.Windows.Forms.TextBox()
        Me.txtSqlUser = New System.Windows.Forms.TextBox()
        Me.txtSqlServer = New System.Windows.Forms.TextBox()
        Me.chkLogCircularReferences = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tpCsvExport = New System.Windows.Forms.TabPage()
        Me.txtScanPath = New System.Windows.Forms.TextBox()
        Me.txtErrorCSVFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btoDocumentPath = New System.Windows.Forms.Button()
        Me.tabApplications = New System.Windows.Forms.TabControl()
        Me.tabSOLIDWORKS = New System.Windows.Forms.TabPage()
        Me.txtCutListItemsCSVFile = New System.Windows.Forms.TextBox()
        Me.btoViewCutListItems = New System.Windows.Forms.Button()
        Me.chkWithReferencesAndConfigurations = New System.Windows.Forms.CheckBox()
        Me.btoViewReferencesWithConfiguration = New System.Windows.Forms.Button()
        Me.txtReferenceWithConfigurationCSVFile = New System.Windows.Forms.TextBox()
        Me.chkWithDocCutListItems = New System.Windows.Forms.CheckBox()
        Me.chkExtractBitmap = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btoViewDrawingsRevisionTable = New System.Windows.Forms.Button()
        Me.chkSWDrawingsRevisionTable = New System.Windows.Forms.CheckBox()
        Me.lblSWPoolFolder = New System.Windows.Forms.Label()
        Me.txtSWPoolfolder = New System.Windows.Forms.TextBox()
        Me.txtSWRevisonTableCSVFile = New System.Windows.Forms.TextBox()
        Me.chkSWAssemblies = New System.Windows.Forms.CheckBox()
        Me.chkSWParts = New System.Windows.Forms.CheckBox()
        Me.chkSOLIDWORKS = New System.Windows.Forms.CheckBox()
        Me.chkSWDrawings = New System.Windows.Forms.CheckBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.TXTSWPropertiesFilter = New System.Windows.Forms.TextBox()
        Me.chkWithReferences = New System.Windows.Forms.CheckBox()
        Me.btoViewReferences = New System.Windows.Forms.Button()
        Me.chkWithDocProperties = New System.Windows.Forms.CheckBox()
        Me.chkSWForUpgradePool = New System.Windows.Forms.CheckBox()
        Me.chkWithDocVersion = New System.Windows.Forms.CheckBox()
        Me.btoViewConfigurations = New System.Windows.Forms.Button()
        Me.txtReferenceCSVFile = New System.Windows.Forms.TextBox()
        Me.txtConfigurationNamesCSVFile = New System.Windows.Forms.TextBox()
        Me.txtPropertiesCSVFile = New System.Windows.Forms.TextBox()
        Me.chkGetAllConfigurationnames = New System.Windows.Forms.CheckBox()
        Me.txtVersionCSVFile = New System.Windows.Forms.TextBox()
        Me.btoViewProperties = New System.Windows.Forms.Button()
        Me.btoViewVersion = New System.Windows.Forms.Button()
        Me.tabInventor = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtINVPoolfolder = New System.Windows.Forms.TextBox()
        Me.chkINVforUpgradePool = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.chkInvAssemblies = New System.Windows.Forms.CheckBox()
        Me.chkInvParts = New System.Windows.Forms.CheckBox()
        Me.chkInvDrawings = New System.Windows.Forms.CheckBox()
        Me.chkInventor = New System.Windows.Forms.CheckBox()
        Me.lblINVPropertiesFilter = New System.Windows.Forms.Label()
        Me.txtINVPropertiesFilter = New System.Windows.Forms.TextBox()
        Me.chkWithReferencesInventor = New System.Windows.Forms.CheckBox()
        Me.btoViewReferencesInventor = New System.Windows.Forms.Button()
        Me.chkWithDocPropertiesInventor = New System.Windows.Forms.CheckBox()
        Me.chkWithDocVersionInventor = New System.Windows.Forms.CheckBox()
        Me.txtReferenceCSVFileInventor = New System.Windows.Forms.TextBox()
        Me.txtPropertiesCSVFileInventor = New System.Windows.Forms.TextBox()
        Me.txtVersionCSVFileInventor = New System.Windows.Forms.TextBox()
        Me.btoViewPropertiesInventor = New System.Windows.Forms.Button()
        Me.btoViewVersionInventor = New System.Windows.Forms.Button()
        Me.tabSE = New System.Windows.Forms.TabPage()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkSEAssemblies = New System.Windows.Forms.CheckBox()
        Me.chkSEParts = New System.Windows.Forms.CheckBox()
        Me.chkSEDrawings = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkSolidEdge = New System.Windows.Forms.CheckBox()
        Me.lblSEPropertiesFilter = New System.Windows.Forms.Label()
        Me.txtSEPropertiesFilter = New System.Windows.Forms.TextBox()
        Me.chkWithReferencesSolidEdge = New System.Windows.Forms.CheckBox()
        Me.btoViewReferencesSolidEdge = New System.Windows.Forms.Button()
        Me.chkWithPropertiesSolidEdge = New System.Windows.Forms.CheckBox()
        Me.txtReferenceCSVFileSolidEdge = New System.Windows.Forms.TextBox()
        Me.txtPropertiesCSVFileSolidEdge = New System.Windows.Forms.TextBox()
        Me.btoViewPropertiesSolidEdge = New System.Windows.Forms.Button()
        Me.tabOther = New System.Windows.Forms.TabPage()
        Me.chkCheckAllOtherFiles = New System.Windows.Forms.CheckBox()
        Me.txtAllDocumentsCSVFile = New System.Windows.Forms.TextBox()
        Me.chkGetAllFileInformation = New System.Windows.Forms.CheckBox()
        Me.btoViewtxtAllDocuments = New System.Windows.Forms.Button()
        Me.btoViewError = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CtrlTab = New System.Windows.Forms.TabControl()
        Me.ctrlIL = New System.Windows.Forms.ImageList(Me.components)
        Me.ctrlTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblVersion = New System.Windows.Forms.TextBox()
        Me.ctrlProgress = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.chkIsIFactory = New System.Windows.Forms.CheckBox()
        Me.txtiFactoryCSVFileInventor = New System.Windows.Forms.TextBox()
        Me.btoViewiFactoryInventor = New System.Windows.Forms.Button()
        Me.tpJobBoxExport.SuspendLayout()
        Me.tpDatabaseExport.SuspendLayout()
        Me.tpCsvExport.SuspendLayout()
        Me.tabApplications.SuspendLayout()
        Me.tabSOLIDWORKS.SuspendLayout()
        Me.tabInventor.SuspendLayout()
        Me.tabSE.SuspendLayout()
        Me.tabOther.SuspendLayout()
        Me.CtrlTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'btoStart
        '
        Me.btoStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoStart.Location = New System.Drawing.Point(1051, 757)
        Me.btoStart.Margin = New System.Windows.Forms.Padding(4)
        Me.btoStart.Name = "btoStart"
        Me.btoStart.Size = New System.Drawing.Size(163, 37)
        Me.btoStart.TabIndex = 0
        Me.btoStart.Text = "Start"
        Me.btoStart.UseVisualStyleBackColor = True
        '
        'txtINFO
        '
        Me.txtINFO.AllowDrop = True
        Me.txtINFO.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtINFO.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtINFO.Location = New System.Drawing.Point(20, 639)
        Me.txtINFO.Margin = New System.Windows.Forms.Padding(4)
        Me.txtINFO.Multiline = True
        Me.txtINFO.Name = "txtINFO"
        Me.txtINFO.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtINFO.Size = New System.Drawing.Size(1195, 110)
        Me.txtINFO.TabIndex = 1
        Me.ctrlTooltip.SetToolTip(Me.txtINFO, resources.GetString("txtINFO.ToolTip"))
        '
        'chkShowLog
        '
        Me.chkShowLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowLog.AutoSize = True
        Me.chkShowLog.Checked = True
        Me.chkShowLog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowLog.Location = New System.Drawing.Point(18, 774)
        Me.chkShowLog.Margin = New System.Windows.Forms.Padding(4)
        Me.chkShowLog.Name = "chkShowLog"
        Me.chkShowLog.Size = New System.Drawing.Size(88, 20)
        Me.chkShowLog.TabIndex = 26
        Me.chkShowLog.Text = "Show Log"
        Me.chkShowLog.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 899)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(243, 16)
        Me.Label16.TabIndex = 27
        Me.Label16.Text = "Drag single/selected files to the log-Box"
        '
        'tpJobBoxExport
        '
        Me.tpJobBoxExport.Controls.Add(Me.btoCopyDBCredentials)
        Me.tpJobBoxExport.Controls.Add(Me.cboSqlDatabaseJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.Label7)
        Me.tpJobBoxExport.Controls.Add(Me.chkSqlIntegratedSecurityJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.lblMetadata)
        Me.tpJobBoxExport.Controls.Add(Me.Label9)
        Me.tpJobBoxExport.Controls.Add(Me.txtJobnameJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.txtSqlPasswordJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.txtSqlUserJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.txtSqlServerJobBox)
        Me.tpJobBoxExport.Controls.Add(Me.Label10)
        Me.tpJobBoxExport.Controls.Add(Me.Label11)
        Me.tpJobBoxExport.Controls.Add(Me.Label12)
        Me.tpJobBoxExport.Controls.Add(Me.Label13)
        Me.tpJobBoxExport.Controls.Add(Me.Label14)
        Me.tpJobBoxExport.ImageKey = "JobBoxServer.ico"
        Me.tpJobBoxExport.Location = New System.Drawing.Point(4, 34)
        Me.tpJobBoxExport.Margin = New System.Windows.Forms.Padding(4)
        Me.tpJobBoxExport.Name = "tpJobBoxExport"
        Me.tpJobBoxExport.Padding = New System.Windows.Forms.Padding(4)
        Me.tpJobBoxExport.Size = New System.Drawing.Size(1194, 588)
        Me.tpJobBoxExport.TabIndex = 2
        Me.tpJobBoxExport.Text = "Analysis-Result from MSSQL-Database to JobBox-Server-MSSQL-Database"
        Me.tpJobBoxExport.ToolTipText = "Import the database results to the JobBox-Server-Table"
        Me.tpJobBoxExport.UseVisualStyleBackColor = True
        '
        'btoCopyDBCredentials
        '
        Me.btoCopyDBCredentials.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoCopyDBCredentials.Location = New System.Drawing.Point(531, 175)
        Me.btoCopyDBCredentials.Margin = New System.Windows.Forms.Padding(4)
        Me.btoCopyDBCredentials.Name = "btoCopyDBCredentials"
        Me.btoCopyDBCredentials.Size = New System.Drawing.Size(165, 42)
        Me.btoCopyDBCredentials.TabIndex = 43
        Me.btoCopyDBCredentials.Text = "Copy SQL Credentials from Database-Export"
        Me.btoCopyDBCredentials.UseVisualStyleBackColor = True
        '
        'cboSqlDatabaseJobBox
        '
        Me.cboSqlDatabaseJobBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSqlDatabaseJobBox.Location = New System.Drawing.Point(181, 54)
        Me.cboSqlDatabaseJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.cboSqlDatabaseJobBox.Name = "cboSqlDatabaseJobBox"
        Me.cboSqlDatabaseJobBox.Size = New System.Drawing.Size(513, 24)
        Me.cboSqlDatabaseJobBox.TabIndex = 29
        Me.cboSqlDatabaseJobBox.Text = "BPLMTools"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 84)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(147, 16)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = "SQL Integrated Security"
        '
        'chkSqlIntegratedSecurityJobBox
        '
        Me.chkSqlIntegratedSecurityJobBox.AutoSize = True
        Me.chkSqlIntegratedSecurityJobBox.Checked = True
        Me.chkSqlIntegratedSecurityJobBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSqlIntegratedSecurityJobBox.Location = New System.Drawing.Point(181, 85)
        Me.chkSqlIntegratedSecurityJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSqlIntegratedSecurityJobBox.Name = "chkSqlIntegratedSecurityJobBox"
        Me.chkSqlIntegratedSecurityJobBox.Size = New System.Drawing.Size(18, 17)
        Me.chkSqlIntegratedSecurityJobBox.TabIndex = 30
        Me.chkSqlIntegratedSecurityJobBox.UseVisualStyleBackColor = True
        '
        'lblMetadata
        '
        Me.lblMetadata.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMetadata.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMetadata.Location = New System.Drawing.Point(177, 295)
        Me.lblMetadata.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMetadata.Name = "lblMetadata"
        Me.lblMetadata.Size = New System.Drawing.Size(518, 91)
        Me.lblMetadata.TabIndex = 40
        Me.lblMetadata.Text = "Label15"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 263)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Jobname"
        '
        'txtJobnameJobBox
        '
        Me.txtJobnameJobBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobnameJobBox.Location = New System.Drawing.Point(177, 261)
        Me.txtJobnameJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.txtJobnameJobBox.Name = "txtJobnameJobBox"
        Me.txtJobnameJobBox.Size = New System.Drawing.Size(517, 22)
        Me.txtJobnameJobBox.TabIndex = 38
        Me.txtJobnameJobBox.Text = "ConvertDocument"
        '
        'txtSqlPasswordJobBox
        '
        Me.txtSqlPasswordJobBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlPasswordJobBox.Location = New System.Drawing.Point(181, 143)
        Me.txtSqlPasswordJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlPasswordJobBox.Name = "txtSqlPasswordJobBox"
        Me.txtSqlPasswordJobBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSqlPasswordJobBox.Size = New System.Drawing.Size(513, 22)
        Me.txtSqlPasswordJobBox.TabIndex = 34
        '
        'txtSqlUserJobBox
        '
        Me.txtSqlUserJobBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlUserJobBox.Location = New System.Drawing.Point(181, 111)
        Me.txtSqlUserJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlUserJobBox.Name = "txtSqlUserJobBox"
        Me.txtSqlUserJobBox.Size = New System.Drawing.Size(513, 22)
        Me.txtSqlUserJobBox.TabIndex = 32
        '
        'txtSqlServerJobBox
        '
        Me.txtSqlServerJobBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlServerJobBox.Location = New System.Drawing.Point(181, 20)
        Me.txtSqlServerJobBox.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlServerJobBox.Name = "txtSqlServerJobBox"
        Me.txtSqlServerJobBox.Size = New System.Drawing.Size(513, 22)
        Me.txtSqlServerJobBox.TabIndex = 28
        Me.txtSqlServerJobBox.Text = "(localdb)\MSSQLLocalDB"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(11, 295)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(144, 64)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "Metadata" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Settings from tab ""Database Export"")"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 143)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(96, 16)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "SQL Password"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 111)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 16)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "SQL User"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(11, 52)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 16)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "SQL Database"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 22)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(110, 16)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "SQL Servername"
        '
        'tpDatabaseExport
        '
        Me.tpDatabaseExport.Controls.Add(Me.chrRefsOutsiteSeachPath)
        Me.tpDatabaseExport.Controls.Add(Me.Label20)
        Me.tpDatabaseExport.Controls.Add(Me.chkSEImport)
        Me.tpDatabaseExport.Controls.Add(Me.chkInvImport)
        Me.tpDatabaseExport.Controls.Add(Me.chkSWXImport)
        Me.tpDatabaseExport.Controls.Add(Me.cboSqlDatabase)
        Me.tpDatabaseExport.Controls.Add(Me.Label15)
        Me.tpDatabaseExport.Controls.Add(Me.chkSqlIntegratedSecurity)
        Me.tpDatabaseExport.Controls.Add(Me.txtLogCircularReferences)
        Me.tpDatabaseExport.Controls.Add(Me.txtSqlPassword)
        Me.tpDatabaseExport.Controls.Add(Me.txtSqlUser)
        Me.tpDatabaseExport.Controls.Add(Me.txtSqlServer)
        Me.tpDatabaseExport.Controls.Add(Me.chkLogCircularReferences)
        Me.tpDatabaseExport.Controls.Add(Me.Label6)
        Me.tpDatabaseExport.Controls.Add(Me.Label5)
        Me.tpDatabaseExport.Controls.Add(Me.Label4)
        Me.tpDatabaseExport.Controls.Add(Me.Label3)
        Me.tpDatabaseExport.ImageKey = "database-server.png"
        Me.tpDatabaseExport.Location = New System.Drawing.Point(4, 34)
        Me.tpDatabaseExport.Margin = New System.Windows.Forms.Padding(4)
        Me.tpDatabaseExport.Name = "tpDatabaseExport"
        Me.tpDatabaseExport.Padding = New System.Windows.Forms.Padding(4)
        Me.tpDatabaseExport.Size = New System.Drawing.Size(1194, 588)
        Me.tpDatabaseExport.TabIndex = 1
        Me.tpDatabaseExport.Text = "Analysis-Result to MSSQL-Database"
        Me.tpDatabaseExport.ToolTipText = "Import the Resultfiles to a SQL-Server Database for further analysis."
        Me.tpDatabaseExport.UseVisualStyleBackColor = True
        '
        'chrRefsOutsiteSeachPath
        '
        Me.chrRefsOutsiteSeachPath.AutoSize = True
        Me.chrRefsOutsiteSeachPath.Location = New System.Drawing.Point(17, 348)
        Me.chrRefsOutsiteSeachPath.Margin = New System.Windows.Forms.Padding(4)
        Me.chrRefsOutsiteSeachPath.Name = "chrRefsOutsiteSeachPath"
        Me.chrRefsOutsiteSeachPath.Size = New System.Drawing.Size(326, 20)
        Me.chrRefsOutsiteSeachPath.TabIndex = 38
        Me.chrRefsOutsiteSeachPath.Text = "also determine references outside the search path"
        Me.chrRefsOutsiteSeachPath.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(11, 183)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(53, 16)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Options"
        '
        'chkSEImport
        '
        Me.chkSEImport.AutoSize = True
        Me.chkSEImport.Location = New System.Drawing.Point(31, 273)
        Me.chkSEImport.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSEImport.Name = "chkSEImport"
        Me.chkSEImport.Size = New System.Drawing.Size(178, 20)
        Me.chkSEImport.TabIndex = 35
        Me.chkSEImport.Text = "Import Solid Edge-Result"
        Me.chkSEImport.UseVisualStyleBackColor = True
        '
        'chkInvImport
        '
        Me.chkInvImport.AutoSize = True
        Me.chkInvImport.Location = New System.Drawing.Point(31, 245)
        Me.chkInvImport.Margin = New System.Windows.Forms.Padding(4)
        Me.chkInvImport.Name = "chkInvImport"
        Me.chkInvImport.Size = New System.Drawing.Size(158, 20)
        Me.chkInvImport.TabIndex = 34
        Me.chkInvImport.Text = "Import Inventor-Result"
        Me.chkInvImport.UseVisualStyleBackColor = True
        '
        'chkSWXImport
        '
        Me.chkSWXImport.AutoSize = True
        Me.chkSWXImport.Location = New System.Drawing.Point(31, 217)
        Me.chkSWXImport.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWXImport.Name = "chkSWXImport"
        Me.chkSWXImport.Size = New System.Drawing.Size(200, 20)
        Me.chkSWXImport.TabIndex = 33
        Me.chkSWXImport.Text = "Import SOLIDWORKS-Result"
        Me.chkSWXImport.UseVisualStyleBackColor = True
        '
        'cboSqlDatabase
        '
        Me.cboSqlDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSqlDatabase.Location = New System.Drawing.Point(181, 52)
        Me.cboSqlDatabase.Margin = New System.Windows.Forms.Padding(4)
        Me.cboSqlDatabase.Name = "cboSqlDatabase"
        Me.cboSqlDatabase.Size = New System.Drawing.Size(497, 24)
        Me.cboSqlDatabase.TabIndex = 17
        Me.cboSqlDatabase.Text = "BPLMTools"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(11, 84)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(147, 16)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "SQL Integrated Security"
        '
        'chkSqlIntegratedSecurity
        '
        Me.chkSqlIntegratedSecurity.AutoSize = True
        Me.chkSqlIntegratedSecurity.Checked = True
        Me.chkSqlIntegratedSecurity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSqlIntegratedSecurity.Location = New System.Drawing.Point(181, 84)
        Me.chkSqlIntegratedSecurity.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSqlIntegratedSecurity.Name = "chkSqlIntegratedSecurity"
        Me.chkSqlIntegratedSecurity.Size = New System.Drawing.Size(18, 17)
        Me.chkSqlIntegratedSecurity.TabIndex = 18
        Me.chkSqlIntegratedSecurity.UseVisualStyleBackColor = True
        '
        'txtLogCircularReferences
        '
        Me.txtLogCircularReferences.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogCircularReferences.Location = New System.Drawing.Point(184, 374)
        Me.txtLogCircularReferences.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLogCircularReferences.Name = "txtLogCircularReferences"
        Me.txtLogCircularReferences.ReadOnly = True
        Me.txtLogCircularReferences.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtLogCircularReferences.Size = New System.Drawing.Size(495, 22)
        Me.txtLogCircularReferences.TabIndex = 29
        Me.txtLogCircularReferences.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLogCircularReferences.Visible = False
        '
        'txtSqlPassword
        '
        Me.txtSqlPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlPassword.Location = New System.Drawing.Point(181, 140)
        Me.txtSqlPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlPassword.Name = "txtSqlPassword"
        Me.txtSqlPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSqlPassword.Size = New System.Drawing.Size(497, 22)
        Me.txtSqlPassword.TabIndex = 22
        '
        'txtSqlUser
        '
        Me.txtSqlUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlUser.Location = New System.Drawing.Point(181, 108)
        Me.txtSqlUser.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlUser.Name = "txtSqlUser"
        Me.txtSqlUser.Size = New System.Drawing.Size(497, 22)
        Me.txtSqlUser.TabIndex = 20
        '
        'txtSqlServer
        '
        Me.txtSqlServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlServer.Location = New System.Drawing.Point(181, 20)
        Me.txtSqlServer.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSqlServer.Name = "txtSqlServer"
        Me.txtSqlServer.Size = New System.Drawing.Size(497, 22)
        Me.txtSqlServer.TabIndex = 16
        Me.txtSqlServer.Text = "(localdb)\MSSQLLocalDB"
        '
        'chkLogCircularReferences
        '
        Me.chkLogCircularReferences.AutoSize = True
        Me.chkLogCircularReferences.Location = New System.Drawing.Point(17, 377)
        Me.chkLogCircularReferences.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLogCircularReferences.Name = "chkLogCircularReferences"
        Me.chkLogCircularReferences.Size = New System.Drawing.Size(119, 20)
        Me.chkLogCircularReferences.TabIndex = 28
        Me.chkLogCircularReferences.Text = "Log circular ref."
        Me.chkLogCircularReferences.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 143)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "SQL Password"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 111)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 16)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "SQL User"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 52)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "SQL Database"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 22)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "SQL Servername"
        '
        'tpCsvExport
        '
        Me.tpCsvExport.Controls.Add(Me.txtScanPath)
        Me.tpCsvExport.Controls.Add(Me.txtErrorCSVFile)
        Me.tpCsvExport.Controls.Add(Me.Label2)
        Me.tpCsvExport.Controls.Add(Me.btoDocumentPath)
        Me.tpCsvExport.Controls.Add(Me.tabApplications)
        Me.tpCsvExport.Controls.Add(Me.btoViewError)
        Me.tpCsvExport.Controls.Add(Me.Label1)
        Me.tpCsvExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpCsvExport.ImageKey = "New.png"
        Me.tpCsvExport.Location = New System.Drawing.Point(4, 34)
        Me.tpCsvExport.Margin = New System.Windows.Forms.Padding(4, 12, 4, 4)
        Me.tpCsvExport.Name = "tpCsvExport"
        Me.tpCsvExport.Padding = New System.Windows.Forms.Padding(4)
        Me.tpCsvExport.Size = New System.Drawing.Size(1194, 588)
        Me.tpCsvExport.TabIndex = 0
        Me.tpCsvExport.Text = "File-Analysis"
        Me.tpCsvExport.ToolTipText = "Analysis of SOLIDWORKS and Inventor-Files. Result is written to CSV-Files"
        Me.tpCsvExport.UseVisualStyleBackColor = True
        '
        'txtScanPath
        '
        Me.txtScanPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScanPath.Location = New System.Drawing.Point(257, 21)
        Me.txtScanPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtScanPath.Name = "txtScanPath"
        Me.txtScanPath.ReadOnly = True
        Me.txtScanPath.Size = New System.Drawing.Size(536, 23)
        Me.txtScanPath.TabIndex = 28
        Me.ctrlTooltip.SetToolTip(Me.txtScanPath, "Select the root folder for files scan")
        '
        'txtErrorCSVFile
        '
        Me.txtErrorCSVFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorCSVFile.Location = New System.Drawing.Point(261, 549)
        Me.txtErrorCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtErrorCSVFile.Name = "txtErrorCSVFile"
        Me.txtErrorCSVFile.ReadOnly = True
        Me.txtErrorCSVFile.Size = New System.Drawing.Size(835, 23)
        Me.txtErrorCSVFile.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 25)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 17)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Select scan folder path "
        '
        'btoDocumentPath
        '
        Me.btoDocumentPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoDocumentPath.Location = New System.Drawing.Point(798, 21)
        Me.btoDocumentPath.Margin = New System.Windows.Forms.Padding(4)
        Me.btoDocumentPath.Name = "btoDocumentPath"
        Me.btoDocumentPath.Size = New System.Drawing.Size(40, 25)
        Me.btoDocumentPath.TabIndex = 27
        Me.btoDocumentPath.Text = "..."
        Me.btoDocumentPath.UseVisualStyleBackColor = True
        '
        'tabApplications
        '
        Me.tabApplications.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabApplications.Controls.Add(Me.tabSOLIDWORKS)
        Me.tabApplications.Controls.Add(Me.tabInventor)
        Me.tabApplications.Controls.Add(Me.tabSE)
        Me.tabApplications.Controls.Add(Me.tabOther)
        Me.tabApplications.ItemSize = New System.Drawing.Size(105, 30)
        Me.tabApplications.Location = New System.Drawing.Point(8, 54)
        Me.tabApplications.Margin = New System.Windows.Forms.Padding(4)
        Me.tabApplications.Name = "tabApplications"
        Me.tabApplications.SelectedIndex = 0
        Me.tabApplications.Size = New System.Drawing.Size(1138, 482)
        Me.tabApplications.TabIndex = 25
        '
        'tabSOLIDWORKS
        '
        Me.tabSOLIDWORKS.Controls.Add(Me.txtCutListItemsCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewCutListItems)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkWithReferencesAndConfigurations)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewReferencesWithConfiguration)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtReferenceWithConfigurationCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkWithDocCutListItems)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkExtractBitmap)
        Me.tabSOLIDWORKS.Controls.Add(Me.Label8)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewDrawingsRevisionTable)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSWDrawingsRevisionTable)
        Me.tabSOLIDWORKS.Controls.Add(Me.lblSWPoolFolder)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtSWPoolfolder)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtSWRevisonTableCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSWAssemblies)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSWParts)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSOLIDWORKS)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSWDrawings)
        Me.tabSOLIDWORKS.Controls.Add(Me.lblFilter)
        Me.tabSOLIDWORKS.Controls.Add(Me.TXTSWPropertiesFilter)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkWithReferences)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewReferences)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkWithDocProperties)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkSWForUpgradePool)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkWithDocVersion)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewConfigurations)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtReferenceCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtConfigurationNamesCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtPropertiesCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.chkGetAllConfigurationnames)
        Me.tabSOLIDWORKS.Controls.Add(Me.txtVersionCSVFile)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewProperties)
        Me.tabSOLIDWORKS.Controls.Add(Me.btoViewVersion)
        Me.tabSOLIDWORKS.Location = New System.Drawing.Point(4, 26)
        Me.tabSOLIDWORKS.Margin = New System.Windows.Forms.Padding(4)
        Me.tabSOLIDWORKS.Name = "tabSOLIDWORKS"
        Me.tabSOLIDWORKS.Padding = New System.Windows.Forms.Padding(4)
        Me.tabSOLIDWORKS.Size = New System.Drawing.Size(1130, 452)
        Me.tabSOLIDWORKS.TabIndex = 0
        Me.tabSOLIDWORKS.Text = "SOLIDWORKS"
        Me.tabSOLIDWORKS.UseVisualStyleBackColor = True
        '
        'txtCutListItemsCSVFile
        '
        Me.txtCutListItemsCSVFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCutListItemsCSVFile.Location = New System.Drawing.Point(781, 254)
        Me.txtCutListItemsCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCutListItemsCSVFile.Name = "txtCutListItemsCSVFile"
        Me.txtCutListItemsCSVFile.ReadOnly = True
        Me.txtCutListItemsCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtCutListItemsCSVFile.Size = New System.Drawing.Size(290, 23)
        Me.txtCutListItemsCSVFile.TabIndex = 42
        Me.txtCutListItemsCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btoViewCutListItems
        '
        Me.btoViewCutListItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewCutListItems.Location = New System.Drawing.Point(1075, 251)
        Me.btoViewCutListItems.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewCutListItems.Name = "btoViewCutListItems"
        Me.btoViewCutListItems.Size = New System.Drawing.Size(40, 25)
        Me.btoViewCutListItems.TabIndex = 43
        Me.btoViewCutListItems.Text = "..."
        Me.btoViewCutListItems.UseVisualStyleBackColor = True
        '
        'chkWithReferencesAndConfigurations
        '
        Me.chkWithReferencesAndConfigurations.Enabled = False
        Me.chkWithReferencesAndConfigurations.Location = New System.Drawing.Point(33, 287)
        Me.chkWithReferencesAndConfigurations.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithReferencesAndConfigurations.Name = "chkWithReferencesAndConfigurations"
        Me.chkWithReferencesAndConfigurations.Size = New System.Drawing.Size(216, 41)
        Me.chkWithReferencesAndConfigurations.TabIndex = 38
        Me.chkWithReferencesAndConfigurations.Text = "Get Parent Child References with configuration."
        Me.chkWithReferencesAndConfigurations.UseVisualStyleBackColor = True
        '
        'btoViewReferencesWithConfiguration
        '
        Me.btoViewReferencesWithConfiguration.Enabled = False
        Me.btoViewReferencesWithConfiguration.Location = New System.Drawing.Point(481, 293)
        Me.btoViewReferencesWithConfiguration.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewReferencesWithConfiguration.Name = "btoViewReferencesWithConfiguration"
        Me.btoViewReferencesWithConfiguration.Size = New System.Drawing.Size(40, 25)
        Me.btoViewReferencesWithConfiguration.TabIndex = 40
        Me.btoViewReferencesWithConfiguration.Text = "..."
        Me.btoViewReferencesWithConfiguration.UseVisualStyleBackColor = True
        '
        'txtReferenceWithConfigurationCSVFile
        '
        Me.txtReferenceWithConfigurationCSVFile.Enabled = False
        Me.txtReferenceWithConfigurationCSVFile.Location = New System.Drawing.Point(257, 293)
        Me.txtReferenceWithConfigurationCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtReferenceWithConfigurationCSVFile.Name = "txtReferenceWithConfigurationCSVFile"
        Me.txtReferenceWithConfigurationCSVFile.ReadOnly = True
        Me.txtReferenceWithConfigurationCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtReferenceWithConfigurationCSVFile.Size = New System.Drawing.Size(220, 23)
        Me.txtReferenceWithConfigurationCSVFile.TabIndex = 39
        Me.txtReferenceWithConfigurationCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkWithDocCutListItems
        '
        Me.chkWithDocCutListItems.AutoSize = True
        Me.chkWithDocCutListItems.Location = New System.Drawing.Point(548, 260)
        Me.chkWithDocCutListItems.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithDocCutListItems.Name = "chkWithDocCutListItems"
        Me.chkWithDocCutListItems.Size = New System.Drawing.Size(128, 21)
        Me.chkWithDocCutListItems.TabIndex = 41
        Me.chkWithDocCutListItems.Text = "Get CutlistItems"
        Me.chkWithDocCutListItems.UseVisualStyleBackColor = True
        '
        'chkExtractBitmap
        '
        Me.chkExtractBitmap.AutoSize = True
        Me.chkExtractBitmap.Enabled = False
        Me.chkExtractBitmap.Location = New System.Drawing.Point(548, 297)
        Me.chkExtractBitmap.Margin = New System.Windows.Forms.Padding(4)
        Me.chkExtractBitmap.Name = "chkExtractBitmap"
        Me.chkExtractBitmap.Size = New System.Drawing.Size(174, 21)
        Me.chkExtractBitmap.TabIndex = 37
        Me.chkExtractBitmap.Text = "Extract Preview-Bitmap"
        Me.chkExtractBitmap.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 162)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 17)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Options"
        '
        'btoViewDrawingsRevisionTable
        '
        Me.btoViewDrawingsRevisionTable.Location = New System.Drawing.Point(481, 191)
        Me.btoViewDrawingsRevisionTable.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewDrawingsRevisionTable.Name = "btoViewDrawingsRevisionTable"
        Me.btoViewDrawingsRevisionTable.Size = New System.Drawing.Size(40, 25)
        Me.btoViewDrawingsRevisionTable.TabIndex = 35
        Me.btoViewDrawingsRevisionTable.Text = "..."
        Me.btoViewDrawingsRevisionTable.UseVisualStyleBackColor = True
        '
        'chkSWDrawingsRevisionTable
        '
        Me.chkSWDrawingsRevisionTable.AutoSize = True
        Me.chkSWDrawingsRevisionTable.Location = New System.Drawing.Point(33, 194)
        Me.chkSWDrawingsRevisionTable.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWDrawingsRevisionTable.Name = "chkSWDrawingsRevisionTable"
        Me.chkSWDrawingsRevisionTable.Size = New System.Drawing.Size(173, 21)
        Me.chkSWDrawingsRevisionTable.TabIndex = 33
        Me.chkSWDrawingsRevisionTable.Text = "Drawing Version Table"
        Me.chkSWDrawingsRevisionTable.UseVisualStyleBackColor = True
        '
        'lblSWPoolFolder
        '
        Me.lblSWPoolFolder.Location = New System.Drawing.Point(408, 43)
        Me.lblSWPoolFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSWPoolFolder.Name = "lblSWPoolFolder"
        Me.lblSWPoolFolder.Size = New System.Drawing.Size(135, 96)
        Me.lblSWPoolFolder.TabIndex = 32
        Me.lblSWPoolFolder.Text = "Searchfolder or relative paths (..\released); separated with semicolon "
        '
        'txtSWPoolfolder
        '
        Me.txtSWPoolfolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSWPoolfolder.Location = New System.Drawing.Point(548, 43)
        Me.txtSWPoolfolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSWPoolfolder.Multiline = True
        Me.txtSWPoolfolder.Name = "txtSWPoolfolder"
        Me.txtSWPoolfolder.Size = New System.Drawing.Size(558, 96)
        Me.txtSWPoolfolder.TabIndex = 31
        Me.ctrlTooltip.SetToolTip(Me.txtSWPoolfolder, "Insert Search Folder or relative paths relative to referencing file for finding t" &
        "he references. Separate multiple Search Folder with a "";""")
        '
        'txtSWRevisonTableCSVFile
        '
        Me.txtSWRevisonTableCSVFile.Location = New System.Drawing.Point(257, 191)
        Me.txtSWRevisonTableCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSWRevisonTableCSVFile.Name = "txtSWRevisonTableCSVFile"
        Me.txtSWRevisonTableCSVFile.ReadOnly = True
        Me.txtSWRevisonTableCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtSWRevisonTableCSVFile.Size = New System.Drawing.Size(220, 23)
        Me.txtSWRevisonTableCSVFile.TabIndex = 34
        Me.txtSWRevisonTableCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkSWAssemblies
        '
        Me.chkSWAssemblies.AutoSize = True
        Me.chkSWAssemblies.Enabled = False
        Me.chkSWAssemblies.Location = New System.Drawing.Point(33, 70)
        Me.chkSWAssemblies.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWAssemblies.Name = "chkSWAssemblies"
        Me.chkSWAssemblies.Size = New System.Drawing.Size(271, 21)
        Me.chkSWAssemblies.TabIndex = 30
        Me.chkSWAssemblies.Text = "Assembies: .SLDASM/.ASM/_SLDASM"
        Me.chkSWAssemblies.UseVisualStyleBackColor = True
        '
        'chkSWParts
        '
        Me.chkSWParts.AutoSize = True
        Me.chkSWParts.Enabled = False
        Me.chkSWParts.Location = New System.Drawing.Point(33, 42)
        Me.chkSWParts.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWParts.Name = "chkSWParts"
        Me.chkSWParts.Size = New System.Drawing.Size(233, 21)
        Me.chkSWParts.TabIndex = 29
        Me.chkSWParts.Text = "Parts: .SLDPRT/.PRT/_SLDPRT"
        Me.chkSWParts.UseVisualStyleBackColor = True
        '
        'chkSOLIDWORKS
        '
        Me.chkSOLIDWORKS.AutoSize = True
        Me.chkSOLIDWORKS.Location = New System.Drawing.Point(8, 14)
        Me.chkSOLIDWORKS.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSOLIDWORKS.Name = "chkSOLIDWORKS"
        Me.chkSOLIDWORKS.Size = New System.Drawing.Size(193, 21)
        Me.chkSOLIDWORKS.TabIndex = 27
        Me.chkSOLIDWORKS.Text = "Scan SOLIDWORKS-Files"
        Me.chkSOLIDWORKS.UseVisualStyleBackColor = True
        '
        'chkSWDrawings
        '
        Me.chkSWDrawings.AutoSize = True
        Me.chkSWDrawings.Enabled = False
        Me.chkSWDrawings.Location = New System.Drawing.Point(33, 100)
        Me.chkSWDrawings.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWDrawings.Name = "chkSWDrawings"
        Me.chkSWDrawings.Size = New System.Drawing.Size(273, 21)
        Me.chkSWDrawings.TabIndex = 28
        Me.chkSWDrawings.Text = "Drawings: .SLDDRW/.DRW/_SLDDRW"
        Me.chkSWDrawings.UseVisualStyleBackColor = True
        '
        'lblFilter
        '
        Me.lblFilter.Enabled = False
        Me.lblFilter.Location = New System.Drawing.Point(24, 342)
        Me.lblFilter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(203, 74)
        Me.lblFilter.TabIndex = 26
        Me.lblFilter.Text = "Property name filter (<Name1>;<Name2>)"
        '
        'TXTSWPropertiesFilter
        '
        Me.TXTSWPropertiesFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXTSWPropertiesFilter.Enabled = False
        Me.TXTSWPropertiesFilter.Location = New System.Drawing.Point(252, 336)
        Me.TXTSWPropertiesFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.TXTSWPropertiesFilter.Multiline = True
        Me.TXTSWPropertiesFilter.Name = "TXTSWPropertiesFilter"
        Me.TXTSWPropertiesFilter.Size = New System.Drawing.Size(862, 90)
        Me.TXTSWPropertiesFilter.TabIndex = 25
        Me.ctrlTooltip.SetToolTip(Me.TXTSWPropertiesFilter, "Filter on only interesed Property Names. Use the "";"" to seperate multiple Proper" &
        "ty Names")
        '
        'chkWithReferences
        '
        Me.chkWithReferences.AutoSize = True
        Me.chkWithReferences.Enabled = False
        Me.chkWithReferences.Location = New System.Drawing.Point(33, 226)
        Me.chkWithReferences.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithReferences.Name = "chkWithReferences"
        Me.chkWithReferences.Size = New System.Drawing.Size(211, 21)
        Me.chkWithReferences.TabIndex = 2
        Me.chkWithReferences.Text = "Get Parent Child References"
        Me.chkWithReferences.UseVisualStyleBackColor = True
        '
        'btoViewReferences
        '
        Me.btoViewReferences.Enabled = False
        Me.btoViewReferences.Location = New System.Drawing.Point(481, 224)
        Me.btoViewReferences.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewReferences.Name = "btoViewReferences"
        Me.btoViewReferences.Size = New System.Drawing.Size(40, 25)
        Me.btoViewReferences.TabIndex = 10
        Me.btoViewReferences.Text = "..."
        Me.btoViewReferences.UseVisualStyleBackColor = True
        '
        'chkWithDocProperties
        '
        Me.chkWithDocProperties.AutoSize = True
        Me.chkWithDocProperties.Enabled = False
        Me.chkWithDocProperties.Location = New System.Drawing.Point(33, 258)
        Me.chkWithDocProperties.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithDocProperties.Name = "chkWithDocProperties"
        Me.chkWithDocProperties.Size = New System.Drawing.Size(190, 21)
        Me.chkWithDocProperties.TabIndex = 3
        Me.chkWithDocProperties.Text = "Get Document Properties"
        Me.chkWithDocProperties.UseVisualStyleBackColor = True
        '
        'chkSWForUpgradePool
        '
        Me.chkSWForUpgradePool.AutoSize = True
        Me.chkSWForUpgradePool.BackColor = System.Drawing.SystemColors.Window
        Me.chkSWForUpgradePool.Enabled = False
        Me.chkSWForUpgradePool.Location = New System.Drawing.Point(412, 14)
        Me.chkSWForUpgradePool.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSWForUpgradePool.Name = "chkSWForUpgradePool"
        Me.chkSWForUpgradePool.Size = New System.Drawing.Size(317, 21)
        Me.chkSWForUpgradePool.TabIndex = 11
        Me.chkSWForUpgradePool.Text = "Use Search Folder for referenced Documents"
        Me.chkSWForUpgradePool.UseVisualStyleBackColor = False
        '
        'chkWithDocVersion
        '
        Me.chkWithDocVersion.AutoSize = True
        Me.chkWithDocVersion.Enabled = False
        Me.chkWithDocVersion.Location = New System.Drawing.Point(548, 224)
        Me.chkWithDocVersion.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithDocVersion.Name = "chkWithDocVersion"
        Me.chkWithDocVersion.Size = New System.Drawing.Size(128, 21)
        Me.chkWithDocVersion.TabIndex = 6
        Me.chkWithDocVersion.Text = "Get Versioninfo"
        Me.chkWithDocVersion.UseVisualStyleBackColor = True
        '
        'btoViewConfigurations
        '
        Me.btoViewConfigurations.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewConfigurations.Enabled = False
        Me.btoViewConfigurations.Location = New System.Drawing.Point(1075, 186)
        Me.btoViewConfigurations.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewConfigurations.Name = "btoViewConfigurations"
        Me.btoViewConfigurations.Size = New System.Drawing.Size(40, 25)
        Me.btoViewConfigurations.TabIndex = 24
        Me.btoViewConfigurations.Text = "..."
        Me.btoViewConfigurations.UseVisualStyleBackColor = True
        '
        'txtReferenceCSVFile
        '
        Me.txtReferenceCSVFile.Enabled = False
        Me.txtReferenceCSVFile.Location = New System.Drawing.Point(257, 224)
        Me.txtReferenceCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtReferenceCSVFile.Name = "txtReferenceCSVFile"
        Me.txtReferenceCSVFile.ReadOnly = True
        Me.txtReferenceCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtReferenceCSVFile.Size = New System.Drawing.Size(220, 23)
        Me.txtReferenceCSVFile.TabIndex = 7
        Me.txtReferenceCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtConfigurationNamesCSVFile
        '
        Me.txtConfigurationNamesCSVFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConfigurationNamesCSVFile.Enabled = False
        Me.txtConfigurationNamesCSVFile.Location = New System.Drawing.Point(781, 186)
        Me.txtConfigurationNamesCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtConfigurationNamesCSVFile.Name = "txtConfigurationNamesCSVFile"
        Me.txtConfigurationNamesCSVFile.ReadOnly = True
        Me.txtConfigurationNamesCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtConfigurationNamesCSVFile.Size = New System.Drawing.Size(290, 23)
        Me.txtConfigurationNamesCSVFile.TabIndex = 23
        Me.txtConfigurationNamesCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPropertiesCSVFile
        '
        Me.txtPropertiesCSVFile.Enabled = False
        Me.txtPropertiesCSVFile.Location = New System.Drawing.Point(257, 254)
        Me.txtPropertiesCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPropertiesCSVFile.Name = "txtPropertiesCSVFile"
        Me.txtPropertiesCSVFile.ReadOnly = True
        Me.txtPropertiesCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtPropertiesCSVFile.Size = New System.Drawing.Size(220, 23)
        Me.txtPropertiesCSVFile.TabIndex = 8
        Me.txtPropertiesCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkGetAllConfigurationnames
        '
        Me.chkGetAllConfigurationnames.AutoSize = True
        Me.chkGetAllConfigurationnames.Enabled = False
        Me.chkGetAllConfigurationnames.Location = New System.Drawing.Point(548, 194)
        Me.chkGetAllConfigurationnames.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGetAllConfigurationnames.Name = "chkGetAllConfigurationnames"
        Me.chkGetAllConfigurationnames.Size = New System.Drawing.Size(189, 21)
        Me.chkGetAllConfigurationnames.TabIndex = 22
        Me.chkGetAllConfigurationnames.Text = "Get Configuration Names"
        Me.chkGetAllConfigurationnames.UseVisualStyleBackColor = True
        '
        'txtVersionCSVFile
        '
        Me.txtVersionCSVFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVersionCSVFile.Enabled = False
        Me.txtVersionCSVFile.Location = New System.Drawing.Point(781, 219)
        Me.txtVersionCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtVersionCSVFile.Name = "txtVersionCSVFile"
        Me.txtVersionCSVFile.ReadOnly = True
        Me.txtVersionCSVFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtVersionCSVFile.Size = New System.Drawing.Size(290, 23)
        Me.txtVersionCSVFile.TabIndex = 9
        Me.txtVersionCSVFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btoViewProperties
        '
        Me.btoViewProperties.Enabled = False
        Me.btoViewProperties.Location = New System.Drawing.Point(481, 255)
        Me.btoViewProperties.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewProperties.Name = "btoViewProperties"
        Me.btoViewProperties.Size = New System.Drawing.Size(41, 25)
        Me.btoViewProperties.TabIndex = 11
        Me.btoViewProperties.Text = "..."
        Me.btoViewProperties.UseVisualStyleBackColor = True
        '
        'btoViewVersion
        '
        Me.btoViewVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewVersion.Enabled = False
        Me.btoViewVersion.Location = New System.Drawing.Point(1075, 219)
        Me.btoViewVersion.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewVersion.Name = "btoViewVersion"
        Me.btoViewVersion.Size = New System.Drawing.Size(40, 25)
        Me.btoViewVersion.TabIndex = 12
        Me.btoViewVersion.Text = "..."
        Me.btoViewVersion.UseVisualStyleBackColor = True
        '
        'tabInventor
        '
        Me.tabInventor.Controls.Add(Me.chkIsIFactory)
        Me.tabInventor.Controls.Add(Me.txtiFactoryCSVFileInventor)
        Me.tabInventor.Controls.Add(Me.btoViewiFactoryInventor)
        Me.tabInventor.Controls.Add(Me.Label21)
        Me.tabInventor.Controls.Add(Me.txtINVPoolfolder)
        Me.tabInventor.Controls.Add(Me.chkINVforUpgradePool)
        Me.tabInventor.Controls.Add(Me.Label19)
        Me.tabInventor.Controls.Add(Me.chkInvAssemblies)
        Me.tabInventor.Controls.Add(Me.chkInvParts)
        Me.tabInventor.Controls.Add(Me.chkInvDrawings)
        Me.tabInventor.Controls.Add(Me.chkInventor)
        Me.tabInventor.Controls.Add(Me.lblINVPropertiesFilter)
        Me.tabInventor.Controls.Add(Me.txtINVPropertiesFilter)
        Me.tabInventor.Controls.Add(Me.chkWithReferencesInventor)
        Me.tabInventor.Controls.Add(Me.btoViewReferencesInventor)
        Me.tabInventor.Controls.Add(Me.chkWithDocPropertiesInventor)
        Me.tabInventor.Controls.Add(Me.chkWithDocVersionInventor)
        Me.tabInventor.Controls.Add(Me.txtReferenceCSVFileInventor)
        Me.tabInventor.Controls.Add(Me.txtPropertiesCSVFileInventor)
        Me.tabInventor.Controls.Add(Me.txtVersionCSVFileInventor)
        Me.tabInventor.Controls.Add(Me.btoViewPropertiesInventor)
        Me.tabInventor.Controls.Add(Me.btoViewVersionInventor)
        Me.tabInventor.Location = New System.Drawing.Point(4, 44)
        Me.tabInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.tabInventor.Name = "tabInventor"
        Me.tabInventor.Padding = New System.Windows.Forms.Padding(4)
        Me.tabInventor.Size = New System.Drawing.Size(1130, 434)
        Me.tabInventor.TabIndex = 1
        Me.tabInventor.Text = "AUTODESK Inventor"
        Me.tabInventor.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(411, 53)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(135, 96)
        Me.Label21.TabIndex = 61
        Me.Label21.Text = "Searchfolder or relative paths (..\released); separated with semicolon "
        '
        'txtINVPoolfolder
        '
        Me.txtINVPoolfolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtINVPoolfolder.Location = New System.Drawing.Point(554, 50)
        Me.txtINVPoolfolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtINVPoolfolder.Multiline = True
        Me.txtINVPoolfolder.Name = "txtINVPoolfolder"
        Me.txtINVPoolfolder.Size = New System.Drawing.Size(530, 96)
        Me.txtINVPoolfolder.TabIndex = 60
        Me.ctrlTooltip.SetToolTip(Me.txtINVPoolfolder, "Insert Search Folder or relative paths relative to referencing file for finding t" &
        "he references. Separate multiple Search Folder with a "";""")
        '
        'chkINVforUpgradePool
        '
        Me.chkINVforUpgradePool.AutoSize = True
        Me.chkINVforUpgradePool.BackColor = System.Drawing.SystemColors.Window
        Me.chkINVforUpgradePool.Location = New System.Drawing.Point(336, 18)
        Me.chkINVforUpgradePool.Margin = New System.Windows.Forms.Padding(4)
        Me.chkINVforUpgradePool.Name = "chkINVforUpgradePool"
        Me.chkINVforUpgradePool.Size = New System.Drawing.Size(317, 21)
        Me.chkINVforUpgradePool.TabIndex = 59
        Me.chkINVforUpgradePool.Text = "Use Search Folder for referenced Documents"
        Me.chkINVforUpgradePool.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 159)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(57, 17)
        Me.Label19.TabIndex = 58
        Me.Label19.Text = "Options"
        '
        'chkInvAssemblies
        '
        Me.chkInvAssemblies.AutoSize = True
        Me.chkInvAssemblies.Enabled = False
        Me.chkInvAssemblies.Location = New System.Drawing.Point(39, 75)
        Me.chkInvAssemblies.Margin = New System.Windows.Forms.Padding(4)
        Me.chkInvAssemblies.Name = "chkInvAssemblies"
        Me.chkInvAssemblies.Size = New System.Drawing.Size(133, 21)
        Me.chkInvAssemblies.TabIndex = 57
        Me.chkInvAssemblies.Text = "Assembies: .IAM"
        Me.chkInvAssemblies.UseVisualStyleBackColor = True
        '
        'chkInvParts
        '
        Me.chkInvParts.AutoSize = True
        Me.chkInvParts.Enabled = False
        Me.chkInvParts.Location = New System.Drawing.Point(39, 47)
        Me.chkInvParts.Margin = New System.Windows.Forms.Padding(4)
        Me.chkInvParts.Name = "chkInvParts"
        Me.chkInvParts.Size = New System.Drawing.Size(96, 21)
        Me.chkInvParts.TabIndex = 56
        Me.chkInvParts.Text = "Parts: .IPT"
        Me.chkInvParts.UseVisualStyleBackColor = True
        '
        'chkInvDrawings
        '
        Me.chkInvDrawings.AutoSize = True
        Me.chkInvDrawings.Enabled = False
        Me.chkInvDrawings.Location = New System.Drawing.Point(39, 105)
        Me.chkInvDrawings.Margin = New System.Windows.Forms.Padding(4)
        Me.chkInvDrawings.Name = "chkInvDrawings"
        Me.chkInvDrawings.Size = New System.Drawing.Size(168, 21)
        Me.chkInvDrawings.TabIndex = 55
        Me.chkInvDrawings.Text = "Drawings: .IDW/.DWG"
        Me.chkInvDrawings.UseVisualStyleBackColor = True
        '
        'chkInventor
        '
        Me.chkInventor.AutoSize = True
        Me.chkInventor.Location = New System.Drawing.Point(9, 21)
        Me.chkInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.chkInventor.Name = "chkInventor"
        Me.chkInventor.Size = New System.Drawing.Size(151, 21)
        Me.chkInventor.TabIndex = 38
        Me.chkInventor.Text = "Scan Inventor-Files"
        Me.chkInventor.UseVisualStyleBackColor = True
        '
        'lblINVPropertiesFilter
        '
        Me.lblINVPropertiesFilter.Enabled = False
        Me.lblINVPropertiesFilter.Location = New System.Drawing.Point(57, 239)
        Me.lblINVPropertiesFilter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblINVPropertiesFilter.Name = "lblINVPropertiesFilter"
        Me.lblINVPropertiesFilter.Size = New System.Drawing.Size(163, 33)
        Me.lblINVPropertiesFilter.TabIndex = 37
        Me.lblINVPropertiesFilter.Text = "iProperty name filter (<Name1>;<Name2>)"
        '
        'txtINVPropertiesFilter
        '
        Me.txtINVPropertiesFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtINVPropertiesFilter.Enabled = False
        Me.txtINVPropertiesFilter.Location = New System.Drawing.Point(223, 244)
        Me.txtINVPropertiesFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.txtINVPropertiesFilter.Name = "txtINVPropertiesFilter"
        Me.txtINVPropertiesFilter.ReadOnly = True
        Me.txtINVPropertiesFilter.Size = New System.Drawing.Size(272, 23)
        Me.txtINVPropertiesFilter.TabIndex = 36
        '
        'chkWithReferencesInventor
        '
        Me.chkWithReferencesInventor.AutoSize = True
        Me.chkWithReferencesInventor.Enabled = False
        Me.chkWithReferencesInventor.Location = New System.Drawing.Point(39, 183)
        Me.chkWithReferencesInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithReferencesInventor.Name = "chkWithReferencesInventor"
        Me.chkWithReferencesInventor.Size = New System.Drawing.Size(130, 21)
        Me.chkWithReferencesInventor.TabIndex = 25
        Me.chkWithReferencesInventor.Text = "Get References"
        Me.chkWithReferencesInventor.UseVisualStyleBackColor = True
        '
        'btoViewReferencesInventor
        '
        Me.btoViewReferencesInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewReferencesInventor.Enabled = False
        Me.btoViewReferencesInventor.Location = New System.Drawing.Point(504, 176)
        Me.btoViewReferencesInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewReferencesInventor.Name = "btoViewReferencesInventor"
        Me.btoViewReferencesInventor.Size = New System.Drawing.Size(40, 25)
        Me.btoViewReferencesInventor.TabIndex = 31
        Me.btoViewReferencesInventor.Text = "..."
        Me.btoViewReferencesInventor.UseVisualStyleBackColor = True
        '
        'chkWithDocPropertiesInventor
        '
        Me.chkWithDocPropertiesInventor.AutoSize = True
        Me.chkWithDocPropertiesInventor.Enabled = False
        Me.chkWithDocPropertiesInventor.Location = New System.Drawing.Point(39, 213)
        Me.chkWithDocPropertiesInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithDocPropertiesInventor.Name = "chkWithDocPropertiesInventor"
        Me.chkWithDocPropertiesInventor.Size = New System.Drawing.Size(125, 21)
        Me.chkWithDocPropertiesInventor.TabIndex = 26
        Me.chkWithDocPropertiesInventor.Text = "Get iProperties"
        Me.chkWithDocPropertiesInventor.UseVisualStyleBackColor = True
        '
        'chkWithDocVersionInventor
        '
        Me.chkWithDocVersionInventor.AutoSize = True
        Me.chkWithDocVersionInventor.Enabled = False
        Me.chkWithDocVersionInventor.Location = New System.Drawing.Point(39, 279)
        Me.chkWithDocVersionInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithDocVersionInventor.Name = "chkWithDocVersionInventor"
        Me.chkWithDocVersionInventor.Size = New System.Drawing.Size(128, 21)
        Me.chkWithDocVersionInventor.TabIndex = 27
        Me.chkWithDocVersionInventor.Text = "Get Versioninfo"
        Me.chkWithDocVersionInventor.UseVisualStyleBackColor = True
        '
        'txtReferenceCSVFileInventor
        '
        Me.txtReferenceCSVFileInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReferenceCSVFileInventor.Enabled = False
        Me.txtReferenceCSVFileInventor.Location = New System.Drawing.Point(223, 180)
        Me.txtReferenceCSVFileInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtReferenceCSVFileInventor.Name = "txtReferenceCSVFileInventor"
        Me.txtReferenceCSVFileInventor.ReadOnly = True
        Me.txtReferenceCSVFileInventor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtReferenceCSVFileInventor.Size = New System.Drawing.Size(272, 23)
        Me.txtReferenceCSVFileInventor.TabIndex = 28
        '
        'txtPropertiesCSVFileInventor
        '
        Me.txtPropertiesCSVFileInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropertiesCSVFileInventor.Enabled = False
        Me.txtPropertiesCSVFileInventor.Location = New System.Drawing.Point(223, 210)
        Me.txtPropertiesCSVFileInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPropertiesCSVFileInventor.Name = "txtPropertiesCSVFileInventor"
        Me.txtPropertiesCSVFileInventor.ReadOnly = True
        Me.txtPropertiesCSVFileInventor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtPropertiesCSVFileInventor.Size = New System.Drawing.Size(272, 23)
        Me.txtPropertiesCSVFileInventor.TabIndex = 29
        '
        'txtVersionCSVFileInventor
        '
        Me.txtVersionCSVFileInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVersionCSVFileInventor.Enabled = False
        Me.txtVersionCSVFileInventor.Location = New System.Drawing.Point(223, 276)
        Me.txtVersionCSVFileInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtVersionCSVFileInventor.Name = "txtVersionCSVFileInventor"
        Me.txtVersionCSVFileInventor.ReadOnly = True
        Me.txtVersionCSVFileInventor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtVersionCSVFileInventor.Size = New System.Drawing.Size(272, 23)
        Me.txtVersionCSVFileInventor.TabIndex = 30
        '
        'btoViewPropertiesInventor
        '
        Me.btoViewPropertiesInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewPropertiesInventor.Enabled = False
        Me.btoViewPropertiesInventor.Location = New System.Drawing.Point(504, 210)
        Me.btoViewPropertiesInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewPropertiesInventor.Name = "btoViewPropertiesInventor"
        Me.btoViewPropertiesInventor.Size = New System.Drawing.Size(40, 25)
        Me.btoViewPropertiesInventor.TabIndex = 33
        Me.btoViewPropertiesInventor.Text = "..."
        Me.btoViewPropertiesInventor.UseVisualStyleBackColor = True
        '
        'btoViewVersionInventor
        '
        Me.btoViewVersionInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewVersionInventor.Enabled = False
        Me.btoViewVersionInventor.Location = New System.Drawing.Point(504, 274)
        Me.btoViewVersionInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewVersionInventor.Name = "btoViewVersionInventor"
        Me.btoViewVersionInventor.Size = New System.Drawing.Size(40, 25)
        Me.btoViewVersionInventor.TabIndex = 35
        Me.btoViewVersionInventor.Text = "..."
        Me.btoViewVersionInventor.UseVisualStyleBackColor = True
        '
        'tabSE
        '
        Me.tabSE.Controls.Add(Me.Label18)
        Me.tabSE.Controls.Add(Me.chkSEAssemblies)
        Me.tabSE.Controls.Add(Me.chkSEParts)
        Me.tabSE.Controls.Add(Me.chkSEDrawings)
        Me.tabSE.Controls.Add(Me.Label17)
        Me.tabSE.Controls.Add(Me.chkSolidEdge)
        Me.tabSE.Controls.Add(Me.lblSEPropertiesFilter)
        Me.tabSE.Controls.Add(Me.txtSEPropertiesFilter)
        Me.tabSE.Controls.Add(Me.chkWithReferencesSolidEdge)
        Me.tabSE.Controls.Add(Me.btoViewReferencesSolidEdge)
        Me.tabSE.Controls.Add(Me.chkWithPropertiesSolidEdge)
        Me.tabSE.Controls.Add(Me.txtReferenceCSVFileSolidEdge)
        Me.tabSE.Controls.Add(Me.txtPropertiesCSVFileSolidEdge)
        Me.tabSE.Controls.Add(Me.btoViewPropertiesSolidEdge)
        Me.tabSE.Location = New System.Drawing.Point(4, 26)
        Me.tabSE.Margin = New System.Windows.Forms.Padding(4)
        Me.tabSE.Name = "tabSE"
        Me.tabSE.Padding = New System.Windows.Forms.Padding(4)
        Me.tabSE.Size = New System.Drawing.Size(1130, 452)
        Me.tabSE.TabIndex = 3
        Me.tabSE.Text = "Solid Edge"
        Me.tabSE.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 154)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(57, 17)
        Me.Label18.TabIndex = 55
        Me.Label18.Text = "Options"
        '
        'chkSEAssemblies
        '
        Me.chkSEAssemblies.AutoSize = True
        Me.chkSEAssemblies.Enabled = False
        Me.chkSEAssemblies.Location = New System.Drawing.Point(33, 78)
        Me.chkSEAssemblies.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSEAssemblies.Name = "chkSEAssemblies"
        Me.chkSEAssemblies.Size = New System.Drawing.Size(139, 21)
        Me.chkSEAssemblies.TabIndex = 54
        Me.chkSEAssemblies.Text = "Assembies: .ASM"
        Me.chkSEAssemblies.UseVisualStyleBackColor = True
        '
        'chkSEParts
        '
        Me.chkSEParts.AutoSize = True
        Me.chkSEParts.Enabled = False
        Me.chkSEParts.Location = New System.Drawing.Point(33, 49)
        Me.chkSEParts.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSEParts.Name = "chkSEParts"
        Me.chkSEParts.Size = New System.Drawing.Size(140, 21)
        Me.chkSEParts.TabIndex = 53
        Me.chkSEParts.Text = "Parts: .PAR/.PSM"
        Me.chkSEParts.UseVisualStyleBackColor = True
        '
        'chkSEDrawings
        '
        Me.chkSEDrawings.AutoSize = True
        Me.chkSEDrawings.Enabled = False
        Me.chkSEDrawings.Location = New System.Drawing.Point(33, 107)
        Me.chkSEDrawings.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSEDrawings.Name = "chkSEDrawings"
        Me.chkSEDrawings.Size = New System.Drawing.Size(127, 21)
        Me.chkSEDrawings.TabIndex = 52
        Me.chkSEDrawings.Text = "Drawings: .DFT"
        Me.chkSEDrawings.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(271, 401)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(272, 17)
        Me.Label17.TabIndex = 51
        Me.Label17.Text = "*) Solid Edge-Installation/License required"
        '
        'chkSolidEdge
        '
        Me.chkSolidEdge.AutoSize = True
        Me.chkSolidEdge.Location = New System.Drawing.Point(11, 21)
        Me.chkSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSolidEdge.Name = "chkSolidEdge"
        Me.chkSolidEdge.Size = New System.Drawing.Size(168, 21)
        Me.chkSolidEdge.TabIndex = 50
        Me.chkSolidEdge.Text = "Scan Solid Edge-Files"
        Me.chkSolidEdge.UseVisualStyleBackColor = True
        '
        'lblSEPropertiesFilter
        '
        Me.lblSEPropertiesFilter.Enabled = False
        Me.lblSEPropertiesFilter.Location = New System.Drawing.Point(45, 236)
        Me.lblSEPropertiesFilter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSEPropertiesFilter.Name = "lblSEPropertiesFilter"
        Me.lblSEPropertiesFilter.Size = New System.Drawing.Size(169, 33)
        Me.lblSEPropertiesFilter.TabIndex = 49
        Me.lblSEPropertiesFilter.Text = "Property name filter (<Name1>;<Name2>)"
        '
        'txtSEPropertiesFilter
        '
        Me.txtSEPropertiesFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSEPropertiesFilter.Enabled = False
        Me.txtSEPropertiesFilter.Location = New System.Drawing.Point(223, 244)
        Me.txtSEPropertiesFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSEPropertiesFilter.Name = "txtSEPropertiesFilter"
        Me.txtSEPropertiesFilter.ReadOnly = True
        Me.txtSEPropertiesFilter.Size = New System.Drawing.Size(247, 23)
        Me.txtSEPropertiesFilter.TabIndex = 48
        '
        'chkWithReferencesSolidEdge
        '
        Me.chkWithReferencesSolidEdge.AutoSize = True
        Me.chkWithReferencesSolidEdge.Enabled = False
        Me.chkWithReferencesSolidEdge.Location = New System.Drawing.Point(33, 185)
        Me.chkWithReferencesSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithReferencesSolidEdge.Name = "chkWithReferencesSolidEdge"
        Me.chkWithReferencesSolidEdge.Size = New System.Drawing.Size(135, 21)
        Me.chkWithReferencesSolidEdge.TabIndex = 39
        Me.chkWithReferencesSolidEdge.Text = "Get References*"
        Me.chkWithReferencesSolidEdge.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.chkWithReferencesSolidEdge.UseVisualStyleBackColor = True
        '
        'btoViewReferencesSolidEdge
        '
        Me.btoViewReferencesSolidEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewReferencesSolidEdge.Enabled = False
        Me.btoViewReferencesSolidEdge.Location = New System.Drawing.Point(479, 181)
        Me.btoViewReferencesSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewReferencesSolidEdge.Name = "btoViewReferencesSolidEdge"
        Me.btoViewReferencesSolidEdge.Size = New System.Drawing.Size(40, 25)
        Me.btoViewReferencesSolidEdge.TabIndex = 45
        Me.btoViewReferencesSolidEdge.Text = "..."
        Me.btoViewReferencesSolidEdge.UseVisualStyleBackColor = True
        '
        'chkWithPropertiesSolidEdge
        '
        Me.chkWithPropertiesSolidEdge.AutoSize = True
        Me.chkWithPropertiesSolidEdge.Enabled = False
        Me.chkWithPropertiesSolidEdge.Location = New System.Drawing.Point(33, 212)
        Me.chkWithPropertiesSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWithPropertiesSolidEdge.Name = "chkWithPropertiesSolidEdge"
        Me.chkWithPropertiesSolidEdge.Size = New System.Drawing.Size(122, 21)
        Me.chkWithPropertiesSolidEdge.TabIndex = 40
        Me.chkWithPropertiesSolidEdge.Text = "Get Properties"
        Me.chkWithPropertiesSolidEdge.UseVisualStyleBackColor = True
        '
        'txtReferenceCSVFileSolidEdge
        '
        Me.txtReferenceCSVFileSolidEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReferenceCSVFileSolidEdge.Enabled = False
        Me.txtReferenceCSVFileSolidEdge.Location = New System.Drawing.Point(223, 180)
        Me.txtReferenceCSVFileSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.txtReferenceCSVFileSolidEdge.Name = "txtReferenceCSVFileSolidEdge"
        Me.txtReferenceCSVFileSolidEdge.ReadOnly = True
        Me.txtReferenceCSVFileSolidEdge.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtReferenceCSVFileSolidEdge.Size = New System.Drawing.Size(247, 23)
        Me.txtReferenceCSVFileSolidEdge.TabIndex = 42
        '
        'txtPropertiesCSVFileSolidEdge
        '
        Me.txtPropertiesCSVFileSolidEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropertiesCSVFileSolidEdge.Enabled = False
        Me.txtPropertiesCSVFileSolidEdge.Location = New System.Drawing.Point(223, 212)
        Me.txtPropertiesCSVFileSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPropertiesCSVFileSolidEdge.Name = "txtPropertiesCSVFileSolidEdge"
        Me.txtPropertiesCSVFileSolidEdge.ReadOnly = True
        Me.txtPropertiesCSVFileSolidEdge.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtPropertiesCSVFileSolidEdge.Size = New System.Drawing.Size(247, 23)
        Me.txtPropertiesCSVFileSolidEdge.TabIndex = 43
        '
        'btoViewPropertiesSolidEdge
        '
        Me.btoViewPropertiesSolidEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewPropertiesSolidEdge.Enabled = False
        Me.btoViewPropertiesSolidEdge.Location = New System.Drawing.Point(479, 210)
        Me.btoViewPropertiesSolidEdge.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewPropertiesSolidEdge.Name = "btoViewPropertiesSolidEdge"
        Me.btoViewPropertiesSolidEdge.Size = New System.Drawing.Size(40, 25)
        Me.btoViewPropertiesSolidEdge.TabIndex = 46
        Me.btoViewPropertiesSolidEdge.Text = "..."
        Me.btoViewPropertiesSolidEdge.UseVisualStyleBackColor = True
        '
        'tabOther
        '
        Me.tabOther.Controls.Add(Me.chkCheckAllOtherFiles)
        Me.tabOther.Controls.Add(Me.txtAllDocumentsCSVFile)
        Me.tabOther.Controls.Add(Me.chkGetAllFileInformation)
        Me.tabOther.Controls.Add(Me.btoViewtxtAllDocuments)
        Me.tabOther.Location = New System.Drawing.Point(4, 34)
        Me.tabOther.Margin = New System.Windows.Forms.Padding(4)
        Me.tabOther.Name = "tabOther"
        Me.tabOther.Padding = New System.Windows.Forms.Padding(4)
        Me.tabOther.Size = New System.Drawing.Size(1130, 444)
        Me.tabOther.TabIndex = 2
        Me.tabOther.Text = "All Documents"
        Me.tabOther.UseVisualStyleBackColor = True
        '
        'chkCheckAllOtherFiles
        '
        Me.chkCheckAllOtherFiles.AutoSize = True
        Me.chkCheckAllOtherFiles.Checked = True
        Me.chkCheckAllOtherFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheckAllOtherFiles.Location = New System.Drawing.Point(8, 21)
        Me.chkCheckAllOtherFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCheckAllOtherFiles.Name = "chkCheckAllOtherFiles"
        Me.chkCheckAllOtherFiles.Size = New System.Drawing.Size(113, 21)
        Me.chkCheckAllOtherFiles.TabIndex = 39
        Me.chkCheckAllOtherFiles.Text = "Scan all Files"
        Me.chkCheckAllOtherFiles.UseVisualStyleBackColor = True
        '
        'txtAllDocumentsCSVFile
        '
        Me.txtAllDocumentsCSVFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAllDocumentsCSVFile.Enabled = False
        Me.txtAllDocumentsCSVFile.Location = New System.Drawing.Point(244, 46)
        Me.txtAllDocumentsCSVFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAllDocumentsCSVFile.Name = "txtAllDocumentsCSVFile"
        Me.txtAllDocumentsCSVFile.ReadOnly = True
        Me.txtAllDocumentsCSVFile.Size = New System.Drawing.Size(250, 23)
        Me.txtAllDocumentsCSVFile.TabIndex = 17
        '
        'chkGetAllFileInformation
        '
        Me.chkGetAllFileInformation.AutoSize = True
        Me.chkGetAllFileInformation.Checked = True
        Me.chkGetAllFileInformation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGetAllFileInformation.Enabled = False
        Me.chkGetAllFileInformation.Location = New System.Drawing.Point(31, 49)
        Me.chkGetAllFileInformation.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGetAllFileInformation.Name = "chkGetAllFileInformation"
        Me.chkGetAllFileInformation.Size = New System.Drawing.Size(149, 21)
        Me.chkGetAllFileInformation.TabIndex = 16
        Me.chkGetAllFileInformation.Text = "Get Fileinformation"
        Me.chkGetAllFileInformation.UseVisualStyleBackColor = True
        '
        'btoViewtxtAllDocuments
        '
        Me.btoViewtxtAllDocuments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewtxtAllDocuments.Enabled = False
        Me.btoViewtxtAllDocuments.Location = New System.Drawing.Point(503, 46)
        Me.btoViewtxtAllDocuments.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewtxtAllDocuments.Name = "btoViewtxtAllDocuments"
        Me.btoViewtxtAllDocuments.Size = New System.Drawing.Size(40, 25)
        Me.btoViewtxtAllDocuments.TabIndex = 18
        Me.btoViewtxtAllDocuments.Text = "..."
        Me.btoViewtxtAllDocuments.UseVisualStyleBackColor = True
        '
        'btoViewError
        '
        Me.btoViewError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewError.Location = New System.Drawing.Point(1106, 549)
        Me.btoViewError.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewError.Name = "btoViewError"
        Me.btoViewError.Size = New System.Drawing.Size(40, 25)
        Me.btoViewError.TabIndex = 14
        Me.btoViewError.Text = "..."
        Me.btoViewError.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 554)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 17)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Error Logfile"
        '
        'CtrlTab
        '
        Me.CtrlTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlTab.Controls.Add(Me.tpCsvExport)
        Me.CtrlTab.Controls.Add(Me.tpDatabaseExport)
        Me.CtrlTab.Controls.Add(Me.tpJobBoxExport)
        Me.CtrlTab.ImageList = Me.ctrlIL
        Me.CtrlTab.ItemSize = New System.Drawing.Size(69, 30)
        Me.CtrlTab.Location = New System.Drawing.Point(16, 5)
        Me.CtrlTab.Margin = New System.Windows.Forms.Padding(4)
        Me.CtrlTab.Multiline = True
        Me.CtrlTab.Name = "CtrlTab"
        Me.CtrlTab.SelectedIndex = 0
        Me.CtrlTab.ShowToolTips = True
        Me.CtrlTab.Size = New System.Drawing.Size(1202, 626)
        Me.CtrlTab.TabIndex = 10
        '
        'ctrlIL
        '
        Me.ctrlIL.ImageStream = CType(resources.GetObject("ctrlIL.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ctrlIL.TransparentColor = System.Drawing.Color.Transparent
        Me.ctrlIL.Images.SetKeyName(0, "New.png")
        Me.ctrlIL.Images.SetKeyName(1, "database-server.png")
        Me.ctrlIL.Images.SetKeyName(2, "JobBoxServer.ico")
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Menu
        Me.lblVersion.Location = New System.Drawing.Point(138, 768)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(4)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(184, 22)
        Me.lblVersion.TabIndex = 28
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctrlProgress.Location = New System.Drawing.Point(522, 769)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(515, 23)
        Me.ctrlProgress.TabIndex = 29
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(454, 771)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(62, 16)
        Me.lblProgress.TabIndex = 30
        Me.lblProgress.Text = "Progress"
        '
        'chkIsIFactory
        '
        Me.chkIsIFactory.AutoSize = True
        Me.chkIsIFactory.Enabled = False
        Me.chkIsIFactory.Location = New System.Drawing.Point(39, 310)
        Me.chkIsIFactory.Margin = New System.Windows.Forms.Padding(4)
        Me.chkIsIFactory.Name = "chkIsIFactory"
        Me.chkIsIFactory.Size = New System.Drawing.Size(166, 21)
        Me.chkIsIFactory.TabIndex = 62
        Me.chkIsIFactory.Text = "Check iFactory (iPart)"
        Me.chkIsIFactory.UseVisualStyleBackColor = True
        '
        'txtiFactoryCSVFileInventor
        '
        Me.txtiFactoryCSVFileInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtiFactoryCSVFileInventor.Enabled = False
        Me.txtiFactoryCSVFileInventor.Location = New System.Drawing.Point(223, 307)
        Me.txtiFactoryCSVFileInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtiFactoryCSVFileInventor.Name = "txtiFactoryCSVFileInventor"
        Me.txtiFactoryCSVFileInventor.ReadOnly = True
        Me.txtiFactoryCSVFileInventor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtiFactoryCSVFileInventor.Size = New System.Drawing.Size(272, 23)
        Me.txtiFactoryCSVFileInventor.TabIndex = 63
        '
        'btoViewiFactoryInventor
        '
        Me.btoViewiFactoryInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btoViewiFactoryInventor.Enabled = False
        Me.btoViewiFactoryInventor.Location = New System.Drawing.Point(504, 305)
        Me.btoViewiFactoryInventor.Margin = New System.Windows.Forms.Padding(4)
        Me.btoViewiFactoryInventor.Name = "btoViewiFactoryInventor"
        Me.btoViewiFactoryInventor.Size = New System.Drawing.Size(40, 25)
        Me.btoViewiFactoryInventor.TabIndex = 64
        Me.btoViewiFactoryInventor.Text = "..."
        Me.btoViewiFactoryInventor.UseVisualStyleBackColor = True
        '
        'ApplicationForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1228, 840)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.ctrlProgress)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.txtINFO)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.chkShowLog)
        Me.Controls.Add(Me.CtrlTab)
        Me.Controls.Add(Me.btoStart)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(1230, 688)
        Me.Name = "ApplicationForm"
        Me.Text = "FilesReader"
        Me.tpJobBoxExport.ResumeLayout(False)
        Me.tpJobBoxExport.PerformLayout()
        Me.tpDatabaseExport.ResumeLayout(False)
        Me.tpDatabaseExport.PerformLayout()
        Me.tpCsvExport.ResumeLayout(False)
        Me.tpCsvExport.PerformLayout()
        Me.tabApplications.ResumeLayout(False)
        Me.tabSOLIDWORKS.ResumeLayout(False)
        Me.tabSOLIDWORKS.PerformLayout()
        Me.tabInventor.ResumeLayout(False)
        Me.tabInventor.PerformLayout()
        Me.tabSE.ResumeLayout(False)
        Me.tabSE.PerformLayout()
        Me.tabOther.ResumeLayout(False)
        Me.tabOther.PerformLayout()
        Me.CtrlTab.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
