<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabConfig = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkUseDefaultArchivePath = New System.Windows.Forms.CheckBox()
        Me.btnArchivePathBrowse = New System.Windows.Forms.Button()
        Me.txtArchivePath = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkUseCompanyKey = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cboProjectFormat = New System.Windows.Forms.ComboBox()
        Me.lblProjectFormat = New System.Windows.Forms.Label()
        Me.cboProjectFolder = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboClientFormat = New System.Windows.Forms.ComboBox()
        Me.lblClientFormat = New System.Windows.Forms.Label()
        Me.cboClientFolder = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkUseDefaultReviewPath = New System.Windows.Forms.CheckBox()
        Me.btnReviewPathBrowse = New System.Windows.Forms.Button()
        Me.txtReviewPath = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkUseDefaultAttPath = New System.Windows.Forms.CheckBox()
        Me.btnAttPathBrowse = New System.Windows.Forms.Button()
        Me.txtAttPath = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnTempPathBrowse = New System.Windows.Forms.Button()
        Me.txtTempPath = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnLogPathBrowse = New System.Windows.Forms.Button()
        Me.txtLogPath = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnFilePathBrowse = New System.Windows.Forms.Button()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSubFolderPathBrowse = New System.Windows.Forms.Button()
        Me.txtSubFolderPath = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnTestWebURL = New System.Windows.Forms.Button()
        Me.chkCheckForUpdates = New System.Windows.Forms.CheckBox()
        Me.txtWebURL = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkDBEncryptConnectionString = New System.Windows.Forms.CheckBox()
        Me.txtWebDBDatabase = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtWebDBServer = New System.Windows.Forms.TextBox()
        Me.btnTestWebDb = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtWebDBUserID = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtWebDBPassword = New System.Windows.Forms.TextBox()
        Me.tabSearch = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtIndexingCatalog = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtIndexingPath = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtIndexingServer = New System.Windows.Forms.TextBox()
        Me.tabConvert = New System.Windows.Forms.TabPage()
        Me.chkMoveFiles = New System.Windows.Forms.CheckBox()
        Me.btnDeActivate = New System.Windows.Forms.Button()
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCompanyKey = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnSetAttSize = New System.Windows.Forms.Button()
        Me.btnVerifyNames = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblVerifyNames = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblAttachmentsTotal = New System.Windows.Forms.Label()
        Me.lblAttachmentsCount = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.prgAttachments = New System.Windows.Forms.ProgressBar()
        Me.lblFilesTotal = New System.Windows.Forms.Label()
        Me.lblFilesCount = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.prgFiles = New System.Windows.Forms.ProgressBar()
        Me.lblFoldersTotal = New System.Windows.Forms.Label()
        Me.lblFoldersCount = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.prgFolders = New System.Windows.Forms.ProgressBar()
        Me.lblSecurityTotal = New System.Windows.Forms.Label()
        Me.lblSecurityCount = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.prgSecurity = New System.Windows.Forms.ProgressBar()
        Me.lblCompaniesTotal = New System.Windows.Forms.Label()
        Me.lblCompaniesCount = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.prgCompanies = New System.Windows.Forms.ProgressBar()
        Me.btnBeginConversion = New System.Windows.Forms.Button()
        Me.chkArchiveInactiveProjects = New System.Windows.Forms.CheckBox()
        Me.chkIncludeInactiveProjects = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnOldDAPathBrowse = New System.Windows.Forms.Button()
        Me.txtOldDAPath = New System.Windows.Forms.TextBox()
        Me.tabRenameProject = New System.Windows.Forms.TabPage()
        Me.btnNumToNumName = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtRenameCompanyKey = New System.Windows.Forms.TextBox()
        Me.fbWebSite = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tabMain.SuspendLayout()
        Me.tabConfig.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.tabConvert.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tabRenameProject.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabConfig)
        Me.tabMain.Controls.Add(Me.tabSearch)
        Me.tabMain.Controls.Add(Me.tabConvert)
        Me.tabMain.Controls.Add(Me.tabRenameProject)
        Me.tabMain.Location = New System.Drawing.Point(12, 12)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(545, 552)
        Me.tabMain.TabIndex = 0
        '
        'tabConfig
        '
        Me.tabConfig.BackColor = System.Drawing.SystemColors.Control
        Me.tabConfig.Controls.Add(Me.GroupBox2)
        Me.tabConfig.Controls.Add(Me.GroupBox1)
        Me.tabConfig.Location = New System.Drawing.Point(4, 22)
        Me.tabConfig.Name = "tabConfig"
        Me.tabConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConfig.Size = New System.Drawing.Size(537, 526)
        Me.tabConfig.TabIndex = 0
        Me.tabConfig.Text = "Configuration"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkUseDefaultArchivePath)
        Me.GroupBox2.Controls.Add(Me.btnArchivePathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtArchivePath)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.chkUseCompanyKey)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.chkUseDefaultReviewPath)
        Me.GroupBox2.Controls.Add(Me.btnReviewPathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtReviewPath)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.chkUseDefaultAttPath)
        Me.GroupBox2.Controls.Add(Me.btnAttPathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtAttPath)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.btnTempPathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtTempPath)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.btnLogPathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtLogPath)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.btnFilePathBrowse)
        Me.GroupBox2.Controls.Add(Me.txtFilePath)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 243)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 275)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "WebDAV Path Settings"
        '
        'chkUseDefaultArchivePath
        '
        Me.chkUseDefaultArchivePath.AutoSize = True
        Me.chkUseDefaultArchivePath.Location = New System.Drawing.Point(110, 143)
        Me.chkUseDefaultArchivePath.Name = "chkUseDefaultArchivePath"
        Me.chkUseDefaultArchivePath.Size = New System.Drawing.Size(82, 17)
        Me.chkUseDefaultArchivePath.TabIndex = 30
        Me.chkUseDefaultArchivePath.Text = "Use Default"
        Me.chkUseDefaultArchivePath.UseVisualStyleBackColor = True
        '
        'btnArchivePathBrowse
        '
        Me.btnArchivePathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnArchivePathBrowse.Image = CType(resources.GetObject("btnArchivePathBrowse.Image"), System.Drawing.Image)
        Me.btnArchivePathBrowse.Location = New System.Drawing.Point(490, 143)
        Me.btnArchivePathBrowse.Name = "btnArchivePathBrowse"
        Me.btnArchivePathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnArchivePathBrowse.TabIndex = 32
        '
        'txtArchivePath
        '
        Me.txtArchivePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtArchivePath.Location = New System.Drawing.Point(198, 143)
        Me.txtArchivePath.Name = "txtArchivePath"
        Me.txtArchivePath.Size = New System.Drawing.Size(285, 20)
        Me.txtArchivePath.TabIndex = 31
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(3, 145)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 18)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Archived Files Path:"
        '
        'chkUseCompanyKey
        '
        Me.chkUseCompanyKey.AutoSize = True
        Me.chkUseCompanyKey.Location = New System.Drawing.Point(9, 173)
        Me.chkUseCompanyKey.Name = "chkUseCompanyKey"
        Me.chkUseCompanyKey.Size = New System.Drawing.Size(476, 17)
        Me.chkUseCompanyKey.TabIndex = 24
        Me.chkUseCompanyKey.Text = "Multiple Companies on this server (this is only used during conversion, not saved" & _
    " to Web.config)"
        Me.chkUseCompanyKey.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboProjectFormat)
        Me.GroupBox3.Controls.Add(Me.lblProjectFormat)
        Me.GroupBox3.Controls.Add(Me.cboProjectFolder)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.cboClientFormat)
        Me.GroupBox3.Controls.Add(Me.lblClientFormat)
        Me.GroupBox3.Controls.Add(Me.cboClientFolder)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 197)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(505, 75)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Project Folder Options"
        '
        'cboProjectFormat
        '
        Me.cboProjectFormat.FormattingEnabled = True
        Me.cboProjectFormat.Items.AddRange(New Object() {"Project Number Name", "Project Number - Name"})
        Me.cboProjectFormat.Location = New System.Drawing.Point(314, 43)
        Me.cboProjectFormat.Name = "cboProjectFormat"
        Me.cboProjectFormat.Size = New System.Drawing.Size(162, 21)
        Me.cboProjectFormat.TabIndex = 28
        '
        'lblProjectFormat
        '
        Me.lblProjectFormat.Location = New System.Drawing.Point(258, 45)
        Me.lblProjectFormat.Name = "lblProjectFormat"
        Me.lblProjectFormat.Size = New System.Drawing.Size(50, 18)
        Me.lblProjectFormat.TabIndex = 23
        Me.lblProjectFormat.Text = "Format:"
        Me.lblProjectFormat.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboProjectFolder
        '
        Me.cboProjectFolder.FormattingEnabled = True
        Me.cboProjectFolder.Items.AddRange(New Object() {"Project Number", "Project Number and Name"})
        Me.cboProjectFolder.Location = New System.Drawing.Point(76, 42)
        Me.cboProjectFolder.Name = "cboProjectFolder"
        Me.cboProjectFolder.Size = New System.Drawing.Size(162, 21)
        Me.cboProjectFolder.TabIndex = 27
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 44)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 18)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Project Folder:"
        '
        'cboClientFormat
        '
        Me.cboClientFormat.FormattingEnabled = True
        Me.cboClientFormat.Items.AddRange(New Object() {"Client ID Name", "Client ID - Name"})
        Me.cboClientFormat.Location = New System.Drawing.Point(314, 17)
        Me.cboClientFormat.Name = "cboClientFormat"
        Me.cboClientFormat.Size = New System.Drawing.Size(162, 21)
        Me.cboClientFormat.TabIndex = 26
        '
        'lblClientFormat
        '
        Me.lblClientFormat.Location = New System.Drawing.Point(258, 19)
        Me.lblClientFormat.Name = "lblClientFormat"
        Me.lblClientFormat.Size = New System.Drawing.Size(50, 18)
        Me.lblClientFormat.TabIndex = 19
        Me.lblClientFormat.Text = "Format:"
        Me.lblClientFormat.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboClientFolder
        '
        Me.cboClientFolder.FormattingEnabled = True
        Me.cboClientFolder.Items.AddRange(New Object() {"Not used", "Client ID", "Client ID and Name"})
        Me.cboClientFolder.Location = New System.Drawing.Point(76, 16)
        Me.cboClientFolder.Name = "cboClientFolder"
        Me.cboClientFolder.Size = New System.Drawing.Size(162, 21)
        Me.cboClientFolder.TabIndex = 25
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 18)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Client Folder:"
        '
        'chkUseDefaultReviewPath
        '
        Me.chkUseDefaultReviewPath.AutoSize = True
        Me.chkUseDefaultReviewPath.Location = New System.Drawing.Point(110, 119)
        Me.chkUseDefaultReviewPath.Name = "chkUseDefaultReviewPath"
        Me.chkUseDefaultReviewPath.Size = New System.Drawing.Size(82, 17)
        Me.chkUseDefaultReviewPath.TabIndex = 21
        Me.chkUseDefaultReviewPath.Text = "Use Default"
        Me.chkUseDefaultReviewPath.UseVisualStyleBackColor = True
        '
        'btnReviewPathBrowse
        '
        Me.btnReviewPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnReviewPathBrowse.Image = CType(resources.GetObject("btnReviewPathBrowse.Image"), System.Drawing.Image)
        Me.btnReviewPathBrowse.Location = New System.Drawing.Point(490, 119)
        Me.btnReviewPathBrowse.Name = "btnReviewPathBrowse"
        Me.btnReviewPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnReviewPathBrowse.TabIndex = 23
        '
        'txtReviewPath
        '
        Me.txtReviewPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReviewPath.Location = New System.Drawing.Point(198, 119)
        Me.txtReviewPath.Name = "txtReviewPath"
        Me.txtReviewPath.Size = New System.Drawing.Size(285, 20)
        Me.txtReviewPath.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 121)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 18)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Review Files Path:"
        '
        'chkUseDefaultAttPath
        '
        Me.chkUseDefaultAttPath.AutoSize = True
        Me.chkUseDefaultAttPath.Location = New System.Drawing.Point(110, 93)
        Me.chkUseDefaultAttPath.Name = "chkUseDefaultAttPath"
        Me.chkUseDefaultAttPath.Size = New System.Drawing.Size(82, 17)
        Me.chkUseDefaultAttPath.TabIndex = 18
        Me.chkUseDefaultAttPath.Text = "Use Default"
        Me.chkUseDefaultAttPath.UseVisualStyleBackColor = True
        '
        'btnAttPathBrowse
        '
        Me.btnAttPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAttPathBrowse.Image = CType(resources.GetObject("btnAttPathBrowse.Image"), System.Drawing.Image)
        Me.btnAttPathBrowse.Location = New System.Drawing.Point(490, 93)
        Me.btnAttPathBrowse.Name = "btnAttPathBrowse"
        Me.btnAttPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnAttPathBrowse.TabIndex = 20
        '
        'txtAttPath
        '
        Me.txtAttPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAttPath.Location = New System.Drawing.Point(198, 93)
        Me.txtAttPath.Name = "txtAttPath"
        Me.txtAttPath.Size = New System.Drawing.Size(285, 20)
        Me.txtAttPath.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 95)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 18)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Attachments Path:"
        '
        'btnTempPathBrowse
        '
        Me.btnTempPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnTempPathBrowse.Image = CType(resources.GetObject("btnTempPathBrowse.Image"), System.Drawing.Image)
        Me.btnTempPathBrowse.Location = New System.Drawing.Point(490, 67)
        Me.btnTempPathBrowse.Name = "btnTempPathBrowse"
        Me.btnTempPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnTempPathBrowse.TabIndex = 17
        '
        'txtTempPath
        '
        Me.txtTempPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTempPath.Location = New System.Drawing.Point(109, 67)
        Me.txtTempPath.Name = "txtTempPath"
        Me.txtTempPath.Size = New System.Drawing.Size(375, 20)
        Me.txtTempPath.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 18)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Temp Path:"
        '
        'btnLogPathBrowse
        '
        Me.btnLogPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLogPathBrowse.Image = CType(resources.GetObject("btnLogPathBrowse.Image"), System.Drawing.Image)
        Me.btnLogPathBrowse.Location = New System.Drawing.Point(490, 43)
        Me.btnLogPathBrowse.Name = "btnLogPathBrowse"
        Me.btnLogPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnLogPathBrowse.TabIndex = 15
        '
        'txtLogPath
        '
        Me.txtLogPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogPath.Location = New System.Drawing.Point(110, 43)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Size = New System.Drawing.Size(374, 20)
        Me.txtLogPath.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 18)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Log Path:"
        '
        'btnFilePathBrowse
        '
        Me.btnFilePathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnFilePathBrowse.Image = CType(resources.GetObject("btnFilePathBrowse.Image"), System.Drawing.Image)
        Me.btnFilePathBrowse.Location = New System.Drawing.Point(490, 19)
        Me.btnFilePathBrowse.Name = "btnFilePathBrowse"
        Me.btnFilePathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnFilePathBrowse.TabIndex = 13
        '
        'txtFilePath
        '
        Me.txtFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilePath.Location = New System.Drawing.Point(110, 19)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.Size = New System.Drawing.Size(374, 20)
        Me.txtFilePath.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 18)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "File Storage Path:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSubFolderPathBrowse)
        Me.GroupBox1.Controls.Add(Me.txtSubFolderPath)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.btnTestWebURL)
        Me.GroupBox1.Controls.Add(Me.chkCheckForUpdates)
        Me.GroupBox1.Controls.Add(Me.txtWebURL)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 219)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connection to Evrebex (must have either URL to Website or Database Settings)"
        '
        'btnSubFolderPathBrowse
        '
        Me.btnSubFolderPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSubFolderPathBrowse.Image = CType(resources.GetObject("btnSubFolderPathBrowse.Image"), System.Drawing.Image)
        Me.btnSubFolderPathBrowse.Location = New System.Drawing.Point(490, 66)
        Me.btnSubFolderPathBrowse.Name = "btnSubFolderPathBrowse"
        Me.btnSubFolderPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnSubFolderPathBrowse.TabIndex = 29
        '
        'txtSubFolderPath
        '
        Me.txtSubFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSubFolderPath.Location = New System.Drawing.Point(259, 67)
        Me.txtSubFolderPath.Name = "txtSubFolderPath"
        Me.txtSubFolderPath.Size = New System.Drawing.Size(226, 20)
        Me.txtSubFolderPath.TabIndex = 27
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(6, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(258, 18)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "If using a subfolder under Evrebex specify path:"
        '
        'btnTestWebURL
        '
        Me.btnTestWebURL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTestWebURL.Location = New System.Drawing.Point(398, 23)
        Me.btnTestWebURL.Name = "btnTestWebURL"
        Me.btnTestWebURL.Size = New System.Drawing.Size(104, 23)
        Me.btnTestWebURL.TabIndex = 5
        Me.btnTestWebURL.Text = "Test Connection"
        '
        'chkCheckForUpdates
        '
        Me.chkCheckForUpdates.AutoSize = True
        Me.chkCheckForUpdates.Location = New System.Drawing.Point(9, 47)
        Me.chkCheckForUpdates.Name = "chkCheckForUpdates"
        Me.chkCheckForUpdates.Size = New System.Drawing.Size(438, 17)
        Me.chkCheckForUpdates.TabIndex = 6
        Me.chkCheckForUpdates.Text = "Check for Updates (URL to Website must be a valid URL in order to check for updat" & _
    "es)"
        Me.chkCheckForUpdates.UseVisualStyleBackColor = True
        '
        'txtWebURL
        '
        Me.txtWebURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebURL.Location = New System.Drawing.Point(97, 23)
        Me.txtWebURL.Name = "txtWebURL"
        Me.txtWebURL.Size = New System.Drawing.Size(292, 20)
        Me.txtWebURL.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 18)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "URL to Website:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkDBEncryptConnectionString)
        Me.GroupBox5.Controls.Add(Me.txtWebDBDatabase)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.txtWebDBServer)
        Me.GroupBox5.Controls.Add(Me.btnTestWebDb)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.txtWebDBUserID)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.txtWebDBPassword)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 95)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(502, 119)
        Me.GroupBox5.TabIndex = 24
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Database Settings"
        '
        'chkDBEncryptConnectionString
        '
        Me.chkDBEncryptConnectionString.AutoSize = True
        Me.chkDBEncryptConnectionString.Location = New System.Drawing.Point(69, 98)
        Me.chkDBEncryptConnectionString.Name = "chkDBEncryptConnectionString"
        Me.chkDBEncryptConnectionString.Size = New System.Drawing.Size(149, 17)
        Me.chkDBEncryptConnectionString.TabIndex = 19
        Me.chkDBEncryptConnectionString.Text = "Encrypt Connection String"
        Me.chkDBEncryptConnectionString.UseVisualStyleBackColor = True
        '
        'txtWebDBDatabase
        '
        Me.txtWebDBDatabase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebDBDatabase.Location = New System.Drawing.Point(69, 48)
        Me.txtWebDBDatabase.Name = "txtWebDBDatabase"
        Me.txtWebDBDatabase.Size = New System.Drawing.Size(299, 20)
        Me.txtWebDBDatabase.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(10, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 16)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "Database:"
        '
        'txtWebDBServer
        '
        Me.txtWebDBServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebDBServer.Location = New System.Drawing.Point(69, 24)
        Me.txtWebDBServer.Name = "txtWebDBServer"
        Me.txtWebDBServer.Size = New System.Drawing.Size(299, 20)
        Me.txtWebDBServer.TabIndex = 7
        '
        'btnTestWebDb
        '
        Me.btnTestWebDb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTestWebDb.Location = New System.Drawing.Point(392, 24)
        Me.btnTestWebDb.Name = "btnTestWebDb"
        Me.btnTestWebDb.Size = New System.Drawing.Size(104, 23)
        Me.btnTestWebDb.TabIndex = 8
        Me.btnTestWebDb.Text = "Test Connection"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 16)
        Me.Label18.TabIndex = 12
        Me.Label18.Text = "Server:"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(10, 72)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 20)
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "User ID:"
        '
        'txtWebDBUserID
        '
        Me.txtWebDBUserID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebDBUserID.Location = New System.Drawing.Point(69, 72)
        Me.txtWebDBUserID.Name = "txtWebDBUserID"
        Me.txtWebDBUserID.Size = New System.Drawing.Size(99, 20)
        Me.txtWebDBUserID.TabIndex = 10
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(202, 75)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 17)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Password:"
        '
        'txtWebDBPassword
        '
        Me.txtWebDBPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebDBPassword.Location = New System.Drawing.Point(268, 72)
        Me.txtWebDBPassword.Name = "txtWebDBPassword"
        Me.txtWebDBPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWebDBPassword.Size = New System.Drawing.Size(99, 20)
        Me.txtWebDBPassword.TabIndex = 11
        '
        'tabSearch
        '
        Me.tabSearch.BackColor = System.Drawing.SystemColors.Control
        Me.tabSearch.Controls.Add(Me.Label21)
        Me.tabSearch.Controls.Add(Me.txtIndexingCatalog)
        Me.tabSearch.Controls.Add(Me.Label19)
        Me.tabSearch.Controls.Add(Me.txtIndexingPath)
        Me.tabSearch.Controls.Add(Me.Label17)
        Me.tabSearch.Controls.Add(Me.txtIndexingServer)
        Me.tabSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSearch.Size = New System.Drawing.Size(537, 526)
        Me.tabSearch.TabIndex = 2
        Me.tabSearch.Text = "Search Setup"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(6, 51)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(100, 20)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Indexing Catalog:"
        '
        'txtIndexingCatalog
        '
        Me.txtIndexingCatalog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIndexingCatalog.Location = New System.Drawing.Point(112, 49)
        Me.txtIndexingCatalog.Name = "txtIndexingCatalog"
        Me.txtIndexingCatalog.Size = New System.Drawing.Size(144, 20)
        Me.txtIndexingCatalog.TabIndex = 18
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(6, 77)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 20)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Indexing Directory:"
        '
        'txtIndexingPath
        '
        Me.txtIndexingPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIndexingPath.Location = New System.Drawing.Point(112, 75)
        Me.txtIndexingPath.Name = "txtIndexingPath"
        Me.txtIndexingPath.Size = New System.Drawing.Size(300, 20)
        Me.txtIndexingPath.TabIndex = 19
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(6, 21)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 20)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Indexing Server:"
        '
        'txtIndexingServer
        '
        Me.txtIndexingServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIndexingServer.Location = New System.Drawing.Point(112, 19)
        Me.txtIndexingServer.Name = "txtIndexingServer"
        Me.txtIndexingServer.Size = New System.Drawing.Size(144, 20)
        Me.txtIndexingServer.TabIndex = 17
        '
        'tabConvert
        '
        Me.tabConvert.BackColor = System.Drawing.SystemColors.Control
        Me.tabConvert.Controls.Add(Me.chkMoveFiles)
        Me.tabConvert.Controls.Add(Me.btnDeActivate)
        Me.tabConvert.Controls.Add(Me.btnActivate)
        Me.tabConvert.Controls.Add(Me.Label3)
        Me.tabConvert.Controls.Add(Me.txtCompanyKey)
        Me.tabConvert.Controls.Add(Me.GroupBox7)
        Me.tabConvert.Controls.Add(Me.GroupBox6)
        Me.tabConvert.Location = New System.Drawing.Point(4, 22)
        Me.tabConvert.Name = "tabConvert"
        Me.tabConvert.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConvert.Size = New System.Drawing.Size(537, 526)
        Me.tabConvert.TabIndex = 1
        Me.tabConvert.Text = "Conversion"
        '
        'chkMoveFiles
        '
        Me.chkMoveFiles.AutoSize = True
        Me.chkMoveFiles.Location = New System.Drawing.Point(340, 20)
        Me.chkMoveFiles.Name = "chkMoveFiles"
        Me.chkMoveFiles.Size = New System.Drawing.Size(171, 17)
        Me.chkMoveFiles.TabIndex = 46
        Me.chkMoveFiles.Text = "Move files (don't leave original)"
        Me.chkMoveFiles.UseVisualStyleBackColor = True
        '
        'btnDeActivate
        '
        Me.btnDeActivate.Location = New System.Drawing.Point(311, 460)
        Me.btnDeActivate.Name = "btnDeActivate"
        Me.btnDeActivate.Size = New System.Drawing.Size(214, 23)
        Me.btnDeActivate.TabIndex = 45
        Me.btnDeActivate.Text = "De-Activate WebDAV in Evrebex"
        Me.btnDeActivate.UseVisualStyleBackColor = True
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(16, 460)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(214, 23)
        Me.btnActivate.TabIndex = 40
        Me.btnActivate.Text = "Activate WebDAV in Evrebex"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(13, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(250, 18)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "CompanyKey to convert (blank for all companies):"
        '
        'txtCompanyKey
        '
        Me.txtCompanyKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompanyKey.Location = New System.Drawing.Point(269, 17)
        Me.txtCompanyKey.Name = "txtCompanyKey"
        Me.txtCompanyKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCompanyKey.Size = New System.Drawing.Size(58, 20)
        Me.txtCompanyKey.TabIndex = 43
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btnSetAttSize)
        Me.GroupBox7.Controls.Add(Me.btnVerifyNames)
        Me.GroupBox7.Controls.Add(Me.GroupBox8)
        Me.GroupBox7.Controls.Add(Me.btnBeginConversion)
        Me.GroupBox7.Controls.Add(Me.chkArchiveInactiveProjects)
        Me.GroupBox7.Controls.Add(Me.chkIncludeInactiveProjects)
        Me.GroupBox7.Location = New System.Drawing.Point(7, 107)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(524, 347)
        Me.GroupBox7.TabIndex = 42
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Conversion"
        '
        'btnSetAttSize
        '
        Me.btnSetAttSize.Location = New System.Drawing.Point(341, 49)
        Me.btnSetAttSize.Name = "btnSetAttSize"
        Me.btnSetAttSize.Size = New System.Drawing.Size(163, 23)
        Me.btnSetAttSize.TabIndex = 41
        Me.btnSetAttSize.Text = "Set Attachment Sizes"
        Me.btnSetAttSize.UseVisualStyleBackColor = True
        '
        'btnVerifyNames
        '
        Me.btnVerifyNames.Location = New System.Drawing.Point(341, 20)
        Me.btnVerifyNames.Name = "btnVerifyNames"
        Me.btnVerifyNames.Size = New System.Drawing.Size(163, 23)
        Me.btnVerifyNames.TabIndex = 40
        Me.btnVerifyNames.Text = "Verify Folder and File Names"
        Me.btnVerifyNames.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox4)
        Me.GroupBox8.Controls.Add(Me.lblCompaniesTotal)
        Me.GroupBox8.Controls.Add(Me.lblCompaniesCount)
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.prgCompanies)
        Me.GroupBox8.Location = New System.Drawing.Point(10, 104)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(508, 237)
        Me.GroupBox8.TabIndex = 4
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Conversion Status"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblVerifyNames)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.lblAttachmentsTotal)
        Me.GroupBox4.Controls.Add(Me.lblAttachmentsCount)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.prgAttachments)
        Me.GroupBox4.Controls.Add(Me.lblFilesTotal)
        Me.GroupBox4.Controls.Add(Me.lblFilesCount)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.prgFiles)
        Me.GroupBox4.Controls.Add(Me.lblFoldersTotal)
        Me.GroupBox4.Controls.Add(Me.lblFoldersCount)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.prgFolders)
        Me.GroupBox4.Controls.Add(Me.lblSecurityTotal)
        Me.GroupBox4.Controls.Add(Me.lblSecurityCount)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.prgSecurity)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 53)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(484, 178)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Company Progress"
        '
        'lblVerifyNames
        '
        Me.lblVerifyNames.AutoSize = True
        Me.lblVerifyNames.Location = New System.Drawing.Point(122, 146)
        Me.lblVerifyNames.Name = "lblVerifyNames"
        Me.lblVerifyNames.Size = New System.Drawing.Size(0, 13)
        Me.lblVerifyNames.TabIndex = 33
        Me.lblVerifyNames.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(13, 146)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(69, 13)
        Me.Label22.TabIndex = 32
        Me.Label22.Text = "Verify Names"
        '
        'lblAttachmentsTotal
        '
        Me.lblAttachmentsTotal.AutoSize = True
        Me.lblAttachmentsTotal.Location = New System.Drawing.Point(450, 116)
        Me.lblAttachmentsTotal.Name = "lblAttachmentsTotal"
        Me.lblAttachmentsTotal.Size = New System.Drawing.Size(0, 13)
        Me.lblAttachmentsTotal.TabIndex = 31
        Me.lblAttachmentsTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAttachmentsCount
        '
        Me.lblAttachmentsCount.AutoSize = True
        Me.lblAttachmentsCount.Location = New System.Drawing.Point(91, 116)
        Me.lblAttachmentsCount.Name = "lblAttachmentsCount"
        Me.lblAttachmentsCount.Size = New System.Drawing.Size(0, 13)
        Me.lblAttachmentsCount.TabIndex = 30
        Me.lblAttachmentsCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(13, 116)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(66, 13)
        Me.Label23.TabIndex = 29
        Me.Label23.Text = "Attachments"
        '
        'prgAttachments
        '
        Me.prgAttachments.Enabled = False
        Me.prgAttachments.Location = New System.Drawing.Point(125, 110)
        Me.prgAttachments.Name = "prgAttachments"
        Me.prgAttachments.Size = New System.Drawing.Size(318, 23)
        Me.prgAttachments.TabIndex = 28
        '
        'lblFilesTotal
        '
        Me.lblFilesTotal.AutoSize = True
        Me.lblFilesTotal.Location = New System.Drawing.Point(450, 87)
        Me.lblFilesTotal.Name = "lblFilesTotal"
        Me.lblFilesTotal.Size = New System.Drawing.Size(0, 13)
        Me.lblFilesTotal.TabIndex = 27
        Me.lblFilesTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFilesCount
        '
        Me.lblFilesCount.AutoSize = True
        Me.lblFilesCount.Location = New System.Drawing.Point(91, 87)
        Me.lblFilesCount.Name = "lblFilesCount"
        Me.lblFilesCount.Size = New System.Drawing.Size(0, 13)
        Me.lblFilesCount.TabIndex = 26
        Me.lblFilesCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(13, 87)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(28, 13)
        Me.Label26.TabIndex = 25
        Me.Label26.Text = "Files"
        '
        'prgFiles
        '
        Me.prgFiles.Enabled = False
        Me.prgFiles.Location = New System.Drawing.Point(125, 81)
        Me.prgFiles.Name = "prgFiles"
        Me.prgFiles.Size = New System.Drawing.Size(318, 23)
        Me.prgFiles.TabIndex = 24
        '
        'lblFoldersTotal
        '
        Me.lblFoldersTotal.AutoSize = True
        Me.lblFoldersTotal.Location = New System.Drawing.Point(450, 28)
        Me.lblFoldersTotal.Name = "lblFoldersTotal"
        Me.lblFoldersTotal.Size = New System.Drawing.Size(0, 13)
        Me.lblFoldersTotal.TabIndex = 23
        Me.lblFoldersTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFoldersCount
        '
        Me.lblFoldersCount.AutoSize = True
        Me.lblFoldersCount.Location = New System.Drawing.Point(91, 28)
        Me.lblFoldersCount.Name = "lblFoldersCount"
        Me.lblFoldersCount.Size = New System.Drawing.Size(0, 13)
        Me.lblFoldersCount.TabIndex = 22
        Me.lblFoldersCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(13, 28)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(41, 13)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "Folders"
        '
        'prgFolders
        '
        Me.prgFolders.Enabled = False
        Me.prgFolders.Location = New System.Drawing.Point(125, 22)
        Me.prgFolders.Name = "prgFolders"
        Me.prgFolders.Size = New System.Drawing.Size(318, 23)
        Me.prgFolders.TabIndex = 20
        '
        'lblSecurityTotal
        '
        Me.lblSecurityTotal.AutoSize = True
        Me.lblSecurityTotal.Location = New System.Drawing.Point(450, 57)
        Me.lblSecurityTotal.Name = "lblSecurityTotal"
        Me.lblSecurityTotal.Size = New System.Drawing.Size(0, 13)
        Me.lblSecurityTotal.TabIndex = 19
        Me.lblSecurityTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSecurityCount
        '
        Me.lblSecurityCount.AutoSize = True
        Me.lblSecurityCount.Location = New System.Drawing.Point(91, 57)
        Me.lblSecurityCount.Name = "lblSecurityCount"
        Me.lblSecurityCount.Size = New System.Drawing.Size(0, 13)
        Me.lblSecurityCount.TabIndex = 18
        Me.lblSecurityCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(13, 57)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Security"
        '
        'prgSecurity
        '
        Me.prgSecurity.Enabled = False
        Me.prgSecurity.Location = New System.Drawing.Point(125, 51)
        Me.prgSecurity.Name = "prgSecurity"
        Me.prgSecurity.Size = New System.Drawing.Size(318, 23)
        Me.prgSecurity.TabIndex = 16
        '
        'lblCompaniesTotal
        '
        Me.lblCompaniesTotal.AutoSize = True
        Me.lblCompaniesTotal.Location = New System.Drawing.Point(473, 29)
        Me.lblCompaniesTotal.Name = "lblCompaniesTotal"
        Me.lblCompaniesTotal.Size = New System.Drawing.Size(0, 13)
        Me.lblCompaniesTotal.TabIndex = 19
        Me.lblCompaniesTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCompaniesCount
        '
        Me.lblCompaniesCount.AutoSize = True
        Me.lblCompaniesCount.Location = New System.Drawing.Point(93, 29)
        Me.lblCompaniesCount.Name = "lblCompaniesCount"
        Me.lblCompaniesCount.Size = New System.Drawing.Size(0, 13)
        Me.lblCompaniesCount.TabIndex = 18
        Me.lblCompaniesCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Companies"
        '
        'prgCompanies
        '
        Me.prgCompanies.Enabled = False
        Me.prgCompanies.Location = New System.Drawing.Point(127, 23)
        Me.prgCompanies.Name = "prgCompanies"
        Me.prgCompanies.Size = New System.Drawing.Size(340, 23)
        Me.prgCompanies.TabIndex = 16
        '
        'btnBeginConversion
        '
        Me.btnBeginConversion.Location = New System.Drawing.Point(193, 75)
        Me.btnBeginConversion.Name = "btnBeginConversion"
        Me.btnBeginConversion.Size = New System.Drawing.Size(138, 23)
        Me.btnBeginConversion.TabIndex = 39
        Me.btnBeginConversion.Text = "Begin Conversion"
        Me.btnBeginConversion.UseVisualStyleBackColor = True
        '
        'chkArchiveInactiveProjects
        '
        Me.chkArchiveInactiveProjects.AutoSize = True
        Me.chkArchiveInactiveProjects.Location = New System.Drawing.Point(28, 43)
        Me.chkArchiveInactiveProjects.Name = "chkArchiveInactiveProjects"
        Me.chkArchiveInactiveProjects.Size = New System.Drawing.Size(264, 17)
        Me.chkArchiveInactiveProjects.TabIndex = 37
        Me.chkArchiveInactiveProjects.Text = "Place files from inactive projects into archive folder"
        Me.chkArchiveInactiveProjects.UseVisualStyleBackColor = True
        '
        'chkIncludeInactiveProjects
        '
        Me.chkIncludeInactiveProjects.AutoSize = True
        Me.chkIncludeInactiveProjects.Location = New System.Drawing.Point(9, 20)
        Me.chkIncludeInactiveProjects.Name = "chkIncludeInactiveProjects"
        Me.chkIncludeInactiveProjects.Size = New System.Drawing.Size(185, 17)
        Me.chkIncludeInactiveProjects.TabIndex = 36
        Me.chkIncludeInactiveProjects.Text = "Include files from inactive projects"
        Me.chkIncludeInactiveProjects.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnOldDAPathBrowse)
        Me.GroupBox6.Controls.Add(Me.txtOldDAPath)
        Me.GroupBox6.Location = New System.Drawing.Point(7, 46)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(524, 54)
        Me.GroupBox6.TabIndex = 41
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Current Evrebex Digital Assets File Path"
        '
        'btnOldDAPathBrowse
        '
        Me.btnOldDAPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnOldDAPathBrowse.Image = CType(resources.GetObject("btnOldDAPathBrowse.Image"), System.Drawing.Image)
        Me.btnOldDAPathBrowse.Location = New System.Drawing.Point(495, 22)
        Me.btnOldDAPathBrowse.Name = "btnOldDAPathBrowse"
        Me.btnOldDAPathBrowse.Size = New System.Drawing.Size(24, 20)
        Me.btnOldDAPathBrowse.TabIndex = 35
        '
        'txtOldDAPath
        '
        Me.txtOldDAPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOldDAPath.Location = New System.Drawing.Point(6, 22)
        Me.txtOldDAPath.Name = "txtOldDAPath"
        Me.txtOldDAPath.Size = New System.Drawing.Size(483, 20)
        Me.txtOldDAPath.TabIndex = 34
        '
        'tabRenameProject
        '
        Me.tabRenameProject.BackColor = System.Drawing.SystemColors.Control
        Me.tabRenameProject.Controls.Add(Me.btnNumToNumName)
        Me.tabRenameProject.Controls.Add(Me.Label24)
        Me.tabRenameProject.Controls.Add(Me.txtRenameCompanyKey)
        Me.tabRenameProject.Location = New System.Drawing.Point(4, 22)
        Me.tabRenameProject.Name = "tabRenameProject"
        Me.tabRenameProject.Size = New System.Drawing.Size(537, 526)
        Me.tabRenameProject.TabIndex = 3
        Me.tabRenameProject.Text = "Rename Project Folders"
        '
        'btnNumToNumName
        '
        Me.btnNumToNumName.Location = New System.Drawing.Point(16, 41)
        Me.btnNumToNumName.Name = "btnNumToNumName"
        Me.btnNumToNumName.Size = New System.Drawing.Size(251, 23)
        Me.btnNumToNumName.TabIndex = 47
        Me.btnNumToNumName.Text = "ProjectNumber --> ProjectNumber - ProjectName"
        Me.btnNumToNumName.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(13, 16)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(387, 18)
        Me.Label24.TabIndex = 46
        Me.Label24.Text = "CompanyKey to rename Project folders (leave blank if UseCompanyKey=False):"
        '
        'txtRenameCompanyKey
        '
        Me.txtRenameCompanyKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRenameCompanyKey.Location = New System.Drawing.Point(406, 16)
        Me.txtRenameCompanyKey.Name = "txtRenameCompanyKey"
        Me.txtRenameCompanyKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRenameCompanyKey.Size = New System.Drawing.Size(58, 20)
        Me.txtRenameCompanyKey.TabIndex = 45
        '
        'fbWebSite
        '
        Me.fbWebSite.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(478, 569)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(386, 569)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(84, 23)
        Me.btnSave.TabIndex = 29
        Me.btnSave.Text = "Save Settings"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 600)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.tabMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.Text = "Evrebex WebDAV Configuration"
        Me.tabMain.ResumeLayout(False)
        Me.tabConfig.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.tabSearch.ResumeLayout(False)
        Me.tabSearch.PerformLayout()
        Me.tabConvert.ResumeLayout(False)
        Me.tabConvert.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tabRenameProject.ResumeLayout(False)
        Me.tabRenameProject.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabConfig As System.Windows.Forms.TabPage
    Friend WithEvents tabConvert As System.Windows.Forms.TabPage
    Friend WithEvents fbWebSite As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCheckForUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents txtWebURL As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtWebDBDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtWebDBServer As System.Windows.Forms.TextBox
    Friend WithEvents btnTestWebDb As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtWebDBUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtWebDBPassword As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnFilePathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnTempPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtTempPath As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnLogPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtLogPath As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkUseDefaultAttPath As System.Windows.Forms.CheckBox
    Friend WithEvents btnAttPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtAttPath As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkUseDefaultReviewPath As System.Windows.Forms.CheckBox
    Friend WithEvents btnReviewPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtReviewPath As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cboClientFolder As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboClientFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientFormat As System.Windows.Forms.Label
    Friend WithEvents cboProjectFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblProjectFormat As System.Windows.Forms.Label
    Friend WithEvents cboProjectFolder As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnTestWebURL As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkUseCompanyKey As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOldDAPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtOldDAPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents chkArchiveInactiveProjects As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeInactiveProjects As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents btnBeginConversion As System.Windows.Forms.Button
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCompanyKey As System.Windows.Forms.TextBox
    Friend WithEvents lblCompaniesTotal As System.Windows.Forms.Label
    Friend WithEvents lblCompaniesCount As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents prgCompanies As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDeActivate As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAttachmentsTotal As System.Windows.Forms.Label
    Friend WithEvents lblAttachmentsCount As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents prgAttachments As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFilesTotal As System.Windows.Forms.Label
    Friend WithEvents lblFilesCount As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents prgFiles As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFoldersTotal As System.Windows.Forms.Label
    Friend WithEvents lblFoldersCount As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents prgFolders As System.Windows.Forms.ProgressBar
    Friend WithEvents lblSecurityTotal As System.Windows.Forms.Label
    Friend WithEvents lblSecurityCount As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents prgSecurity As System.Windows.Forms.ProgressBar
    Friend WithEvents txtSubFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnSubFolderPathBrowse As System.Windows.Forms.Button
    Friend WithEvents chkUseDefaultArchivePath As System.Windows.Forms.CheckBox
    Friend WithEvents btnArchivePathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtArchivePath As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tabSearch As System.Windows.Forms.TabPage
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtIndexingCatalog As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtIndexingPath As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtIndexingServer As System.Windows.Forms.TextBox
    Friend WithEvents chkMoveFiles As System.Windows.Forms.CheckBox
    Friend WithEvents btnVerifyNames As System.Windows.Forms.Button
    Friend WithEvents lblVerifyNames As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnSetAttSize As System.Windows.Forms.Button
    Friend WithEvents tabRenameProject As System.Windows.Forms.TabPage
    Friend WithEvents btnNumToNumName As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtRenameCompanyKey As System.Windows.Forms.TextBox
    Friend WithEvents chkDBEncryptConnectionString As System.Windows.Forms.CheckBox

End Class
