Option Compare Text

Partial Class frmNBSCalculator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblSurveyVersion As System.Windows.Forms.Label
    Friend WithEvents cboSurvey As System.Windows.Forms.ComboBox
    Friend WithEvents panScoringMethods As System.Windows.Forms.Panel
    Friend WithEvents lblScoringMethod As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdScore As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents dgDataGrid As System.Windows.Forms.DataGrid
    Friend WithEvents lblDatafile As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents grpSurveyInfo As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpSurveyInfo = New System.Windows.Forms.GroupBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblScoringMethod = New System.Windows.Forms.Label
        Me.panScoringMethods = New System.Windows.Forms.Panel
        Me.cboSurvey = New System.Windows.Forms.ComboBox
        Me.lblSurveyVersion = New System.Windows.Forms.Label
        Me.cmdScore = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblProgress = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.lblDatafile = New System.Windows.Forms.Label
        Me.dgDataGrid = New System.Windows.Forms.DataGrid
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.lblBrowse = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpSurveyInfo.SuspendLayout()
        CType(Me.dgDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSurveyInfo
        '
        Me.grpSurveyInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSurveyInfo.Controls.Add(Me.btnClose)
        Me.grpSurveyInfo.Controls.Add(Me.lblScoringMethod)
        Me.grpSurveyInfo.Controls.Add(Me.panScoringMethods)
        Me.grpSurveyInfo.Controls.Add(Me.cboSurvey)
        Me.grpSurveyInfo.Controls.Add(Me.lblSurveyVersion)
        Me.grpSurveyInfo.Controls.Add(Me.cmdScore)
        Me.grpSurveyInfo.Controls.Add(Me.ProgressBar1)
        Me.grpSurveyInfo.Controls.Add(Me.lblProgress)
        Me.grpSurveyInfo.Controls.Add(Me.cmdSave)
        Me.grpSurveyInfo.Controls.Add(Me.lblDatafile)
        Me.grpSurveyInfo.Controls.Add(Me.dgDataGrid)
        Me.grpSurveyInfo.Controls.Add(Me.cmdBrowse)
        Me.grpSurveyInfo.Controls.Add(Me.lblBrowse)
        Me.grpSurveyInfo.Location = New System.Drawing.Point(12, 8)
        Me.grpSurveyInfo.Name = "grpSurveyInfo"
        Me.grpSurveyInfo.Size = New System.Drawing.Size(873, 614)
        Me.grpSurveyInfo.TabIndex = 15
        Me.grpSurveyInfo.TabStop = False
        Me.grpSurveyInfo.Text = "NBS Data options"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(755, 585)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(112, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblScoringMethod
        '
        Me.lblScoringMethod.AutoSize = True
        Me.lblScoringMethod.Location = New System.Drawing.Point(6, 51)
        Me.lblScoringMethod.Name = "lblScoringMethod"
        Me.lblScoringMethod.Size = New System.Drawing.Size(212, 13)
        Me.lblScoringMethod.TabIndex = 39
        Me.lblScoringMethod.Text = "Select the Scoring Method you wish to use:"
        '
        'panScoringMethods
        '
        Me.panScoringMethods.Location = New System.Drawing.Point(6, 67)
        Me.panScoringMethods.Name = "panScoringMethods"
        Me.panScoringMethods.Size = New System.Drawing.Size(756, 128)
        Me.panScoringMethods.TabIndex = 2
        '
        'cboSurvey
        '
        Me.cboSurvey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSurvey.FormattingEnabled = True
        Me.cboSurvey.Items.AddRange(New Object() {"SF-36®™ Health Survey", "SF-36v2™ Health Survey"})
        Me.cboSurvey.Location = New System.Drawing.Point(265, 19)
        Me.cboSurvey.Name = "cboSurvey"
        Me.cboSurvey.Size = New System.Drawing.Size(231, 21)
        Me.cboSurvey.TabIndex = 0
        '
        'lblSurveyVersion
        '
        Me.lblSurveyVersion.Location = New System.Drawing.Point(6, 22)
        Me.lblSurveyVersion.Name = "lblSurveyVersion"
        Me.lblSurveyVersion.Size = New System.Drawing.Size(253, 16)
        Me.lblSurveyVersion.TabIndex = 0
        Me.lblSurveyVersion.Text = "Please select Survey Version you wish to Score:"
        '
        'cmdScore
        '
        Me.cmdScore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdScore.BackColor = System.Drawing.SystemColors.Control
        Me.cmdScore.Enabled = False
        Me.cmdScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdScore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdScore.Location = New System.Drawing.Point(519, 585)
        Me.cmdScore.Name = "cmdScore"
        Me.cmdScore.Size = New System.Drawing.Size(112, 23)
        Me.cmdScore.TabIndex = 4
        Me.cmdScore.Text = "Score Data"
        Me.cmdScore.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 586)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(225, 22)
        Me.ProgressBar1.TabIndex = 35
        Me.ProgressBar1.Visible = False
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.Location = New System.Drawing.Point(237, 590)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(263, 13)
        Me.lblProgress.TabIndex = 33
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblProgress.Visible = False
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Enabled = False
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(637, 585)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(112, 23)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "Export Data"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'lblDatafile
        '
        Me.lblDatafile.Location = New System.Drawing.Point(247, 215)
        Me.lblDatafile.Name = "lblDatafile"
        Me.lblDatafile.Size = New System.Drawing.Size(515, 21)
        Me.lblDatafile.TabIndex = 27
        '
        'dgDataGrid
        '
        Me.dgDataGrid.AllowSorting = False
        Me.dgDataGrid.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.dgDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgDataGrid.CaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.dgDataGrid.CaptionForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dgDataGrid.CaptionText = "Data to be scored"
        Me.dgDataGrid.DataMember = ""
        Me.dgDataGrid.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgDataGrid.GridLineColor = System.Drawing.SystemColors.WindowFrame
        Me.dgDataGrid.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgDataGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgDataGrid.Location = New System.Drawing.Point(6, 245)
        Me.dgDataGrid.Name = "dgDataGrid"
        Me.dgDataGrid.ReadOnly = True
        Me.dgDataGrid.Size = New System.Drawing.Size(861, 334)
        Me.dgDataGrid.TabIndex = 26
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(169, 212)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(72, 24)
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblBrowse
        '
        Me.lblBrowse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.lblBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBrowse.Location = New System.Drawing.Point(6, 215)
        Me.lblBrowse.Name = "lblBrowse"
        Me.lblBrowse.Size = New System.Drawing.Size(262, 19)
        Me.lblBrowse.TabIndex = 24
        Me.lblBrowse.Text = "Select the Data File to Score..."
        '
        'frmNBSCalculator
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(897, 634)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpSurveyInfo)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmNBSCalculator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "NBS Calculator"
        Me.ToolTip1.SetToolTip(Me, "Right-click on a column heading for a description of the column's contents")
        Me.grpSurveyInfo.ResumeLayout(False)
        Me.grpSurveyInfo.PerformLayout()
        CType(Me.dgDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
