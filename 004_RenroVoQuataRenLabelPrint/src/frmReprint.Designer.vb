<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReprint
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHN = New System.Windows.Forms.TextBox()
        Me.btnReprint = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.oskbHN = New RenleTro.OnScreenKeyboardButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.Label1.Location = New System.Drawing.Point(171, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter Handling Unit #"
        '
        'txtHN
        '
        Me.txtHN.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.txtHN.Location = New System.Drawing.Point(125, 81)
        Me.txtHN.Name = "txtHN"
        Me.txtHN.Size = New System.Drawing.Size(336, 34)
        Me.txtHN.TabIndex = 1
        '
        'btnReprint
        '
        Me.btnReprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.btnReprint.Location = New System.Drawing.Point(238, 223)
        Me.btnReprint.Name = "btnReprint"
        Me.btnReprint.Size = New System.Drawing.Size(103, 40)
        Me.btnReprint.TabIndex = 2
        Me.btnReprint.Text = "Reprint"
        Me.btnReprint.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label2.Location = New System.Drawing.Point(217, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(190, 30)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "ex: H1234567899"
        '
        'oskbHN
        '
        Me.oskbHN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oskbHN.FocusControl = Nothing
        Me.oskbHN.Location = New System.Drawing.Point(475, 82)
        Me.oskbHN.Name = "oskbHN"
        Me.oskbHN.Size = New System.Drawing.Size(40, 34)
        Me.oskbHN.TabIndex = 2
        Me.oskbHN.TabStop = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label3.Location = New System.Drawing.Point(125, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 46)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "While this form is open, files will not be read from the SAP data folder"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmReprint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 285)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.oskbHN)
        Me.Controls.Add(Me.btnReprint)
        Me.Controls.Add(Me.txtHN)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmReprint"
        Me.Text = "Reprint"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtHN As TextBox
    Friend WithEvents btnReprint As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents oskbHN As RenleTro.OnScreenKeyboardButton
End Class
