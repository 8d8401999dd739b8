<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditStation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditStation))
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblIPAddress = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblSeparator = New System.Windows.Forms.Label()
        Me.rtxActivationKey = New System.Windows.Forms.RichTextBox()
        Me.rtxLicenseKey = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLicenseKey = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblTampDelay = New System.Windows.Forms.Label()
        Me.lblTagMgrTimeOut = New System.Windows.Forms.Label()
        Me.lblTagMgrDupTime = New System.Windows.Forms.Label()
        Me.lblLogDuplicate = New System.Windows.Forms.Label()
        Me.lblLeftArea = New System.Windows.Forms.Label()
        Me.nudTampDelay = New System.Windows.Forms.NumericUpDown()
        Me.nudTagMgrTimeOut = New System.Windows.Forms.NumericUpDown()
        Me.nudTagMgrDupTime = New System.Windows.Forms.NumericUpDown()
        Me.nudDuplicate = New System.Windows.Forms.NumericUpDown()
        Me.nudRemove = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStationType = New System.Windows.Forms.TextBox()
        CType(Me.nudTampDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTagMgrTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTagMgrDupTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDuplicate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRemove, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(132, 20)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "&Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(185, 17)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(100, 20)
        Me.txtName.TabIndex = 1
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Location = New System.Drawing.Point(109, 95)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(61, 13)
        Me.lblIPAddress.TabIndex = 4
        Me.lblIPAddress.Text = "&IP Address:"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Enabled = False
        Me.txtIPAddress.Location = New System.Drawing.Point(185, 92)
        Me.txtIPAddress.MaxLength = 18
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(100, 20)
        Me.txtIPAddress.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(563, 423)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(644, 423)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblSeparator
        '
        Me.lblSeparator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSeparator.Location = New System.Drawing.Point(75, 408)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(642, 2)
        Me.lblSeparator.TabIndex = 6
        '
        'rtxActivationKey
        '
        Me.rtxActivationKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxActivationKey.Location = New System.Drawing.Point(101, 236)
        Me.rtxActivationKey.MaxLength = 100
        Me.rtxActivationKey.Name = "rtxActivationKey"
        Me.rtxActivationKey.Size = New System.Drawing.Size(613, 48)
        Me.rtxActivationKey.TabIndex = 14
        Me.rtxActivationKey.Text = ""
        '
        'rtxLicenseKey
        '
        Me.rtxLicenseKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxLicenseKey.Location = New System.Drawing.Point(101, 290)
        Me.rtxLicenseKey.MaxLength = 1250
        Me.rtxLicenseKey.Name = "rtxLicenseKey"
        Me.rtxLicenseKey.Size = New System.Drawing.Size(613, 96)
        Me.rtxLicenseKey.TabIndex = 13
        Me.rtxLicenseKey.Text = ""
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 239)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "&Activation Key:"
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLicenseKey.AutoSize = True
        Me.lblLicenseKey.Location = New System.Drawing.Point(27, 293)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Size = New System.Drawing.Size(68, 13)
        Me.lblLicenseKey.TabIndex = 12
        Me.lblLicenseKey.Text = "&License Key:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(98, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 15)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(185, 42)
        Me.txtDescription.MaxLength = 18
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(283, 20)
        Me.txtDescription.TabIndex = 16
        '
        'lblTampDelay
        '
        Me.lblTampDelay.AutoSize = True
        Me.lblTampDelay.Location = New System.Drawing.Point(34, 129)
        Me.lblTampDelay.Name = "lblTampDelay"
        Me.lblTampDelay.Size = New System.Drawing.Size(101, 13)
        Me.lblTampDelay.TabIndex = 17
        Me.lblTampDelay.Text = "Tamp Delay (msec):"
        Me.lblTampDelay.Visible = False
        '
        'lblTagMgrTimeOut
        '
        Me.lblTagMgrTimeOut.AutoSize = True
        Me.lblTagMgrTimeOut.Location = New System.Drawing.Point(34, 166)
        Me.lblTagMgrTimeOut.Name = "lblTagMgrTimeOut"
        Me.lblTagMgrTimeOut.Size = New System.Drawing.Size(125, 13)
        Me.lblTagMgrTimeOut.TabIndex = 18
        Me.lblTagMgrTimeOut.Text = "Tag Mgr Timeout (msec):"
        Me.lblTagMgrTimeOut.Visible = False
        '
        'lblTagMgrDupTime
        '
        Me.lblTagMgrDupTime.AutoSize = True
        Me.lblTagMgrDupTime.Location = New System.Drawing.Point(18, 203)
        Me.lblTagMgrDupTime.Name = "lblTagMgrDupTime"
        Me.lblTagMgrDupTime.Size = New System.Drawing.Size(161, 13)
        Me.lblTagMgrDupTime.TabIndex = 19
        Me.lblTagMgrDupTime.Text = "Tag Mgr Duplicatte Time (msec):"
        Me.lblTagMgrDupTime.Visible = False
        '
        'lblLogDuplicate
        '
        Me.lblLogDuplicate.AutoSize = True
        Me.lblLogDuplicate.Location = New System.Drawing.Point(343, 129)
        Me.lblLogDuplicate.Name = "lblLogDuplicate"
        Me.lblLogDuplicate.Size = New System.Drawing.Size(116, 13)
        Me.lblLogDuplicate.TabIndex = 20
        Me.lblLogDuplicate.Text = "Log as Duplicate (sec):"
        Me.lblLogDuplicate.Visible = False
        '
        'lblLeftArea
        '
        Me.lblLeftArea.AutoSize = True
        Me.lblLeftArea.Location = New System.Drawing.Point(341, 166)
        Me.lblLeftArea.Name = "lblLeftArea"
        Me.lblLeftArea.Size = New System.Drawing.Size(105, 13)
        Me.lblLeftArea.TabIndex = 21
        Me.lblLeftArea.Text = "Left Area Time (sec):"
        Me.lblLeftArea.Visible = False
        '
        'nudTampDelay
        '
        Me.nudTampDelay.Location = New System.Drawing.Point(185, 127)
        Me.nudTampDelay.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTampDelay.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTampDelay.Name = "nudTampDelay"
        Me.nudTampDelay.Size = New System.Drawing.Size(100, 20)
        Me.nudTampDelay.TabIndex = 22
        Me.nudTampDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudTampDelay.Value = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTampDelay.Visible = False
        '
        'nudTagMgrTimeOut
        '
        Me.nudTagMgrTimeOut.Location = New System.Drawing.Point(185, 164)
        Me.nudTagMgrTimeOut.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTagMgrTimeOut.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTagMgrTimeOut.Name = "nudTagMgrTimeOut"
        Me.nudTagMgrTimeOut.Size = New System.Drawing.Size(100, 20)
        Me.nudTagMgrTimeOut.TabIndex = 23
        Me.nudTagMgrTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudTagMgrTimeOut.Value = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTagMgrTimeOut.Visible = False
        '
        'nudTagMgrDupTime
        '
        Me.nudTagMgrDupTime.Location = New System.Drawing.Point(185, 201)
        Me.nudTagMgrDupTime.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTagMgrDupTime.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTagMgrDupTime.Name = "nudTagMgrDupTime"
        Me.nudTagMgrDupTime.Size = New System.Drawing.Size(100, 20)
        Me.nudTagMgrDupTime.TabIndex = 24
        Me.nudTagMgrDupTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudTagMgrDupTime.Value = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTagMgrDupTime.Visible = False
        '
        'nudDuplicate
        '
        Me.nudDuplicate.Location = New System.Drawing.Point(481, 127)
        Me.nudDuplicate.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudDuplicate.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudDuplicate.Name = "nudDuplicate"
        Me.nudDuplicate.Size = New System.Drawing.Size(100, 20)
        Me.nudDuplicate.TabIndex = 25
        Me.nudDuplicate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDuplicate.Value = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudDuplicate.Visible = False
        '
        'nudRemove
        '
        Me.nudRemove.Location = New System.Drawing.Point(481, 164)
        Me.nudRemove.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudRemove.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudRemove.Name = "nudRemove"
        Me.nudRemove.Size = New System.Drawing.Size(100, 20)
        Me.nudRemove.TabIndex = 26
        Me.nudRemove.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudRemove.Value = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudRemove.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(100, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "&Station Type:"
        '
        'txtStationType
        '
        Me.txtStationType.Location = New System.Drawing.Point(185, 69)
        Me.txtStationType.MaxLength = 20
        Me.txtStationType.Name = "txtStationType"
        Me.txtStationType.Size = New System.Drawing.Size(100, 20)
        Me.txtStationType.TabIndex = 28
        '
        'frmEditStation
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(731, 458)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtStationType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudRemove)
        Me.Controls.Add(Me.nudDuplicate)
        Me.Controls.Add(Me.nudTagMgrDupTime)
        Me.Controls.Add(Me.nudTagMgrTimeOut)
        Me.Controls.Add(Me.nudTampDelay)
        Me.Controls.Add(Me.lblLeftArea)
        Me.Controls.Add(Me.lblLogDuplicate)
        Me.Controls.Add(Me.lblTagMgrDupTime)
        Me.Controls.Add(Me.lblTagMgrTimeOut)
        Me.Controls.Add(Me.lblTampDelay)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.rtxActivationKey)
        Me.Controls.Add(Me.rtxLicenseKey)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblLicenseKey)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblIPAddress)
        Me.Controls.Add(Me.txtIPAddress)
        Me.Controls.Add(Me.lblSeparator)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditStation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New/Edit Station"
        CType(Me.nudTampDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTagMgrTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTagMgrDupTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDuplicate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRemove, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSeparator As System.Windows.Forms.Label
    Friend WithEvents rtxActivationKey As System.Windows.Forms.RichTextBox
    Friend WithEvents rtxLicenseKey As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLicenseKey As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblTampDelay As System.Windows.Forms.Label
    Friend WithEvents lblTagMgrTimeOut As System.Windows.Forms.Label
    Friend WithEvents lblTagMgrDupTime As System.Windows.Forms.Label
    Friend WithEvents lblLogDuplicate As System.Windows.Forms.Label
    Friend WithEvents lblLeftArea As System.Windows.Forms.Label
    Friend WithEvents nudTampDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTagMgrTimeOut As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTagMgrDupTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudDuplicate As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudRemove As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStationType As System.Windows.Forms.TextBox
End Class
