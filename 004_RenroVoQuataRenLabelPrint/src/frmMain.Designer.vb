<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.tmrRead = New System.Windows.Forms.Timer(Me.components)
        Me.lblConnection = New System.Windows.Forms.Label()
        Me.lblAuthentication = New System.Windows.Forms.Label()
        Me.lblLastPrint = New System.Windows.Forms.Label()
        Me.btnReprint = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tmrRead
        '
        '
        'lblConnection
        '
        Me.lblConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.lblConnection.Location = New System.Drawing.Point(12, 12)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(560, 30)
        Me.lblConnection.TabIndex = 0
        Me.lblConnection.Text = "Core: Not Connected"
        '
        'lblAuthentication
        '
        Me.lblAuthentication.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lblAuthentication.Location = New System.Drawing.Point(12, 48)
        Me.lblAuthentication.Name = "lblAuthentication"
        Me.lblAuthentication.Size = New System.Drawing.Size(560, 26)
        Me.lblAuthentication.TabIndex = 1
        Me.lblAuthentication.Text = "Authentication: -"
        '
        'lblLastPrint
        '
        Me.lblLastPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lblLastPrint.Location = New System.Drawing.Point(12, 84)
        Me.lblLastPrint.Name = "lblLastPrint"
        Me.lblLastPrint.Size = New System.Drawing.Size(560, 52)
        Me.lblLastPrint.TabIndex = 2
        Me.lblLastPrint.Text = "Last Label: -"
        '
        'btnReprint
        '
        Me.btnReprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.btnReprint.Location = New System.Drawing.Point(12, 150)
        Me.btnReprint.Name = "btnReprint"
        Me.btnReprint.Size = New System.Drawing.Size(150, 50)
        Me.btnReprint.TabIndex = 3
        Me.btnReprint.Text = "&Reprint"
        '
        'btnOptions
        '
        Me.btnOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.btnOptions.Location = New System.Drawing.Point(422, 150)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(150, 50)
        Me.btnOptions.TabIndex = 4
        Me.btnOptions.Text = "&Options"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 212)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.lblAuthentication)
        Me.Controls.Add(Me.lblLastPrint)
        Me.Controls.Add(Me.btnReprint)
        Me.Controls.Add(Me.btnOptions)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RenroVo QuataRen Label Print"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrRead As Timer
    Friend WithEvents lblConnection As Label
    Friend WithEvents lblAuthentication As Label
    Friend WithEvents lblLastPrint As Label
    Friend WithEvents btnReprint As Button
    Friend WithEvents btnOptions As Button
End Class
