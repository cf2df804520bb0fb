<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseForm))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bLicenseFile = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnRenew = New System.Windows.Forms.Button()
        Me.fLicenseCode = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBoxModules = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnRequestFromWeb = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bSaveClientID = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.fClientID = New System.Windows.Forms.TextBox()
        Me.SettingsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SettingsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.bLicenseFile)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.btnRenew)
        Me.GroupBox2.Controls.Add(Me.fLicenseCode)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(222, 150)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Telephone or Email"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "License File"
        '
        'bLicenseFile
        '
        Me.bLicenseFile.Location = New System.Drawing.Point(8, 117)
        Me.bLicenseFile.Name = "bLicenseFile"
        Me.bLicenseFile.Size = New System.Drawing.Size(200, 23)
        Me.bLicenseFile.TabIndex = 4
        Me.bLicenseFile.Text = "Renew By License File"
        Me.bLicenseFile.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Enter the license code below"
        '
        'btnRenew
        '
        Me.btnRenew.Location = New System.Drawing.Point(9, 62)
        Me.btnRenew.Name = "btnRenew"
        Me.btnRenew.Size = New System.Drawing.Size(200, 23)
        Me.btnRenew.TabIndex = 1
        Me.btnRenew.Text = "Renew By License Code"
        Me.btnRenew.UseVisualStyleBackColor = True
        '
        'fLicenseCode
        '
        Me.fLicenseCode.Location = New System.Drawing.Point(9, 36)
        Me.fLicenseCode.Name = "fLicenseCode"
        Me.fLicenseCode.Size = New System.Drawing.Size(200, 20)
        Me.fLicenseCode.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.CheckedListBoxModules)
        Me.GroupBox4.Location = New System.Drawing.Point(240, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(410, 354)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Current Modules"
        '
        'CheckedListBoxModules
        '
        Me.CheckedListBoxModules.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBoxModules.Enabled = False
        Me.CheckedListBoxModules.FormattingEnabled = True
        Me.CheckedListBoxModules.Location = New System.Drawing.Point(3, 16)
        Me.CheckedListBoxModules.MultiColumn = True
        Me.CheckedListBoxModules.Name = "CheckedListBoxModules"
        Me.CheckedListBoxModules.Size = New System.Drawing.Size(404, 335)
        Me.CheckedListBoxModules.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.btnRequestFromWeb)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 110)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(222, 100)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Internet"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 42)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "If you have a paid up user account with BelbeTra you can quickly and easily renew" &
    " your license using the internet"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRequestFromWeb
        '
        Me.btnRequestFromWeb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRequestFromWeb.ForeColor = System.Drawing.Color.Blue
        Me.btnRequestFromWeb.Location = New System.Drawing.Point(10, 19)
        Me.btnRequestFromWeb.Name = "btnRequestFromWeb"
        Me.btnRequestFromWeb.Size = New System.Drawing.Size(200, 23)
        Me.btnRequestFromWeb.TabIndex = 2
        Me.btnRequestFromWeb.Text = "Renew Via Internet"
        Me.btnRequestFromWeb.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bSaveClientID)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.fClientID)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(222, 92)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ClientID"
        '
        'bSaveClientID
        '
        Me.bSaveClientID.Location = New System.Drawing.Point(10, 61)
        Me.bSaveClientID.Name = "bSaveClientID"
        Me.bSaveClientID.Size = New System.Drawing.Size(93, 23)
        Me.bSaveClientID.TabIndex = 5
        Me.bSaveClientID.Text = "Save ClientID"
        Me.bSaveClientID.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(193, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "License Client ID received from BelbeTra"
        '
        'fClientID
        '
        Me.fClientID.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsBindingSource, "ClientID", True))
        Me.fClientID.Location = New System.Drawing.Point(10, 35)
        Me.fClientID.Name = "fClientID"
        Me.fClientID.Size = New System.Drawing.Size(200, 20)
        Me.fClientID.TabIndex = 4
        '
        'SettingsBindingSource
        '
        Me.SettingsBindingSource.DataSource = GetType(BackendServiceClient.API.Settings)
        '
        'LicenseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(662, 376)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LicenseForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.SettingsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents bLicenseFile As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents btnRenew As Button
    Friend WithEvents fLicenseCode As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CheckedListBoxModules As CheckedListBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnRequestFromWeb As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents bSaveClientID As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents fClientID As TextBox
    Friend WithEvents SettingsBindingSource As BindingSource
End Class
