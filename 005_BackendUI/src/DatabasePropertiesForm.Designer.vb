<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabasePropertiesForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabasePropertiesForm))
        DataGridViewCellStyle1 = New System.Windows.Forms.DataGridViewCellStyle
        Me.ScheduledTaskInfoDataGridView = New System.Windows.Forms.DataGridView
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.bSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.bRefresh = New System.Windows.Forms.ToolStripButton
        Me.bShowAll = New System.Windows.Forms.ToolStripButton
        Me.tsbBacklogDemo = New System.Windows.Forms.ToolStripButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DataGridViewActiveQueries = New System.Windows.Forms.DataGridView
        Me.CONNECTION_HOSTNAME = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CONNECTION_START = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.bRefreshActiveQueries = New System.Windows.Forms.Button
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblActiveQueryStatus = New System.Windows.Forms.Label
        Me.chkAutoRefresh = New System.Windows.Forms.CheckBox
        Me.tmrAutoRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripQueries = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CancelTransactionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNextRun = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.ScheduledTaskInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsDatabase = New System.Windows.Forms.BindingSource(Me.components)
        Me.STATEMENTIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CONNECTIONIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TRANSACTIONIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.STATEMENTSTATEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DATUMDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SQLTEXTDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CONNECTIONSTATEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CONNECTIONDBDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CONNECTIONIPDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SEQREADSDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IDXREADSDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.INSERTSDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.UPDATESDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DELETESDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.bsActiveQueries = New System.Windows.Forms.BindingSource(Me.components)
        Me.CopySQLToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.ScheduledTaskInfoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridViewActiveQueries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ContextMenuStripQueries.SuspendLayout()
        CType(Me.ScheduledTaskInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsActiveQueries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ScheduledTaskInfoDataGridView
        '
        Me.ScheduledTaskInfoDataGridView.AllowUserToAddRows = False
        Me.ScheduledTaskInfoDataGridView.AllowUserToDeleteRows = False
        Me.ScheduledTaskInfoDataGridView.AllowUserToOrderColumns = True
        Me.ScheduledTaskInfoDataGridView.AutoGenerateColumns = False
        Me.ScheduledTaskInfoDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ScheduledTaskInfoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ScheduledTaskInfoDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.colNextRun, Me.DataGridViewCheckBoxColumn1})
        Me.ScheduledTaskInfoDataGridView.DataSource = Me.ScheduledTaskInfoBindingSource
        Me.ScheduledTaskInfoDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScheduledTaskInfoDataGridView.Location = New System.Drawing.Point(3, 3)
        Me.ScheduledTaskInfoDataGridView.Name = "ScheduledTaskInfoDataGridView"
        Me.ScheduledTaskInfoDataGridView.ReadOnly = True
        Me.ScheduledTaskInfoDataGridView.RowHeadersVisible = False
        Me.ScheduledTaskInfoDataGridView.Size = New System.Drawing.Size(986, 316)
        Me.ScheduledTaskInfoDataGridView.TabIndex = 1
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bSave, Me.ToolStripSeparator1, Me.bRefresh, Me.bShowAll, Me.tsbBacklogDemo})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.ToolStrip1.Size = New System.Drawing.Size(1024, 29)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bSave
        '
        Me.bSave.Image = My.Resources.Resources.page_save
        Me.bSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(51, 20)
        Me.bSave.Text = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'bRefresh
        '
        Me.bRefresh.Image = My.Resources.Resources.agt_reload
        Me.bRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bRefresh.Name = "bRefresh"
        Me.bRefresh.Size = New System.Drawing.Size(66, 20)
        Me.bRefresh.Text = "Refresh"
        '
        'bShowAll
        '
        Me.bShowAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bShowAll.Image = CType(resources.GetObject("bShowAll.Image"), System.Drawing.Image)
        Me.bShowAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bShowAll.Name = "bShowAll"
        Me.bShowAll.Size = New System.Drawing.Size(116, 20)
        Me.bShowAll.Text = "Schedule - Show All"
        '
        'tsbBacklogDemo
        '
        Me.tsbBacklogDemo.Image = My.Resources.Resources.x16_warning
        Me.tsbBacklogDemo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBacklogDemo.Name = "tsbBacklogDemo"
        Me.tsbBacklogDemo.Size = New System.Drawing.Size(167, 20)
        Me.tsbBacklogDemo.Text = "Transaction Backlog Demo"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(529, 46)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Database"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsDatabase, "BackupEnabled", True))
        Me.CheckBox1.Location = New System.Drawing.Point(423, 21)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(105, 17)
        Me.CheckBox1.TabIndex = 4
        Me.CheckBox1.Text = "Backup Enabled"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsDatabase, "DatabaseName", True))
        Me.TextBox2.Location = New System.Drawing.Point(47, 19)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(149, 20)
        Me.TextBox2.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Name"
        '
        'TextBox1
        '
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsDatabase, "Description", True))
        Me.TextBox1.Location = New System.Drawing.Point(268, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(149, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(202, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Description"
        '
        'DataGridViewActiveQueries
        '
        Me.DataGridViewActiveQueries.AllowUserToAddRows = False
        Me.DataGridViewActiveQueries.AllowUserToDeleteRows = False
        Me.DataGridViewActiveQueries.AllowUserToOrderColumns = True
        Me.DataGridViewActiveQueries.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewActiveQueries.AutoGenerateColumns = False
        Me.DataGridViewActiveQueries.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewActiveQueries.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STATEMENTIDDataGridViewTextBoxColumn, Me.CONNECTIONIDDataGridViewTextBoxColumn, Me.TRANSACTIONIDDataGridViewTextBoxColumn, Me.STATEMENTSTATEDataGridViewTextBoxColumn, Me.DATUMDataGridViewTextBoxColumn, Me.SQLTEXTDataGridViewTextBoxColumn, Me.CONNECTIONSTATEDataGridViewTextBoxColumn, Me.CONNECTIONDBDataGridViewTextBoxColumn, Me.CONNECTIONIPDataGridViewTextBoxColumn, Me.CONNECTION_HOSTNAME, Me.CONNECTION_START, Me.SEQREADSDataGridViewTextBoxColumn, Me.IDXREADSDataGridViewTextBoxColumn, Me.INSERTSDataGridViewTextBoxColumn, Me.UPDATESDataGridViewTextBoxColumn, Me.DELETESDataGridViewTextBoxColumn})
        Me.DataGridViewActiveQueries.ContextMenuStrip = Me.ContextMenuStripQueries
        Me.DataGridViewActiveQueries.DataSource = Me.bsActiveQueries
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewActiveQueries.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewActiveQueries.Location = New System.Drawing.Point(6, 36)
        Me.DataGridViewActiveQueries.Name = "DataGridViewActiveQueries"
        Me.DataGridViewActiveQueries.ReadOnly = True
        Me.DataGridViewActiveQueries.Size = New System.Drawing.Size(980, 280)
        Me.DataGridViewActiveQueries.TabIndex = 0
        '
        'CONNECTION_HOSTNAME
        '
        Me.CONNECTION_HOSTNAME.DataPropertyName = "CONNECTION_HOSTNAME"
        Me.CONNECTION_HOSTNAME.HeaderText = "CONNECTION_HOSTNAME"
        Me.CONNECTION_HOSTNAME.Name = "CONNECTION_HOSTNAME"
        Me.CONNECTION_HOSTNAME.ReadOnly = True
        '
        'CONNECTION_START
        '
        Me.CONNECTION_START.DataPropertyName = "CONNECTION_START"
        Me.CONNECTION_START.HeaderText = "CONNECTION_START"
        Me.CONNECTION_START.Name = "CONNECTION_START"
        Me.CONNECTION_START.ReadOnly = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 84)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1000, 348)
        Me.TabControl1.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ScheduledTaskInfoDataGridView)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(992, 322)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Schedule"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.bRefreshActiveQueries)
        Me.TabPage2.Controls.Add(Me.TextBox4)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.TextBox3)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.lblActiveQueryStatus)
        Me.TabPage2.Controls.Add(Me.chkAutoRefresh)
        Me.TabPage2.Controls.Add(Me.DataGridViewActiveQueries)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(992, 322)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Active SQL Queries"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'bRefreshActiveQueries
        '
        Me.bRefreshActiveQueries.Location = New System.Drawing.Point(6, 6)
        Me.bRefreshActiveQueries.Name = "bRefreshActiveQueries"
        Me.bRefreshActiveQueries.Size = New System.Drawing.Size(75, 23)
        Me.bRefreshActiveQueries.TabIndex = 8
        Me.bRefreshActiveQueries.Text = "Refresh"
        Me.bRefreshActiveQueries.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsDatabase, "ActiveUsers", True))
        Me.TextBox4.Location = New System.Drawing.Point(461, 8)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(79, 20)
        Me.TextBox4.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(391, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "ActiveUsers"
        '
        'TextBox3
        '
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsDatabase, "TransactionBacklog", True))
        Me.TextBox3.Location = New System.Drawing.Point(306, 8)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(79, 20)
        Me.TextBox3.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(198, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "TransactionBacklog"
        '
        'lblActiveQueryStatus
        '
        Me.lblActiveQueryStatus.AutoSize = True
        Me.lblActiveQueryStatus.Location = New System.Drawing.Point(546, 11)
        Me.lblActiveQueryStatus.Name = "lblActiveQueryStatus"
        Me.lblActiveQueryStatus.Size = New System.Drawing.Size(52, 13)
        Me.lblActiveQueryStatus.TabIndex = 2
        Me.lblActiveQueryStatus.Text = "(Pending)"
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.AutoSize = True
        Me.chkAutoRefresh.Location = New System.Drawing.Point(87, 10)
        Me.chkAutoRefresh.Name = "chkAutoRefresh"
        Me.chkAutoRefresh.Size = New System.Drawing.Size(108, 17)
        Me.chkAutoRefresh.TabIndex = 1
        Me.chkAutoRefresh.Text = "Auto Refresh (5s)"
        Me.chkAutoRefresh.UseVisualStyleBackColor = True
        '
        'tmrAutoRefresh
        '
        Me.tmrAutoRefresh.Interval = 5000
        '
        'ContextMenuStripQueries
        '
        Me.ContextMenuStripQueries.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CancelTransactionToolStripMenuItem, Me.CopySQLToClipboardToolStripMenuItem})
        Me.ContextMenuStripQueries.Name = "ContextMenuStripQueries"
        Me.ContextMenuStripQueries.Size = New System.Drawing.Size(197, 70)
        '
        'CancelTransactionToolStripMenuItem
        '
        Me.CancelTransactionToolStripMenuItem.Name = "CancelTransactionToolStripMenuItem"
        Me.CancelTransactionToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.CancelTransactionToolStripMenuItem.Text = "Cancel Transaction"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Name"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "LastRun"
        Me.DataGridViewTextBoxColumn2.HeaderText = "LastRun"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'colNextRun
        '
        Me.colNextRun.DataPropertyName = "NextRun"
        Me.colNextRun.HeaderText = "NextRun"
        Me.colNextRun.Name = "colNextRun"
        Me.colNextRun.ReadOnly = True
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "Enabled"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Enabled"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.ReadOnly = True
        Me.DataGridViewCheckBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ScheduledTaskInfoBindingSource
        '
        Me.ScheduledTaskInfoBindingSource.DataSource = GetType(BackendServiceClient.ScheduledTaskInfo)
        '
        'bsDatabase
        '
        Me.bsDatabase.DataSource = GetType(BackendServiceClient.ServerDatabase)
        '
        'STATEMENTIDDataGridViewTextBoxColumn
        '
        Me.STATEMENTIDDataGridViewTextBoxColumn.DataPropertyName = "STATEMENT_ID"
        Me.STATEMENTIDDataGridViewTextBoxColumn.HeaderText = "STATEMENT_ID"
        Me.STATEMENTIDDataGridViewTextBoxColumn.Name = "STATEMENTIDDataGridViewTextBoxColumn"
        Me.STATEMENTIDDataGridViewTextBoxColumn.ReadOnly = True
        '
        'CONNECTIONIDDataGridViewTextBoxColumn
        '
        Me.CONNECTIONIDDataGridViewTextBoxColumn.DataPropertyName = "CONNECTION_ID"
        Me.CONNECTIONIDDataGridViewTextBoxColumn.HeaderText = "CONNECTION_ID"
        Me.CONNECTIONIDDataGridViewTextBoxColumn.Name = "CONNECTIONIDDataGridViewTextBoxColumn"
        Me.CONNECTIONIDDataGridViewTextBoxColumn.ReadOnly = True
        '
        'TRANSACTIONIDDataGridViewTextBoxColumn
        '
        Me.TRANSACTIONIDDataGridViewTextBoxColumn.DataPropertyName = "TRANSACTION_ID"
        Me.TRANSACTIONIDDataGridViewTextBoxColumn.HeaderText = "TRANSACTION_ID"
        Me.TRANSACTIONIDDataGridViewTextBoxColumn.Name = "TRANSACTIONIDDataGridViewTextBoxColumn"
        Me.TRANSACTIONIDDataGridViewTextBoxColumn.ReadOnly = True
        '
        'STATEMENTSTATEDataGridViewTextBoxColumn
        '
        Me.STATEMENTSTATEDataGridViewTextBoxColumn.DataPropertyName = "STATEMENT_STATE"
        Me.STATEMENTSTATEDataGridViewTextBoxColumn.HeaderText = "STATEMENT_STATE"
        Me.STATEMENTSTATEDataGridViewTextBoxColumn.Name = "STATEMENTSTATEDataGridViewTextBoxColumn"
        Me.STATEMENTSTATEDataGridViewTextBoxColumn.ReadOnly = True
        '
        'DATUMDataGridViewTextBoxColumn
        '
        Me.DATUMDataGridViewTextBoxColumn.DataPropertyName = "DATUM"
        Me.DATUMDataGridViewTextBoxColumn.HeaderText = "STATEMENT START"
        Me.DATUMDataGridViewTextBoxColumn.Name = "DATUMDataGridViewTextBoxColumn"
        Me.DATUMDataGridViewTextBoxColumn.ReadOnly = True
        '
        'SQLTEXTDataGridViewTextBoxColumn
        '
        Me.SQLTEXTDataGridViewTextBoxColumn.DataPropertyName = "SQLTEXT"
        Me.SQLTEXTDataGridViewTextBoxColumn.HeaderText = "SQLTEXT"
        Me.SQLTEXTDataGridViewTextBoxColumn.Name = "SQLTEXTDataGridViewTextBoxColumn"
        Me.SQLTEXTDataGridViewTextBoxColumn.ReadOnly = True
        '
        'CONNECTIONSTATEDataGridViewTextBoxColumn
        '
        Me.CONNECTIONSTATEDataGridViewTextBoxColumn.DataPropertyName = "CONNECTION_STATE"
        Me.CONNECTIONSTATEDataGridViewTextBoxColumn.HeaderText = "CONNECTION_STATE"
        Me.CONNECTIONSTATEDataGridViewTextBoxColumn.Name = "CONNECTIONSTATEDataGridViewTextBoxColumn"
        Me.CONNECTIONSTATEDataGridViewTextBoxColumn.ReadOnly = True
        '
        'CONNECTIONDBDataGridViewTextBoxColumn
        '
        Me.CONNECTIONDBDataGridViewTextBoxColumn.DataPropertyName = "CONNECTION_DB"
        Me.CONNECTIONDBDataGridViewTextBoxColumn.HeaderText = "CONNECTION_DB"
        Me.CONNECTIONDBDataGridViewTextBoxColumn.Name = "CONNECTIONDBDataGridViewTextBoxColumn"
        Me.CONNECTIONDBDataGridViewTextBoxColumn.ReadOnly = True
        '
        'CONNECTIONIPDataGridViewTextBoxColumn
        '
        Me.CONNECTIONIPDataGridViewTextBoxColumn.DataPropertyName = "CONNECTION_IP"
        Me.CONNECTIONIPDataGridViewTextBoxColumn.HeaderText = "CONNECTION_IP"
        Me.CONNECTIONIPDataGridViewTextBoxColumn.Name = "CONNECTIONIPDataGridViewTextBoxColumn"
        Me.CONNECTIONIPDataGridViewTextBoxColumn.ReadOnly = True
        '
        'SEQREADSDataGridViewTextBoxColumn
        '
        Me.SEQREADSDataGridViewTextBoxColumn.DataPropertyName = "SEQ_READS"
        Me.SEQREADSDataGridViewTextBoxColumn.HeaderText = "SEQ_READS"
        Me.SEQREADSDataGridViewTextBoxColumn.Name = "SEQREADSDataGridViewTextBoxColumn"
        Me.SEQREADSDataGridViewTextBoxColumn.ReadOnly = True
        '
        'IDXREADSDataGridViewTextBoxColumn
        '
        Me.IDXREADSDataGridViewTextBoxColumn.DataPropertyName = "IDX_READS"
        Me.IDXREADSDataGridViewTextBoxColumn.HeaderText = "IDX_READS"
        Me.IDXREADSDataGridViewTextBoxColumn.Name = "IDXREADSDataGridViewTextBoxColumn"
        Me.IDXREADSDataGridViewTextBoxColumn.ReadOnly = True
        '
        'INSERTSDataGridViewTextBoxColumn
        '
        Me.INSERTSDataGridViewTextBoxColumn.DataPropertyName = "INSERTS"
        Me.INSERTSDataGridViewTextBoxColumn.HeaderText = "INSERTS"
        Me.INSERTSDataGridViewTextBoxColumn.Name = "INSERTSDataGridViewTextBoxColumn"
        Me.INSERTSDataGridViewTextBoxColumn.ReadOnly = True
        '
        'UPDATESDataGridViewTextBoxColumn
        '
        Me.UPDATESDataGridViewTextBoxColumn.DataPropertyName = "UPDATES"
        Me.UPDATESDataGridViewTextBoxColumn.HeaderText = "UPDATES"
        Me.UPDATESDataGridViewTextBoxColumn.Name = "UPDATESDataGridViewTextBoxColumn"
        Me.UPDATESDataGridViewTextBoxColumn.ReadOnly = True
        '
        'DELETESDataGridViewTextBoxColumn
        '
        Me.DELETESDataGridViewTextBoxColumn.DataPropertyName = "DELETES"
        Me.DELETESDataGridViewTextBoxColumn.HeaderText = "DELETES"
        Me.DELETESDataGridViewTextBoxColumn.Name = "DELETESDataGridViewTextBoxColumn"
        Me.DELETESDataGridViewTextBoxColumn.ReadOnly = True
        '
        'bsActiveQueries
        '
        Me.bsActiveQueries.DataSource = GetType(BackendServiceClient.api_DatabaseActiveQueries_Response)
        '
        'CopySQLToClipboardToolStripMenuItem
        '
        Me.CopySQLToClipboardToolStripMenuItem.Name = "CopySQLToClipboardToolStripMenuItem"
        Me.CopySQLToClipboardToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.CopySQLToClipboardToolStripMenuItem.Text = "Copy SQL To Clipboard"
        '
        'DatabasePropertiesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 444)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "DatabasePropertiesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Properties"
        CType(Me.ScheduledTaskInfoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridViewActiveQueries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ContextMenuStripQueries.ResumeLayout(False)
        CType(Me.ScheduledTaskInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsActiveQueries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ScheduledTaskInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ScheduledTaskInfoDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents bRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents bShowAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNextRun As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bsDatabase As System.Windows.Forms.BindingSource
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents bsActiveQueries As System.Windows.Forms.BindingSource
    Friend WithEvents DataGridViewActiveQueries As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkAutoRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents tmrAutoRefresh As System.Windows.Forms.Timer
    Friend WithEvents lblActiveQueryStatus As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tsbBacklogDemo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents STATEMENTIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTIONIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TRANSACTIONIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATEMENTSTATEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DATUMDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SQLTEXTDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTIONSTATEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTIONDBDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTIONIPDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTION_HOSTNAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CONNECTION_START As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SEQREADSDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDXREADSDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents INSERTSDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UPDATESDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DELETESDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents bRefreshActiveQueries As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripQueries As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CancelTransactionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySQLToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
