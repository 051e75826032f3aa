<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseActivate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenseActivate))
        Me.grpLicenseKey = New System.Windows.Forms.GroupBox
        Me.cmdRegister = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLicenseKeyPart4 = New System.Windows.Forms.TextBox
        Me.txtLicenseKeyPart3 = New System.Windows.Forms.TextBox
        Me.txtLicenseKeyPart2 = New System.Windows.Forms.TextBox
        Me.txtLicenseKeyPart1 = New System.Windows.Forms.TextBox
        Me.lblLicenseKey = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.grpLicenseKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpLicenseKey
        '
        Me.grpLicenseKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpLicenseKey.Controls.Add(Me.cmdRegister)
        Me.grpLicenseKey.Controls.Add(Me.Label3)
        Me.grpLicenseKey.Controls.Add(Me.Label2)
        Me.grpLicenseKey.Controls.Add(Me.Label1)
        Me.grpLicenseKey.Controls.Add(Me.txtLicenseKeyPart4)
        Me.grpLicenseKey.Controls.Add(Me.txtLicenseKeyPart3)
        Me.grpLicenseKey.Controls.Add(Me.txtLicenseKeyPart2)
        Me.grpLicenseKey.Controls.Add(Me.txtLicenseKeyPart1)
        Me.grpLicenseKey.Controls.Add(Me.lblLicenseKey)
        Me.grpLicenseKey.Controls.Add(Me.cmdCancel)
        Me.grpLicenseKey.Location = New System.Drawing.Point(12, 12)
        Me.grpLicenseKey.Name = "grpLicenseKey"
        Me.grpLicenseKey.Size = New System.Drawing.Size(290, 109)
        Me.grpLicenseKey.TabIndex = 2
        Me.grpLicenseKey.TabStop = False
        Me.grpLicenseKey.Text = "Activation Key Information"
        '
        'cmdRegister
        '
        Me.cmdRegister.Location = New System.Drawing.Point(109, 77)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(75, 23)
        Me.cmdRegister.TabIndex = 17
        Me.cmdRegister.Text = "Activate"
        Me.cmdRegister.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(207, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "-"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(138, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(10, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(70, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "-"
        '
        'txtLicenseKeyPart4
        '
        Me.txtLicenseKeyPart4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLicenseKeyPart4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKeyPart4.Location = New System.Drawing.Point(219, 49)
        Me.txtLicenseKeyPart4.Name = "txtLicenseKeyPart4"
        Me.txtLicenseKeyPart4.Size = New System.Drawing.Size(54, 21)
        Me.txtLicenseKeyPart4.TabIndex = 7
        '
        'txtLicenseKeyPart3
        '
        Me.txtLicenseKeyPart3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLicenseKeyPart3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKeyPart3.Location = New System.Drawing.Point(150, 49)
        Me.txtLicenseKeyPart3.Name = "txtLicenseKeyPart3"
        Me.txtLicenseKeyPart3.Size = New System.Drawing.Size(54, 21)
        Me.txtLicenseKeyPart3.TabIndex = 5
        '
        'txtLicenseKeyPart2
        '
        Me.txtLicenseKeyPart2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLicenseKeyPart2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKeyPart2.Location = New System.Drawing.Point(82, 49)
        Me.txtLicenseKeyPart2.Name = "txtLicenseKeyPart2"
        Me.txtLicenseKeyPart2.Size = New System.Drawing.Size(54, 21)
        Me.txtLicenseKeyPart2.TabIndex = 3
        '
        'txtLicenseKeyPart1
        '
        Me.txtLicenseKeyPart1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLicenseKeyPart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKeyPart1.Location = New System.Drawing.Point(14, 49)
        Me.txtLicenseKeyPart1.Name = "txtLicenseKeyPart1"
        Me.txtLicenseKeyPart1.Size = New System.Drawing.Size(54, 21)
        Me.txtLicenseKeyPart1.TabIndex = 1
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.Location = New System.Drawing.Point(11, 28)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Size = New System.Drawing.Size(166, 18)
        Me.lblLicenseKey.TabIndex = 4
        Me.lblLicenseKey.Text = "Please enter your Activation Key:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(195, 76)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmLicenseActivate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(315, 135)
        Me.Controls.Add(Me.grpLicenseKey)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLicenseActivate"
        Me.Text = "Activate a License"
        Me.grpLicenseKey.ResumeLayout(False)
        Me.grpLicenseKey.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpLicenseKey As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLicenseKeyPart4 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicenseKeyPart3 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicenseKeyPart2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicenseKeyPart1 As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseKey As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
