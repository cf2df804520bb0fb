<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lStatus = New System.Windows.Forms.Label()
        Me.bCheck = New System.Windows.Forms.Button()
        Me.bRebuild = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.bRepair = New System.Windows.Forms.Button()
        Me.fDB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.GroupBoxActions = New System.Windows.Forms.GroupBox()
        Me.bUpgradeForce = New System.Windows.Forms.Button()
        Me.bUpgrade = New System.Windows.Forms.Button()
        Me.bRebuildIndexes = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.groupTroubleshooting = New System.Windows.Forms.GroupBox()
        Me.bDisconnectUsers = New System.Windows.Forms.Button()
        Me.bMissingData = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.fMissingDataBackupFilename = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fMissingDataBackupFilenameBrowse = New System.Windows.Forms.Button()
        Me.bSQL = New System.Windows.Forms.Button()
        Me.GroupBoxActions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.groupTroubleshooting.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(624, 35)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(155, 21)
        Me.ComboBox1.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Database File"
        '
        'lStatus
        '
        Me.lStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lStatus.BackColor = System.Drawing.Color.White
        Me.lStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lStatus.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lStatus.Location = New System.Drawing.Point(6, 16)
        Me.lStatus.Name = "lStatus"
        Me.lStatus.Size = New System.Drawing.Size(786, 25)
        Me.lStatus.TabIndex = 7
        Me.lStatus.Text = "Ready To Begin"
        Me.lStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'bCheck
        '
        Me.bCheck.Location = New System.Drawing.Point(6, 18)
        Me.bCheck.Name = "bCheck"
        Me.bCheck.Size = New System.Drawing.Size(99, 23)
        Me.bCheck.TabIndex = 8
        Me.bCheck.Text = "Check Integrity"
        Me.bCheck.UseVisualStyleBackColor = True
        '
        'bRebuild
        '
        Me.bRebuild.Location = New System.Drawing.Point(87, 18)
        Me.bRebuild.Name = "bRebuild"
        Me.bRebuild.Size = New System.Drawing.Size(75, 23)
        Me.bRebuild.TabIndex = 9
        Me.bRebuild.Text = "Rebuild"
        Me.bRebuild.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(6, 44)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(786, 168)
        Me.TextBox1.TabIndex = 10
        '
        'bRepair
        '
        Me.bRepair.Location = New System.Drawing.Point(6, 18)
        Me.bRepair.Name = "bRepair"
        Me.bRepair.Size = New System.Drawing.Size(75, 23)
        Me.bRepair.TabIndex = 11
        Me.bRepair.Text = "Repair"
        Me.bRepair.UseVisualStyleBackColor = True
        '
        'fDB
        '
        Me.fDB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fDB.ForeColor = System.Drawing.Color.DarkRed
        Me.fDB.Location = New System.Drawing.Point(6, 35)
        Me.fDB.Name = "fDB"
        Me.fDB.ReadOnly = True
        Me.fDB.Size = New System.Drawing.Size(612, 20)
        Me.fDB.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(621, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(158, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Database Select From Backend"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(524, 57)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(94, 23)
        Me.btnBrowse.TabIndex = 14
        Me.btnBrowse.Text = "Browse for File"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'GroupBoxActions
        '
        Me.GroupBoxActions.Controls.Add(Me.bUpgradeForce)
        Me.GroupBoxActions.Controls.Add(Me.bUpgrade)
        Me.GroupBoxActions.Controls.Add(Me.bRebuildIndexes)
        Me.GroupBoxActions.Controls.Add(Me.bRebuild)
        Me.GroupBoxActions.Controls.Add(Me.bRepair)
        Me.GroupBoxActions.Location = New System.Drawing.Point(12, 196)
        Me.GroupBoxActions.Name = "GroupBoxActions"
        Me.GroupBoxActions.Size = New System.Drawing.Size(477, 47)
        Me.GroupBoxActions.TabIndex = 15
        Me.GroupBoxActions.TabStop = False
        Me.GroupBoxActions.Text = "Actions"
        '
        'bUpgradeForce
        '
        Me.bUpgradeForce.Location = New System.Drawing.Point(380, 18)
        Me.bUpgradeForce.Name = "bUpgradeForce"
        Me.bUpgradeForce.Size = New System.Drawing.Size(89, 23)
        Me.bUpgradeForce.TabIndex = 14
        Me.bUpgradeForce.Text = "Force Upgrade"
        Me.bUpgradeForce.UseVisualStyleBackColor = True
        '
        'bUpgrade
        '
        Me.bUpgrade.Location = New System.Drawing.Point(303, 18)
        Me.bUpgrade.Name = "bUpgrade"
        Me.bUpgrade.Size = New System.Drawing.Size(71, 23)
        Me.bUpgrade.TabIndex = 13
        Me.bUpgrade.Text = "Upgrade"
        Me.bUpgrade.UseVisualStyleBackColor = True
        '
        'bRebuildIndexes
        '
        Me.bRebuildIndexes.Location = New System.Drawing.Point(193, 18)
        Me.bRebuildIndexes.Name = "bRebuildIndexes"
        Me.bRebuildIndexes.Size = New System.Drawing.Size(104, 23)
        Me.bRebuildIndexes.TabIndex = 12
        Me.bRebuildIndexes.Text = "Rebuild Indexes"
        Me.bRebuildIndexes.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lStatus)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 302)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(798, 218)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Status"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.fDB)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Controls.Add(Me.btnBrowse)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(785, 86)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select"
        '
        'groupTroubleshooting
        '
        Me.groupTroubleshooting.Controls.Add(Me.bSQL)
        Me.groupTroubleshooting.Controls.Add(Me.bDisconnectUsers)
        Me.groupTroubleshooting.Controls.Add(Me.bCheck)
        Me.groupTroubleshooting.Controls.Add(Me.bMissingData)
        Me.groupTroubleshooting.Location = New System.Drawing.Point(12, 249)
        Me.groupTroubleshooting.Name = "groupTroubleshooting"
        Me.groupTroubleshooting.Size = New System.Drawing.Size(477, 47)
        Me.groupTroubleshooting.TabIndex = 18
        Me.groupTroubleshooting.TabStop = False
        Me.groupTroubleshooting.Text = "Troubleshooting"
        '
        'bDisconnectUsers
        '
        Me.bDisconnectUsers.Location = New System.Drawing.Point(258, 18)
        Me.bDisconnectUsers.Name = "bDisconnectUsers"
        Me.bDisconnectUsers.Size = New System.Drawing.Size(105, 23)
        Me.bDisconnectUsers.TabIndex = 10
        Me.bDisconnectUsers.Text = "Disconnect Users"
        Me.bDisconnectUsers.UseVisualStyleBackColor = True
        '
        'bMissingData
        '
        Me.bMissingData.Location = New System.Drawing.Point(111, 18)
        Me.bMissingData.Name = "bMissingData"
        Me.bMissingData.Size = New System.Drawing.Size(141, 23)
        Me.bMissingData.TabIndex = 9
        Me.bMissingData.Text = "Check For Missing Data"
        Me.bMissingData.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.fMissingDataBackupFilename)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.fMissingDataBackupFilenameBrowse)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 104)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(785, 86)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Rebuild Options"
        '
        'fMissingDataBackupFilename
        '
        Me.fMissingDataBackupFilename.BackColor = System.Drawing.Color.WhiteSmoke
        Me.fMissingDataBackupFilename.ForeColor = System.Drawing.Color.DarkRed
        Me.fMissingDataBackupFilename.Location = New System.Drawing.Point(12, 32)
        Me.fMissingDataBackupFilename.Name = "fMissingDataBackupFilename"
        Me.fMissingDataBackupFilename.ReadOnly = True
        Me.fMissingDataBackupFilename.Size = New System.Drawing.Size(612, 20)
        Me.fMissingDataBackupFilename.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(305, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Uncompressed Backup File To Use For Missing Data (Optional)"
        '
        'fMissingDataBackupFilenameBrowse
        '
        Me.fMissingDataBackupFilenameBrowse.Location = New System.Drawing.Point(530, 58)
        Me.fMissingDataBackupFilenameBrowse.Name = "fMissingDataBackupFilenameBrowse"
        Me.fMissingDataBackupFilenameBrowse.Size = New System.Drawing.Size(94, 20)
        Me.fMissingDataBackupFilenameBrowse.TabIndex = 17
        Me.fMissingDataBackupFilenameBrowse.Text = "Browse for File"
        Me.fMissingDataBackupFilenameBrowse.UseVisualStyleBackColor = True
        '
        'bSQL
        '
        Me.bSQL.Location = New System.Drawing.Point(369, 18)
        Me.bSQL.Name = "bSQL"
        Me.bSQL.Size = New System.Drawing.Size(100, 23)
        Me.bSQL.TabIndex = 11
        Me.bSQL.Text = "SQL"
        Me.bSQL.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(822, 532)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.groupTroubleshooting)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBoxActions)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Repair Rebuild"
        Me.GroupBoxActions.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.groupTroubleshooting.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lStatus As Label
    Friend WithEvents bCheck As Button
    Friend WithEvents bRebuild As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents bRepair As Button
    Friend WithEvents fDB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnBrowse As Button
    Friend WithEvents GroupBoxActions As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents groupTroubleshooting As GroupBox
    Friend WithEvents bMissingData As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents fMissingDataBackupFilename As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents fMissingDataBackupFilenameBrowse As Button
    Friend WithEvents bRebuildIndexes As Button
    Friend WithEvents bUpgrade As Button
    Friend WithEvents bDisconnectUsers As Button
    Friend WithEvents bUpgradeForce As Button
    Friend WithEvents bSQL As Button
End Class
