<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.lblOptionName = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblSeparator = New System.Windows.Forms.Label()
        Me.xtcMenu = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.tabDatabase = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.chkRenroVoUseSqlLogin = New DevExpress.XtraEditors.CheckEdit()
        Me.btnRenroVoTestSqlConnectionString = New System.Windows.Forms.Button()
        Me.txtRenroVoInitialCatalog = New System.Windows.Forms.TextBox()
        Me.pnlSnapshotSQLLogin = New System.Windows.Forms.Panel()
        Me.txtRenroVoSqlUser = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtRenroVoSQLPassword = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtRenroVoSQLDataSource = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.xtcMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xtcMenu.SuspendLayout()
        Me.tabDatabase.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.chkRenroVoUseSqlLogin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSnapshotSQLLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOptionName
        '
        Me.lblOptionName.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblOptionName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionName.Location = New System.Drawing.Point(39, 442)
        Me.lblOptionName.Margin = New System.Windows.Forms.Padding(3)
        Me.lblOptionName.Name = "lblOptionName"
        Me.lblOptionName.Size = New System.Drawing.Size(370, 24)
        Me.lblOptionName.TabIndex = 1
        Me.lblOptionName.Text = "<Option Title Set at Run-Time>"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(529, 442)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(610, 442)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblSeparator
        '
        Me.lblSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSeparator.Location = New System.Drawing.Point(11, 426)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(674, 2)
        Me.lblSeparator.TabIndex = 3
        '
        'xtcMenu
        '
        Me.xtcMenu.AppearancePage.Header.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xtcMenu.AppearancePage.Header.Options.UseFont = True
        Me.xtcMenu.AppearancePage.HeaderActive.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xtcMenu.AppearancePage.HeaderActive.Options.UseFont = True
        Me.xtcMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.xtcMenu.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xtcMenu.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Top
        Me.xtcMenu.HeaderOrientation = DevExpress.XtraTab.TabOrientation.Horizontal
        Me.xtcMenu.Location = New System.Drawing.Point(0, 0)
        Me.xtcMenu.LookAndFeel.SkinName = "Metropolis"
        Me.xtcMenu.LookAndFeel.UseDefaultLookAndFeel = False
        Me.xtcMenu.Name = "xtcMenu"
        Me.xtcMenu.SelectedTabPage = Me.XtraTabPage1
        Me.xtcMenu.ShowHeaderFocus = DevExpress.Utils.DefaultBoolean.[True]
        Me.xtcMenu.ShowTabHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.xtcMenu.Size = New System.Drawing.Size(696, 411)
        Me.xtcMenu.TabIndex = 7
        Me.xtcMenu.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.tabDatabase})
        Me.xtcMenu.TabPageWidth = 120
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(559, 409)
        Me.XtraTabPage1.Text = "General"
        '
        'tabDatabase
        '
        Me.tabDatabase.Controls.Add(Me.GroupControl1)
        Me.tabDatabase.Name = "tabDatabase"
        Me.tabDatabase.Padding = New System.Windows.Forms.Padding(10)
        Me.tabDatabase.Size = New System.Drawing.Size(559, 409)
        Me.tabDatabase.Text = "Database"
        '
        'GroupControl1
        '
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.CaptionImage = CType(resources.GetObject("GroupControl1.CaptionImage"), System.Drawing.Image)
        Me.GroupControl1.CaptionImageLocation = DevExpress.Utils.GroupElementLocation.BeforeText
        Me.GroupControl1.Controls.Add(Me.chkRenroVoUseSqlLogin)
        Me.GroupControl1.Controls.Add(Me.btnRenroVoTestSqlConnectionString)
        Me.GroupControl1.Controls.Add(Me.txtRenroVoInitialCatalog)
        Me.GroupControl1.Controls.Add(Me.pnlSnapshotSQLLogin)
        Me.GroupControl1.Controls.Add(Me.Label10)
        Me.GroupControl1.Controls.Add(Me.txtRenroVoSQLDataSource)
        Me.GroupControl1.Controls.Add(Me.Label2)
        Me.GroupControl1.Location = New System.Drawing.Point(13, 13)
        Me.GroupControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(541, 119)
        Me.GroupControl1.TabIndex = 12
        Me.GroupControl1.Text = "RenroVo Database Connection"
        '
        'chkRenroVoUseSqlLogin
        '
        Me.chkRenroVoUseSqlLogin.Location = New System.Drawing.Point(287, 26)
        Me.chkRenroVoUseSqlLogin.Name = "chkRenroVoUseSqlLogin"
        Me.chkRenroVoUseSqlLogin.Properties.Appearance.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRenroVoUseSqlLogin.Properties.Appearance.Options.UseFont = True
        Me.chkRenroVoUseSqlLogin.Properties.Caption = "Use Sql Login"
        Me.chkRenroVoUseSqlLogin.Size = New System.Drawing.Size(114, 19)
        Me.chkRenroVoUseSqlLogin.TabIndex = 13
        '
        'btnRenroVoTestSqlConnectionString
        '
        Me.btnRenroVoTestSqlConnectionString.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRenroVoTestSqlConnectionString.Location = New System.Drawing.Point(5, 82)
        Me.btnRenroVoTestSqlConnectionString.Name = "btnRenroVoTestSqlConnectionString"
        Me.btnRenroVoTestSqlConnectionString.Size = New System.Drawing.Size(170, 32)
        Me.btnRenroVoTestSqlConnectionString.TabIndex = 9
        Me.btnRenroVoTestSqlConnectionString.Text = "Test Connection String"
        Me.btnRenroVoTestSqlConnectionString.UseVisualStyleBackColor = True
        '
        'txtRenroVoInitialCatalog
        '
        Me.txtRenroVoInitialCatalog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRenroVoInitialCatalog.Location = New System.Drawing.Point(94, 54)
        Me.txtRenroVoInitialCatalog.Name = "txtRenroVoInitialCatalog"
        Me.txtRenroVoInitialCatalog.Size = New System.Drawing.Size(174, 23)
        Me.txtRenroVoInitialCatalog.TabIndex = 3
        '
        'pnlSnapshotSQLLogin
        '
        Me.pnlSnapshotSQLLogin.Controls.Add(Me.txtRenroVoSqlUser)
        Me.pnlSnapshotSQLLogin.Controls.Add(Me.Label11)
        Me.pnlSnapshotSQLLogin.Controls.Add(Me.Label12)
        Me.pnlSnapshotSQLLogin.Controls.Add(Me.txtRenroVoSQLPassword)
        Me.pnlSnapshotSQLLogin.Location = New System.Drawing.Point(289, 48)
        Me.pnlSnapshotSQLLogin.Name = "pnlSnapshotSQLLogin"
        Me.pnlSnapshotSQLLogin.Size = New System.Drawing.Size(242, 60)
        Me.pnlSnapshotSQLLogin.TabIndex = 10
        '
        'txtRenroVoSqlUser
        '
        Me.txtRenroVoSqlUser.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRenroVoSqlUser.Location = New System.Drawing.Point(76, 4)
        Me.txtRenroVoSqlUser.Name = "txtRenroVoSqlUser"
        Me.txtRenroVoSqlUser.Size = New System.Drawing.Size(157, 23)
        Me.txtRenroVoSqlUser.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(24, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(46, 15)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "User Id:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(10, 35)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 15)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Password:"
        '
        'txtRenroVoSQLPassword
        '
        Me.txtRenroVoSQLPassword.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRenroVoSQLPassword.Location = New System.Drawing.Point(76, 32)
        Me.txtRenroVoSQLPassword.Name = "txtRenroVoSQLPassword"
        Me.txtRenroVoSQLPassword.Size = New System.Drawing.Size(157, 23)
        Me.txtRenroVoSQLPassword.TabIndex = 7
        Me.txtRenroVoSQLPassword.UseSystemPasswordChar = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(5, 57)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 15)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Initial Catalog:"
        '
        'txtRenroVoSQLDataSource
        '
        Me.txtRenroVoSQLDataSource.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRenroVoSQLDataSource.Location = New System.Drawing.Point(94, 28)
        Me.txtRenroVoSQLDataSource.Name = "txtRenroVoSQLDataSource"
        Me.txtRenroVoSQLDataSource.Size = New System.Drawing.Size(174, 23)
        Me.txtRenroVoSQLDataSource.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Data Source:"
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(696, 477)
        Me.ControlBox = False
        Me.Controls.Add(Me.xtcMenu)
        Me.Controls.Add(Me.lblOptionName)
        Me.Controls.Add(Me.lblSeparator)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        CType(Me.xtcMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xtcMenu.ResumeLayout(False)
        Me.tabDatabase.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.chkRenroVoUseSqlLogin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSnapshotSQLLogin.ResumeLayout(False)
        Me.pnlSnapshotSQLLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblOptionName As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblSeparator As Label
    Friend WithEvents xtcMenu As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabDatabase As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnRenroVoTestSqlConnectionString As Button
    Friend WithEvents txtRenroVoInitialCatalog As TextBox
    Friend WithEvents pnlSnapshotSQLLogin As Panel
    Friend WithEvents txtRenroVoSqlUser As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents txtRenroVoSQLPassword As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtRenroVoSQLDataSource As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents chkRenroVoUseSqlLogin As DevExpress.XtraEditors.CheckEdit
End Class
