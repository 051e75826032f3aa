<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebBrowser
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
        Me.btnClose = New System.Windows.Forms.Button
        Me.gbReportTitle = New System.Windows.Forms.GroupBox
        Me.DQEProgressBar = New System.Windows.Forms.ProgressBar
        Me.ProgressLabel = New System.Windows.Forms.Label
        Me.cboTimepoint = New System.Windows.Forms.ComboBox
        Me.labelTimepoint = New System.Windows.Forms.Label
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.gbReportTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(650, 628)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(111, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'gbReportTitle
        '
        Me.gbReportTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbReportTitle.Controls.Add(Me.DQEProgressBar)
        Me.gbReportTitle.Controls.Add(Me.ProgressLabel)
        Me.gbReportTitle.Controls.Add(Me.cboTimepoint)
        Me.gbReportTitle.Controls.Add(Me.labelTimepoint)
        Me.gbReportTitle.Controls.Add(Me.btnClose)
        Me.gbReportTitle.Controls.Add(Me.WebBrowser1)
        Me.gbReportTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbReportTitle.Location = New System.Drawing.Point(12, 12)
        Me.gbReportTitle.Name = "gbReportTitle"
        Me.gbReportTitle.Size = New System.Drawing.Size(770, 657)
        Me.gbReportTitle.TabIndex = 13
        Me.gbReportTitle.TabStop = False
        Me.gbReportTitle.Text = "Report"
        '
        'DQEProgressBar
        '
        Me.DQEProgressBar.Location = New System.Drawing.Point(31, 86)
        Me.DQEProgressBar.Name = "DQEProgressBar"
        Me.DQEProgressBar.Size = New System.Drawing.Size(189, 23)
        Me.DQEProgressBar.TabIndex = 14
        Me.DQEProgressBar.Visible = False
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ProgressLabel.Location = New System.Drawing.Point(28, 70)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(192, 13)
        Me.ProgressLabel.TabIndex = 13
        Me.ProgressLabel.Text = "Creating Report . . . Please Wait"
        Me.ProgressLabel.Visible = False
        '
        'cboTimepoint
        '
        Me.cboTimepoint.FormattingEnabled = True
        Me.cboTimepoint.Location = New System.Drawing.Point(109, 19)
        Me.cboTimepoint.Name = "cboTimepoint"
        Me.cboTimepoint.Size = New System.Drawing.Size(200, 21)
        Me.cboTimepoint.TabIndex = 10
        '
        'labelTimepoint
        '
        Me.labelTimepoint.AutoSize = True
        Me.labelTimepoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelTimepoint.Location = New System.Drawing.Point(11, 23)
        Me.labelTimepoint.Name = "labelTimepoint"
        Me.labelTimepoint.Size = New System.Drawing.Size(95, 13)
        Me.labelTimepoint.TabIndex = 11
        Me.labelTimepoint.Text = "Filter by Timepoint:"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(9, 50)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(752, 578)
        Me.WebBrowser1.TabIndex = 9
        '
        'frmWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 669)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbReportTitle)
        Me.KeyPreview = True
        Me.Name = "frmWebBrowser"
        Me.ShowIcon = False
        Me.Text = "frmWebBrowser"
        Me.gbReportTitle.ResumeLayout(False)
        Me.gbReportTitle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents gbReportTitle As System.Windows.Forms.GroupBox
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents cboTimepoint As System.Windows.Forms.ComboBox
    Friend WithEvents labelTimepoint As System.Windows.Forms.Label
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents DQEProgressBar As System.Windows.Forms.ProgressBar
End Class
