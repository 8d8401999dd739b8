<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditStations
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditStations))
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblHorizSplit = New System.Windows.Forms.Label()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.mnuStationGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiEnabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDBError = New System.Windows.Forms.Label()
        Me.lvwStations = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIPAddress = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuStationGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(437, 36)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "&Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(437, 65)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 3
        Me.btnNew.Text = "&New"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(437, 94)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(437, 252)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblHorizSplit
        '
        Me.lblHorizSplit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHorizSplit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHorizSplit.Location = New System.Drawing.Point(12, 236)
        Me.lblHorizSplit.Name = "lblHorizSplit"
        Me.lblHorizSplit.Size = New System.Drawing.Size(500, 2)
        Me.lblHorizSplit.TabIndex = 7
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.Location = New System.Drawing.Point(437, 187)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveDown.TabIndex = 6
        Me.btnMoveDown.Text = "Move Do&wn"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'mnuStationGrid
        '
        Me.mnuStationGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiEdit, Me.cmiNew, Me.cmiDelete, Me.ToolStripSeparator1, Me.cmiEnabled, Me.ToolStripSeparator2, Me.cmiMoveUp, Me.cmiMoveDown})
        Me.mnuStationGrid.Name = "mnuStationGrid"
        Me.mnuStationGrid.ShowCheckMargin = True
        Me.mnuStationGrid.ShowImageMargin = False
        Me.mnuStationGrid.Size = New System.Drawing.Size(139, 148)
        '
        'cmiEdit
        '
        Me.cmiEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmiEdit.Name = "cmiEdit"
        Me.cmiEdit.Size = New System.Drawing.Size(138, 22)
        Me.cmiEdit.Text = "&Edit"
        '
        'cmiNew
        '
        Me.cmiNew.Name = "cmiNew"
        Me.cmiNew.Size = New System.Drawing.Size(138, 22)
        Me.cmiNew.Text = "&New"
        '
        'cmiDelete
        '
        Me.cmiDelete.Name = "cmiDelete"
        Me.cmiDelete.Size = New System.Drawing.Size(138, 22)
        Me.cmiDelete.Text = "&Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(135, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'cmiEnabled
        '
        Me.cmiEnabled.Checked = True
        Me.cmiEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cmiEnabled.Name = "cmiEnabled"
        Me.cmiEnabled.Size = New System.Drawing.Size(138, 22)
        Me.cmiEnabled.Text = "Enabled"
        Me.cmiEnabled.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(135, 6)
        '
        'cmiMoveUp
        '
        Me.cmiMoveUp.Name = "cmiMoveUp"
        Me.cmiMoveUp.Size = New System.Drawing.Size(138, 22)
        Me.cmiMoveUp.Text = "Move &Up"
        '
        'cmiMoveDown
        '
        Me.cmiMoveDown.Name = "cmiMoveDown"
        Me.cmiMoveDown.Size = New System.Drawing.Size(138, 22)
        Me.cmiMoveDown.Text = "Move Do&wn"
        '
        'lblDBError
        '
        Me.lblDBError.BackColor = System.Drawing.Color.Red
        Me.lblDBError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDBError.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBError.ForeColor = System.Drawing.Color.White
        Me.lblDBError.Location = New System.Drawing.Point(39, 95)
        Me.lblDBError.Name = "lblDBError"
        Me.lblDBError.Size = New System.Drawing.Size(358, 52)
        Me.lblDBError.TabIndex = 1
        Me.lblDBError.Text = "Database Failed to Open"
        Me.lblDBError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDBError.Visible = False
        '
        'lvwStations
        '
        Me.lvwStations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colIPAddress})
        Me.lvwStations.ContextMenuStrip = Me.mnuStationGrid
        Me.lvwStations.FullRowSelect = True
        Me.lvwStations.GridLines = True
        Me.lvwStations.HideSelection = False
        Me.lvwStations.Location = New System.Drawing.Point(12, 12)
        Me.lvwStations.MultiSelect = False
        Me.lvwStations.Name = "lvwStations"
        Me.lvwStations.ShowItemToolTips = True
        Me.lvwStations.Size = New System.Drawing.Size(411, 208)
        Me.lvwStations.TabIndex = 0
        Me.lvwStations.UseCompatibleStateImageBehavior = False
        Me.lvwStations.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 100
        '
        'colIPAddress
        '
        Me.colIPAddress.Text = "IP Address"
        Me.colIPAddress.Width = 90
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 200
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.Location = New System.Drawing.Point(437, 158)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveUp.TabIndex = 5
        Me.btnMoveUp.Text = "Move &Up"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'frmEditStations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(524, 305)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblDBError)
        Me.Controls.Add(Me.lvwStations)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblHorizSplit)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(540, 99999)
        Me.MinimumSize = New System.Drawing.Size(540, 311)
        Me.Name = "frmEditStations"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Stations"
        Me.mnuStationGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblHorizSplit As System.Windows.Forms.Label
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents mnuStationGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiEnabled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDBError As System.Windows.Forms.Label
    Friend WithEvents lvwStations As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIPAddress As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
