<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.components = New System.ComponentModel.Container()
        Dim Backuptime1Label As System.Windows.Forms.Label
        Dim Backuptime2Label As System.Windows.Forms.Label
        Dim Backups2keepLabel As System.Windows.Forms.Label
        Dim ExpiresLabel As System.Windows.Forms.Label
        Dim CompaniesLabel As System.Windows.Forms.Label
        Dim ComputersLabel As System.Windows.Forms.Label
        Dim StatusLabel As System.Windows.Forms.Label
        Dim ValidLabel As System.Windows.Forms.Label
        Dim VariantStrLabel As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim LastbackupLabel As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label10 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim Label12 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.lTransferred = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DatabaseName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DatabasePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BackupEnabled = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransactionBacklog = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActiveUsers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ServerDatabaseBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DetachDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatabaseMaintenanceSweepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreBackupToThisDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupThisDatabaseWithDocumentsImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakeSafeCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckStockLevelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloudBackupUploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecalcIndexesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TasksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrisaVexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.fNewCompanyName = New System.Windows.Forms.TextBox()
        Me.btnNewCompany = New System.Windows.Forms.Button()
        Me.btnDemoTask = New System.Windows.Forms.Button()
        Me.btnAttachDatabase = New System.Windows.Forms.Button()
        Me.btnDBUpgrade = New System.Windows.Forms.Button()
        Me.btnBackupAll = New System.Windows.Forms.Button()
        Me.Backuptime1DateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.bsBackupSettings = New System.Windows.Forms.BindingSource(Me.components)
        Me.Backuptime2DateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.Backups2keepTextBox = New System.Windows.Forms.TextBox()
        Me.LocationsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WithImages = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Compress = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.NewestOnly = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LocationsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnAddBackupLocation = New System.Windows.Forms.Button()
        Me.ContextMenu_BackupLocations = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenThisBackupLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveThisBackupLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRestoreBackup = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bBrowseDefaultBackupFolder = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btnAddBackupLocationCustom = New System.Windows.Forms.Button()
        Me.LastbackupLabel1 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnMonitor = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnActivateRetail = New System.Windows.Forms.Button()
        Me.VariantStrLabel1 = New System.Windows.Forms.Label()
        Me.ServerLicenseBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnRenew = New System.Windows.Forms.Button()
        Me.StopLight1 = New StopLight()
        Me.StatusLabel1 = New System.Windows.Forms.Label()
        Me.ComputersLabel1 = New System.Windows.Forms.Label()
        Me.CompaniesLabel1 = New System.Windows.Forms.Label()
        Me.ExpiresLabel1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.lblUpdateAvail = New System.Windows.Forms.Label()
        Me.lblVersionDate = New System.Windows.Forms.Label()
        Me.btnDownloadUpdate = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lLastCloudUpload = New System.Windows.Forms.Label()
        Me.bResetTransferCounter = New System.Windows.Forms.Button()
        Me.bCloudbackupToggle = New System.Windows.Forms.Button()
        Me.lCloudBackupEnabled = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.cboLang = New System.Windows.Forms.ComboBox()
        Me.bsCulture = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblAppDataFolder = New System.Windows.Forms.LinkLabel()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lblDefaultDatabasePath = New System.Windows.Forms.LinkLabel()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.bFirebirdModeSuperClassic = New System.Windows.Forms.Button()
        Me.bFirebirdModeSuperServer = New System.Windows.Forms.Button()
        Me.lblFirebirdServerVersion = New System.Windows.Forms.Label()
        Me.lblFirebirdServerMode = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.bScheduler = New System.Windows.Forms.Button()
        Me.bPrestashop = New System.Windows.Forms.Button()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.bDemoDBTaskFailure = New System.Windows.Forms.Button()
        Me.bDemoFailure = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.bRepairTool = New System.Windows.Forms.Button()
        Me.bArchive = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.bRebuildIndexes = New System.Windows.Forms.Button()
        Me.bGetExclusiveDatabaseUse = New System.Windows.Forms.Button()
        Me.lServerTaskStatus = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pictureHeartbeat = New System.Windows.Forms.PictureBox()
        Me.tmrBacklog = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.prgServerTaskStatus = New System.Windows.Forms.ProgressBar()
        Me.PrestashopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Backuptime1Label = New System.Windows.Forms.Label()
        Backuptime2Label = New System.Windows.Forms.Label()
        Backups2keepLabel = New System.Windows.Forms.Label()
        ExpiresLabel = New System.Windows.Forms.Label()
        CompaniesLabel = New System.Windows.Forms.Label()
        ComputersLabel = New System.Windows.Forms.Label()
        StatusLabel = New System.Windows.Forms.Label()
        ValidLabel = New System.Windows.Forms.Label()
        VariantStrLabel = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        LastbackupLabel = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        Label10 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Label9 = New System.Windows.Forms.Label()
        Label12 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerDatabaseBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.bsBackupSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenu_BackupLocations.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ServerLicenseBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.bsCulture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        CType(Me.pictureHeartbeat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'Backuptime1Label
        '
        resources.ApplyResources(Backuptime1Label, "Backuptime1Label")
        Backuptime1Label.Name = "Backuptime1Label"
        '
        'Backuptime2Label
        '
        resources.ApplyResources(Backuptime2Label, "Backuptime2Label")
        Backuptime2Label.Name = "Backuptime2Label"
        '
        'Backups2keepLabel
        '
        resources.ApplyResources(Backups2keepLabel, "Backups2keepLabel")
        Backups2keepLabel.Name = "Backups2keepLabel"
        '
        'ExpiresLabel
        '
        resources.ApplyResources(ExpiresLabel, "ExpiresLabel")
        ExpiresLabel.Name = "ExpiresLabel"
        '
        'CompaniesLabel
        '
        resources.ApplyResources(CompaniesLabel, "CompaniesLabel")
        CompaniesLabel.Name = "CompaniesLabel"
        '
        'ComputersLabel
        '
        resources.ApplyResources(ComputersLabel, "ComputersLabel")
        ComputersLabel.Name = "ComputersLabel"
        '
        'StatusLabel
        '
        resources.ApplyResources(StatusLabel, "StatusLabel")
        StatusLabel.Name = "StatusLabel"
        '
        'ValidLabel
        '
        resources.ApplyResources(ValidLabel, "ValidLabel")
        ValidLabel.Name = "ValidLabel"
        '
        'VariantStrLabel
        '
        resources.ApplyResources(VariantStrLabel, "VariantStrLabel")
        VariantStrLabel.Name = "VariantStrLabel"
        '
        'Label3
        '
        resources.ApplyResources(Label3, "Label3")
        Label3.Name = "Label3"
        '
        'LastbackupLabel
        '
        resources.ApplyResources(LastbackupLabel, "LastbackupLabel")
        LastbackupLabel.Name = "LastbackupLabel"
        '
        'Label2
        '
        resources.ApplyResources(Label2, "Label2")
        Label2.ForeColor = System.Drawing.Color.Green
        Label2.Name = "Label2"
        '
        'Label7
        '
        resources.ApplyResources(Label7, "Label7")
        Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Label6, "Label6")
        Label6.Name = "Label6"
        '
        'Label8
        '
        resources.ApplyResources(Label8, "Label8")
        Label8.Name = "Label8"
        '
        'Label10
        '
        resources.ApplyResources(Label10, "Label10")
        Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Label11, "Label11")
        Label11.Name = "Label11"
        '
        'Label9
        '
        resources.ApplyResources(Label9, "Label9")
        Label9.ForeColor = System.Drawing.Color.DarkGreen
        Label9.Name = "Label9"
        '
        'Label12
        '
        resources.ApplyResources(Label12, "Label12")
        Label12.Name = "Label12"
        '
        'lTransferred
        '
        resources.ApplyResources(Me.lTransferred, "lTransferred")
        Me.lTransferred.Name = "lTransferred"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DatabaseName, Me.DescriptionDataGridViewTextBoxColumn, Me.DatabasePath, Me.BackupEnabled, Me.Status, Me.TransactionBacklog, Me.ActiveUsers})
        Me.DataGridView1.DataSource = Me.ServerDatabaseBindingSource
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        '
        'DatabaseName
        '
        Me.DatabaseName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DatabaseName.DataPropertyName = "DatabaseName"
        resources.ApplyResources(Me.DatabaseName, "DatabaseName")
        Me.DatabaseName.Name = "DatabaseName"
        Me.DatabaseName.ReadOnly = True
        '
        'DescriptionDataGridViewTextBoxColumn
        '
        Me.DescriptionDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        resources.ApplyResources(Me.DescriptionDataGridViewTextBoxColumn, "DescriptionDataGridViewTextBoxColumn")
        Me.DescriptionDataGridViewTextBoxColumn.Name = "DescriptionDataGridViewTextBoxColumn"
        '
        'DatabasePath
        '
        Me.DatabasePath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DatabasePath.DataPropertyName = "DatabasePath"
        resources.ApplyResources(Me.DatabasePath, "DatabasePath")
        Me.DatabasePath.Name = "DatabasePath"
        Me.DatabasePath.ReadOnly = True
        '
        'BackupEnabled
        '
        Me.BackupEnabled.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.BackupEnabled.DataPropertyName = "BackupEnabled"
        resources.ApplyResources(Me.BackupEnabled, "BackupEnabled")
        Me.BackupEnabled.Name = "BackupEnabled"
        Me.BackupEnabled.ReadOnly = True
        '
        'Status
        '
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Status.DataPropertyName = "Status"
        resources.ApplyResources(Me.Status, "Status")
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        '
        'TransactionBacklog
        '
        Me.TransactionBacklog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TransactionBacklog.DataPropertyName = "TransactionBacklog"
        resources.ApplyResources(Me.TransactionBacklog, "TransactionBacklog")
        Me.TransactionBacklog.Name = "TransactionBacklog"
        Me.TransactionBacklog.ReadOnly = True
        '
        'ActiveUsers
        '
        Me.ActiveUsers.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ActiveUsers.DataPropertyName = "ActiveUsers"
        resources.ApplyResources(Me.ActiveUsers, "ActiveUsers")
        Me.ActiveUsers.Name = "ActiveUsers"
        Me.ActiveUsers.ReadOnly = True
        '
        'ServerDatabaseBindingSource
        '
        Me.ServerDatabaseBindingSource.DataSource = GetType(BackendUI.DatabaseExt)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetachDatabaseToolStripMenuItem, Me.DatabaseMaintenanceSweepToolStripMenuItem, Me.RestoreBackupToThisDatabaseToolStripMenuItem, Me.BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem, Me.BackupThisDatabaseWithDocumentsImagesToolStripMenuItem, Me.MakeSafeCopyToolStripMenuItem, Me.CheckStockLevelsToolStripMenuItem, Me.CloudBackupUploadToolStripMenuItem, Me.RecalcIndexesToolStripMenuItem, Me.TasksToolStripMenuItem, Me.PropertiesToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'DetachDatabaseToolStripMenuItem
        '
        Me.DetachDatabaseToolStripMenuItem.Name = "DetachDatabaseToolStripMenuItem"
        resources.ApplyResources(Me.DetachDatabaseToolStripMenuItem, "DetachDatabaseToolStripMenuItem")
        '
        'DatabaseMaintenanceSweepToolStripMenuItem
        '
        Me.DatabaseMaintenanceSweepToolStripMenuItem.Name = "DatabaseMaintenanceSweepToolStripMenuItem"
        resources.ApplyResources(Me.DatabaseMaintenanceSweepToolStripMenuItem, "DatabaseMaintenanceSweepToolStripMenuItem")
        '
        'RestoreBackupToThisDatabaseToolStripMenuItem
        '
        Me.RestoreBackupToThisDatabaseToolStripMenuItem.Name = "RestoreBackupToThisDatabaseToolStripMenuItem"
        resources.ApplyResources(Me.RestoreBackupToThisDatabaseToolStripMenuItem, "RestoreBackupToThisDatabaseToolStripMenuItem")
        '
        'BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem
        '
        Me.BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem.Name = "BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem"
        resources.ApplyResources(Me.BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem, "BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem")
        '
        'BackupThisDatabaseWithDocumentsImagesToolStripMenuItem
        '
        Me.BackupThisDatabaseWithDocumentsImagesToolStripMenuItem.Name = "BackupThisDatabaseWithDocumentsImagesToolStripMenuItem"
        resources.ApplyResources(Me.BackupThisDatabaseWithDocumentsImagesToolStripMenuItem, "BackupThisDatabaseWithDocumentsImagesToolStripMenuItem")
        '
        'MakeSafeCopyToolStripMenuItem
        '
        Me.MakeSafeCopyToolStripMenuItem.Name = "MakeSafeCopyToolStripMenuItem"
        resources.ApplyResources(Me.MakeSafeCopyToolStripMenuItem, "MakeSafeCopyToolStripMenuItem")
        '
        'CheckStockLevelsToolStripMenuItem
        '
        Me.CheckStockLevelsToolStripMenuItem.Name = "CheckStockLevelsToolStripMenuItem"
        resources.ApplyResources(Me.CheckStockLevelsToolStripMenuItem, "CheckStockLevelsToolStripMenuItem")
        '
        'CloudBackupUploadToolStripMenuItem
        '
        Me.CloudBackupUploadToolStripMenuItem.Name = "CloudBackupUploadToolStripMenuItem"
        resources.ApplyResources(Me.CloudBackupUploadToolStripMenuItem, "CloudBackupUploadToolStripMenuItem")
        '
        'RecalcIndexesToolStripMenuItem
        '
        Me.RecalcIndexesToolStripMenuItem.Name = "RecalcIndexesToolStripMenuItem"
        resources.ApplyResources(Me.RecalcIndexesToolStripMenuItem, "RecalcIndexesToolStripMenuItem")
        '
        'TasksToolStripMenuItem
        '
        Me.TasksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BrisaVexToolStripMenuItem, Me.PrestashopToolStripMenuItem})
        Me.TasksToolStripMenuItem.Name = "TasksToolStripMenuItem"
        resources.ApplyResources(Me.TasksToolStripMenuItem, "TasksToolStripMenuItem")
        '
        'BrisaVexToolStripMenuItem
        '
        Me.BrisaVexToolStripMenuItem.Name = "BrisaVexToolStripMenuItem"
        resources.ApplyResources(Me.BrisaVexToolStripMenuItem, "BrisaVexToolStripMenuItem")
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        resources.ApplyResources(Me.PropertiesToolStripMenuItem, "PropertiesToolStripMenuItem")
        '
        'fNewCompanyName
        '
        resources.ApplyResources(Me.fNewCompanyName, "fNewCompanyName")
        Me.fNewCompanyName.Name = "fNewCompanyName"
        '
        'btnNewCompany
        '
        resources.ApplyResources(Me.btnNewCompany, "btnNewCompany")
        Me.btnNewCompany.Name = "btnNewCompany"
        Me.btnNewCompany.UseVisualStyleBackColor = True
        '
        'btnDemoTask
        '
        resources.ApplyResources(Me.btnDemoTask, "btnDemoTask")
        Me.btnDemoTask.Name = "btnDemoTask"
        Me.btnDemoTask.UseVisualStyleBackColor = True
        '
        'btnAttachDatabase
        '
        resources.ApplyResources(Me.btnAttachDatabase, "btnAttachDatabase")
        Me.btnAttachDatabase.Name = "btnAttachDatabase"
        Me.btnAttachDatabase.UseVisualStyleBackColor = True
        '
        'btnDBUpgrade
        '
        resources.ApplyResources(Me.btnDBUpgrade, "btnDBUpgrade")
        Me.btnDBUpgrade.Name = "btnDBUpgrade"
        Me.btnDBUpgrade.UseVisualStyleBackColor = True
        '
        'btnBackupAll
        '
        resources.ApplyResources(Me.btnBackupAll, "btnBackupAll")
        Me.btnBackupAll.Name = "btnBackupAll"
        Me.btnBackupAll.UseVisualStyleBackColor = True
        '
        'Backuptime1DateTimePicker
        '
        resources.ApplyResources(Me.Backuptime1DateTimePicker, "Backuptime1DateTimePicker")
        Me.Backuptime1DateTimePicker.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.bsBackupSettings, "backuptime1_local", True))
        Me.Backuptime1DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Backuptime1DateTimePicker.Name = "Backuptime1DateTimePicker"
        Me.Backuptime1DateTimePicker.ShowUpDown = True
        Me.Backuptime1DateTimePicker.Value = New Date(2012, 2, 20, 16, 20, 0, 0)
        '
        'bsBackupSettings
        '
        Me.bsBackupSettings.DataSource = GetType(BackendServiceClient.ServerBackupSettings)
        '
        'Backuptime2DateTimePicker
        '
        resources.ApplyResources(Me.Backuptime2DateTimePicker, "Backuptime2DateTimePicker")
        Me.Backuptime2DateTimePicker.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.bsBackupSettings, "backuptime2_local", True))
        Me.Backuptime2DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Backuptime2DateTimePicker.Name = "Backuptime2DateTimePicker"
        Me.Backuptime2DateTimePicker.ShowUpDown = True
        Me.Backuptime2DateTimePicker.Value = New Date(2012, 2, 20, 16, 20, 0, 0)
        '
        'Backups2keepTextBox
        '
        Me.Backups2keepTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBackupSettings, "backups2keep", True))
        resources.ApplyResources(Me.Backups2keepTextBox, "Backups2keepTextBox")
        Me.Backups2keepTextBox.Name = "Backups2keepTextBox"
        '
        'LocationsDataGridView
        '
        Me.LocationsDataGridView.AllowUserToAddRows = False
        Me.LocationsDataGridView.AllowUserToDeleteRows = False
        Me.LocationsDataGridView.AutoGenerateColumns = False
        Me.LocationsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LocationsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.WithImages, Me.Compress, Me.NewestOnly})
        Me.LocationsDataGridView.DataSource = Me.LocationsBindingSource
        resources.ApplyResources(Me.LocationsDataGridView, "LocationsDataGridView")
        Me.LocationsDataGridView.Name = "LocationsDataGridView"
        Me.LocationsDataGridView.RowHeadersVisible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Path"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'WithImages
        '
        Me.WithImages.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.WithImages.DataPropertyName = "WithImages"
        resources.ApplyResources(Me.WithImages, "WithImages")
        Me.WithImages.Name = "WithImages"
        '
        'Compress
        '
        Me.Compress.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Compress.DataPropertyName = "Compress"
        resources.ApplyResources(Me.Compress, "Compress")
        Me.Compress.Name = "Compress"
        '
        'NewestOnly
        '
        Me.NewestOnly.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.NewestOnly.DataPropertyName = "NewestOnly"
        resources.ApplyResources(Me.NewestOnly, "NewestOnly")
        Me.NewestOnly.Name = "NewestOnly"
        '
        'LocationsBindingSource
        '
        Me.LocationsBindingSource.DataMember = "Locations"
        Me.LocationsBindingSource.DataSource = Me.bsBackupSettings
        '
        'btnAddBackupLocation
        '
        resources.ApplyResources(Me.btnAddBackupLocation, "btnAddBackupLocation")
        Me.btnAddBackupLocation.Name = "btnAddBackupLocation"
        Me.btnAddBackupLocation.UseVisualStyleBackColor = True
        '
        'ContextMenu_BackupLocations
        '
        Me.ContextMenu_BackupLocations.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenThisBackupLocationToolStripMenuItem, Me.RemoveThisBackupLocationToolStripMenuItem})
        Me.ContextMenu_BackupLocations.Name = "ContextMenu_BackupLocations"
        resources.ApplyResources(Me.ContextMenu_BackupLocations, "ContextMenu_BackupLocations")
        '
        'OpenThisBackupLocationToolStripMenuItem
        '
        Me.OpenThisBackupLocationToolStripMenuItem.Name = "OpenThisBackupLocationToolStripMenuItem"
        resources.ApplyResources(Me.OpenThisBackupLocationToolStripMenuItem, "OpenThisBackupLocationToolStripMenuItem")
        '
        'RemoveThisBackupLocationToolStripMenuItem
        '
        Me.RemoveThisBackupLocationToolStripMenuItem.Name = "RemoveThisBackupLocationToolStripMenuItem"
        resources.ApplyResources(Me.RemoveThisBackupLocationToolStripMenuItem, "RemoveThisBackupLocationToolStripMenuItem")
        '
        'btnRestoreBackup
        '
        resources.ApplyResources(Me.btnRestoreBackup, "btnRestoreBackup")
        Me.btnRestoreBackup.Name = "btnRestoreBackup"
        Me.btnRestoreBackup.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bBrowseDefaultBackupFolder)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Label12)
        Me.GroupBox1.Controls.Add(Me.btnAddBackupLocationCustom)
        Me.GroupBox1.Controls.Add(Label2)
        Me.GroupBox1.Controls.Add(LastbackupLabel)
        Me.GroupBox1.Controls.Add(Me.Backups2keepTextBox)
        Me.GroupBox1.Controls.Add(Me.LastbackupLabel1)
        Me.GroupBox1.Controls.Add(Me.Backuptime1DateTimePicker)
        Me.GroupBox1.Controls.Add(Backuptime1Label)
        Me.GroupBox1.Controls.Add(Me.Backuptime2DateTimePicker)
        Me.GroupBox1.Controls.Add(Me.btnAddBackupLocation)
        Me.GroupBox1.Controls.Add(Backuptime2Label)
        Me.GroupBox1.Controls.Add(Me.LocationsDataGridView)
        Me.GroupBox1.Controls.Add(Backups2keepLabel)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'bBrowseDefaultBackupFolder
        '
        resources.ApplyResources(Me.bBrowseDefaultBackupFolder, "bBrowseDefaultBackupFolder")
        Me.bBrowseDefaultBackupFolder.Name = "bBrowseDefaultBackupFolder"
        Me.bBrowseDefaultBackupFolder.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBackupSettings, "DefaultBackupPath", True))
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'btnAddBackupLocationCustom
        '
        resources.ApplyResources(Me.btnAddBackupLocationCustom, "btnAddBackupLocationCustom")
        Me.btnAddBackupLocationCustom.Name = "btnAddBackupLocationCustom"
        Me.btnAddBackupLocationCustom.UseVisualStyleBackColor = True
        '
        'LastbackupLabel1
        '
        Me.LastbackupLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBackupSettings, "lastbackup", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "No Last Backup", "dd MMM yyyy HH:mm:ss"))
        resources.ApplyResources(Me.LastbackupLabel1, "LastbackupLabel1")
        Me.LastbackupLabel1.Name = "LastbackupLabel1"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = My.Resources.Resources.page_save
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.btnNewCompany)
        Me.GroupBox2.Controls.Add(Me.fNewCompanyName)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.DataGridView1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox5.Controls.Add(Me.btnMonitor)
        Me.GroupBox5.Controls.Add(Me.btnAttachDatabase)
        Me.GroupBox5.Controls.Add(Me.btnBackupAll)
        Me.GroupBox5.Controls.Add(Me.btnRestoreBackup)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'btnMonitor
        '
        resources.ApplyResources(Me.btnMonitor, "btnMonitor")
        Me.btnMonitor.Name = "btnMonitor"
        Me.btnMonitor.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.btnActivateRetail)
        Me.GroupBox4.Controls.Add(Me.VariantStrLabel1)
        Me.GroupBox4.Controls.Add(VariantStrLabel)
        Me.GroupBox4.Controls.Add(Me.btnRenew)
        Me.GroupBox4.Controls.Add(Me.StopLight1)
        Me.GroupBox4.Controls.Add(ValidLabel)
        Me.GroupBox4.Controls.Add(StatusLabel)
        Me.GroupBox4.Controls.Add(Me.StatusLabel1)
        Me.GroupBox4.Controls.Add(ComputersLabel)
        Me.GroupBox4.Controls.Add(Me.ComputersLabel1)
        Me.GroupBox4.Controls.Add(CompaniesLabel)
        Me.GroupBox4.Controls.Add(Me.CompaniesLabel1)
        Me.GroupBox4.Controls.Add(ExpiresLabel)
        Me.GroupBox4.Controls.Add(Me.ExpiresLabel1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btnActivateRetail
        '
        resources.ApplyResources(Me.btnActivateRetail, "btnActivateRetail")
        Me.btnActivateRetail.Name = "btnActivateRetail"
        Me.btnActivateRetail.UseVisualStyleBackColor = True
        '
        'VariantStrLabel1
        '
        Me.VariantStrLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ServerLicenseBindingSource, "VariantStr", True))
        resources.ApplyResources(Me.VariantStrLabel1, "VariantStrLabel1")
        Me.VariantStrLabel1.Name = "VariantStrLabel1"
        '
        'ServerLicenseBindingSource
        '
        Me.ServerLicenseBindingSource.DataSource = GetType(BackendServiceClient.ServerLicense)
        '
        'btnRenew
        '
        resources.ApplyResources(Me.btnRenew, "btnRenew")
        Me.btnRenew.Name = "btnRenew"
        Me.btnRenew.UseVisualStyleBackColor = True
        '
        'StopLight1
        '
        Me.StopLight1.BackColor = System.Drawing.Color.Transparent
        Me.StopLight1.DataBindings.Add(New System.Windows.Forms.Binding("TrueFalse", Me.ServerLicenseBindingSource, "Valid", True))
        resources.ApplyResources(Me.StopLight1, "StopLight1")
        Me.StopLight1.Name = "StopLight1"
        Me.StopLight1.TrueFalse = False
        '
        'StatusLabel1
        '
        Me.StatusLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ServerLicenseBindingSource, "Status", True))
        resources.ApplyResources(Me.StatusLabel1, "StatusLabel1")
        Me.StatusLabel1.Name = "StatusLabel1"
        '
        'ComputersLabel1
        '
        Me.ComputersLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ServerLicenseBindingSource, "Computers", True))
        resources.ApplyResources(Me.ComputersLabel1, "ComputersLabel1")
        Me.ComputersLabel1.Name = "ComputersLabel1"
        '
        'CompaniesLabel1
        '
        Me.CompaniesLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ServerLicenseBindingSource, "Companies", True))
        resources.ApplyResources(Me.CompaniesLabel1, "CompaniesLabel1")
        Me.CompaniesLabel1.Name = "CompaniesLabel1"
        '
        'ExpiresLabel1
        '
        Me.ExpiresLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ServerLicenseBindingSource, "Expires", True))
        resources.ApplyResources(Me.ExpiresLabel1, "ExpiresLabel1")
        Me.ExpiresLabel1.Name = "ExpiresLabel1"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.lblHelp)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'lblHelp
        '
        resources.ApplyResources(Me.lblHelp, "lblHelp")
        Me.lblHelp.BackColor = System.Drawing.SystemColors.Control
        Me.lblHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblHelp.Image = My.Resources.Resources.x16_help
        Me.lblHelp.Name = "lblHelp"
        '
        'GroupBox9
        '
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox9.Controls.Add(Me.Label1)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.lblUpdateAvail)
        Me.GroupBox6.Controls.Add(Me.lblVersionDate)
        Me.GroupBox6.Controls.Add(Me.btnDownloadUpdate)
        Me.GroupBox6.Controls.Add(Label3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'lblUpdateAvail
        '
        Me.lblUpdateAvail.BackColor = System.Drawing.Color.White
        Me.lblUpdateAvail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUpdateAvail.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lblUpdateAvail, "lblUpdateAvail")
        Me.lblUpdateAvail.ForeColor = System.Drawing.Color.Black
        Me.lblUpdateAvail.Name = "lblUpdateAvail"
        Me.ToolTip1.SetToolTip(Me.lblUpdateAvail, resources.GetString("lblUpdateAvail.ToolTip"))
        '
        'lblVersionDate
        '
        resources.ApplyResources(Me.lblVersionDate, "lblVersionDate")
        Me.lblVersionDate.Name = "lblVersionDate"
        '
        'btnDownloadUpdate
        '
        resources.ApplyResources(Me.btnDownloadUpdate, "btnDownloadUpdate")
        Me.btnDownloadUpdate.Name = "btnDownloadUpdate"
        Me.btnDownloadUpdate.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox12)
        Me.TabPage2.Controls.Add(Me.GroupBox10)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Name = "TabPage2"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.lLastCloudUpload)
        Me.GroupBox12.Controls.Add(Label8)
        Me.GroupBox12.Controls.Add(Label6)
        Me.GroupBox12.Controls.Add(Me.bResetTransferCounter)
        Me.GroupBox12.Controls.Add(Me.lTransferred)
        Me.GroupBox12.Controls.Add(Label7)
        Me.GroupBox12.Controls.Add(Me.bCloudbackupToggle)
        Me.GroupBox12.Controls.Add(Me.lCloudBackupEnabled)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'lLastCloudUpload
        '
        resources.ApplyResources(Me.lLastCloudUpload, "lLastCloudUpload")
        Me.lLastCloudUpload.Name = "lLastCloudUpload"
        '
        'bResetTransferCounter
        '
        resources.ApplyResources(Me.bResetTransferCounter, "bResetTransferCounter")
        Me.bResetTransferCounter.Name = "bResetTransferCounter"
        Me.bResetTransferCounter.UseVisualStyleBackColor = True
        '
        'bCloudbackupToggle
        '
        resources.ApplyResources(Me.bCloudbackupToggle, "bCloudbackupToggle")
        Me.bCloudbackupToggle.Name = "bCloudbackupToggle"
        Me.bCloudbackupToggle.UseVisualStyleBackColor = True
        '
        'lCloudBackupEnabled
        '
        resources.ApplyResources(Me.lCloudBackupEnabled, "lCloudBackupEnabled")
        Me.lCloudBackupEnabled.ForeColor = System.Drawing.Color.DimGray
        Me.lCloudBackupEnabled.Name = "lCloudBackupEnabled"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.cboLang)
        Me.GroupBox10.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'cboLang
        '
        Me.cboLang.DataSource = Me.bsCulture
        Me.cboLang.DisplayMember = "Description"
        Me.cboLang.FormattingEnabled = True
        resources.ApplyResources(Me.cboLang, "cboLang")
        Me.cboLang.Name = "cboLang"
        Me.cboLang.ValueMember = "Code"
        '
        'bsCulture
        '
        Me.bsCulture.DataSource = GetType(BackendUI.Culture)
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblAppDataFolder)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'lblAppDataFolder
        '
        resources.ApplyResources(Me.lblAppDataFolder, "lblAppDataFolder")
        Me.lblAppDataFolder.Name = "lblAppDataFolder"
        Me.lblAppDataFolder.TabStop = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblDefaultDatabasePath)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'lblDefaultDatabasePath
        '
        resources.ApplyResources(Me.lblDefaultDatabasePath, "lblDefaultDatabasePath")
        Me.lblDefaultDatabasePath.Name = "lblDefaultDatabasePath"
        Me.lblDefaultDatabasePath.TabStop = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox17)
        Me.TabPage3.Controls.Add(Me.GroupBox16)
        Me.TabPage3.Controls.Add(Me.GroupBox15)
        Me.TabPage3.Controls.Add(Me.GroupBox14)
        Me.TabPage3.Controls.Add(Me.GroupBox13)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Label9)
        Me.GroupBox17.Controls.Add(Me.bFirebirdModeSuperClassic)
        Me.GroupBox17.Controls.Add(Me.bFirebirdModeSuperServer)
        Me.GroupBox17.Controls.Add(Me.lblFirebirdServerVersion)
        Me.GroupBox17.Controls.Add(Me.lblFirebirdServerMode)
        Me.GroupBox17.Controls.Add(Label10)
        Me.GroupBox17.Controls.Add(Label11)
        resources.ApplyResources(Me.GroupBox17, "GroupBox17")
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.TabStop = False
        '
        'bFirebirdModeSuperClassic
        '
        resources.ApplyResources(Me.bFirebirdModeSuperClassic, "bFirebirdModeSuperClassic")
        Me.bFirebirdModeSuperClassic.Name = "bFirebirdModeSuperClassic"
        Me.bFirebirdModeSuperClassic.UseVisualStyleBackColor = True
        '
        'bFirebirdModeSuperServer
        '
        resources.ApplyResources(Me.bFirebirdModeSuperServer, "bFirebirdModeSuperServer")
        Me.bFirebirdModeSuperServer.Name = "bFirebirdModeSuperServer"
        Me.bFirebirdModeSuperServer.UseVisualStyleBackColor = True
        '
        'lblFirebirdServerVersion
        '
        resources.ApplyResources(Me.lblFirebirdServerVersion, "lblFirebirdServerVersion")
        Me.lblFirebirdServerVersion.Name = "lblFirebirdServerVersion"
        '
        'lblFirebirdServerMode
        '
        resources.ApplyResources(Me.lblFirebirdServerMode, "lblFirebirdServerMode")
        Me.lblFirebirdServerMode.Name = "lblFirebirdServerMode"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.bScheduler)
        Me.GroupBox16.Controls.Add(Me.bPrestashop)
        resources.ApplyResources(Me.GroupBox16, "GroupBox16")
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.TabStop = False
        '
        'bScheduler
        '
        resources.ApplyResources(Me.bScheduler, "bScheduler")
        Me.bScheduler.Name = "bScheduler"
        Me.bScheduler.UseVisualStyleBackColor = True
        '
        'bPrestashop
        '
        resources.ApplyResources(Me.bPrestashop, "bPrestashop")
        Me.bPrestashop.Name = "bPrestashop"
        Me.bPrestashop.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.bDemoDBTaskFailure)
        Me.GroupBox15.Controls.Add(Me.btnDemoTask)
        Me.GroupBox15.Controls.Add(Me.bDemoFailure)
        resources.ApplyResources(Me.GroupBox15, "GroupBox15")
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.TabStop = False
        '
        'bDemoDBTaskFailure
        '
        resources.ApplyResources(Me.bDemoDBTaskFailure, "bDemoDBTaskFailure")
        Me.bDemoDBTaskFailure.Name = "bDemoDBTaskFailure"
        Me.bDemoDBTaskFailure.UseVisualStyleBackColor = True
        '
        'bDemoFailure
        '
        resources.ApplyResources(Me.bDemoFailure, "bDemoFailure")
        Me.bDemoFailure.Name = "bDemoFailure"
        Me.bDemoFailure.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.bRepairTool)
        Me.GroupBox14.Controls.Add(Me.bArchive)
        resources.ApplyResources(Me.GroupBox14, "GroupBox14")
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabStop = False
        '
        'bRepairTool
        '
        resources.ApplyResources(Me.bRepairTool, "bRepairTool")
        Me.bRepairTool.Name = "bRepairTool"
        Me.bRepairTool.UseVisualStyleBackColor = True
        '
        'bArchive
        '
        resources.ApplyResources(Me.bArchive, "bArchive")
        Me.bArchive.Name = "bArchive"
        Me.bArchive.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.bRebuildIndexes)
        Me.GroupBox13.Controls.Add(Me.bGetExclusiveDatabaseUse)
        Me.GroupBox13.Controls.Add(Me.btnDBUpgrade)
        resources.ApplyResources(Me.GroupBox13, "GroupBox13")
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabStop = False
        '
        'bRebuildIndexes
        '
        resources.ApplyResources(Me.bRebuildIndexes, "bRebuildIndexes")
        Me.bRebuildIndexes.Name = "bRebuildIndexes"
        Me.bRebuildIndexes.UseVisualStyleBackColor = True
        '
        'bGetExclusiveDatabaseUse
        '
        resources.ApplyResources(Me.bGetExclusiveDatabaseUse, "bGetExclusiveDatabaseUse")
        Me.bGetExclusiveDatabaseUse.Name = "bGetExclusiveDatabaseUse"
        Me.bGetExclusiveDatabaseUse.UseVisualStyleBackColor = True
        '
        'lServerTaskStatus
        '
        resources.ApplyResources(Me.lServerTaskStatus, "lServerTaskStatus")
        Me.lServerTaskStatus.Name = "lServerTaskStatus"
        '
        'pictureHeartbeat
        '
        resources.ApplyResources(Me.pictureHeartbeat, "pictureHeartbeat")
        Me.pictureHeartbeat.Image = My.Resources.Resources.x16_success
        Me.pictureHeartbeat.Name = "pictureHeartbeat"
        Me.pictureHeartbeat.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pictureHeartbeat, resources.GetString("pictureHeartbeat.ToolTip"))
        '
        'tmrBacklog
        '
        Me.tmrBacklog.Enabled = True
        Me.tmrBacklog.Interval = 1000
        '
        'GroupBox11
        '
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Controls.Add(Me.pictureHeartbeat)
        Me.GroupBox11.Controls.Add(Me.prgServerTaskStatus)
        Me.GroupBox11.Controls.Add(Me.lServerTaskStatus)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        '
        'prgServerTaskStatus
        '
        resources.ApplyResources(Me.prgServerTaskStatus, "prgServerTaskStatus")
        Me.prgServerTaskStatus.Name = "prgServerTaskStatus"
        '
        'PrestashopToolStripMenuItem
        '
        Me.PrestashopToolStripMenuItem.Name = "PrestashopToolStripMenuItem"
        resources.ApplyResources(Me.PrestashopToolStripMenuItem, "PrestashopToolStripMenuItem")
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "MainForm"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerDatabaseBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.bsBackupSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenu_BackupLocations.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.ServerLicenseBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.bsCulture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        CType(Me.pictureHeartbeat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ServerDatabaseBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ServerLicenseBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents fNewCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents btnNewCompany As System.Windows.Forms.Button
    Friend WithEvents btnDemoTask As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DetachDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAttachDatabase As System.Windows.Forms.Button
    Friend WithEvents btnDBUpgrade As System.Windows.Forms.Button
    Friend WithEvents btnBackupAll As System.Windows.Forms.Button
    Friend WithEvents bsBackupSettings As System.Windows.Forms.BindingSource
    Friend WithEvents Backuptime1DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Backuptime2DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Backups2keepTextBox As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents LocationsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents LocationsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddBackupLocation As System.Windows.Forms.Button
    Friend WithEvents ContextMenu_BackupLocations As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveThisBackupLocationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRestoreBackup As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusLabel1 As System.Windows.Forms.Label
    Friend WithEvents ComputersLabel1 As System.Windows.Forms.Label
    Friend WithEvents CompaniesLabel1 As System.Windows.Forms.Label
    Friend WithEvents ExpiresLabel1 As System.Windows.Forms.Label
    Friend WithEvents StopLight1 As StopLight
    Friend WithEvents btnRenew As System.Windows.Forms.Button
    Friend WithEvents VariantStrLabel1 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDownloadUpdate As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents lblVersionDate As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDefaultDatabasePath As System.Windows.Forms.LinkLabel
    Friend WithEvents lblUpdateAvail As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LastbackupLabel1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAppDataFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents tmrBacklog As System.Windows.Forms.Timer
    Friend WithEvents btnMonitor As System.Windows.Forms.Button
    Friend WithEvents DatabaseMaintenanceSweepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreBackupToThisDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnActivateRetail As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WithImages As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Compress As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents NewestOnly As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnAddBackupLocationCustom As System.Windows.Forms.Button
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents cboLang As System.Windows.Forms.ComboBox
    Friend WithEvents bsCulture As System.Windows.Forms.BindingSource
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BackupThisDatabaseWithDocumentsImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenThisBackupLocationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bArchive As System.Windows.Forms.Button
    Friend WithEvents bGetExclusiveDatabaseUse As System.Windows.Forms.Button
    Friend WithEvents lServerTaskStatus As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents prgServerTaskStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents bCloudbackupToggle As System.Windows.Forms.Button
    Friend WithEvents lCloudBackupEnabled As System.Windows.Forms.Label
    Friend WithEvents lTransferred As System.Windows.Forms.Label
    Friend WithEvents bResetTransferCounter As System.Windows.Forms.Button
    Friend WithEvents lLastCloudUpload As System.Windows.Forms.Label
    Friend WithEvents bDemoFailure As System.Windows.Forms.Button
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents bPrestashop As System.Windows.Forms.Button
    Friend WithEvents bScheduler As System.Windows.Forms.Button
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bRebuildIndexes As System.Windows.Forms.Button
    Friend WithEvents bDemoDBTaskFailure As System.Windows.Forms.Button
    Friend WithEvents pictureHeartbeat As System.Windows.Forms.PictureBox
    Friend WithEvents MakeSafeCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFirebirdServerMode As System.Windows.Forms.Label
    Friend WithEvents lblFirebirdServerVersion As System.Windows.Forms.Label
    Friend WithEvents bFirebirdModeSuperClassic As System.Windows.Forms.Button
    Friend WithEvents bFirebirdModeSuperServer As System.Windows.Forms.Button
    Friend WithEvents DatabaseName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatabasePath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BackupEnabled As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TransactionBacklog As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActiveUsers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents bRepairTool As System.Windows.Forms.Button
    Friend WithEvents bBrowseDefaultBackupFolder As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckStockLevelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloudBackupUploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecalcIndexesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TasksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BrisaVexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrestashopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
