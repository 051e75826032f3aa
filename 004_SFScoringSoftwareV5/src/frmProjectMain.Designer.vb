<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjectMain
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.grpProjectInfo = New System.Windows.Forms.GroupBox
        Me.lblBenchmarks = New System.Windows.Forms.Label
        Me.lblBenchmarkLabel = New System.Windows.Forms.Label
        Me.lblScoringOptions = New System.Windows.Forms.Label
        Me.lblScoringOptionsLabel = New System.Windows.Forms.Label
        Me.lblMDE = New System.Windows.Forms.Label
        Me.lblMDEMethodLabel = New System.Windows.Forms.Label
        Me.lblCollectMemberInfo = New System.Windows.Forms.Label
        Me.lblMemberInfoLabel = New System.Windows.Forms.Label
        Me.lblRecallPeriod = New System.Windows.Forms.Label
        Me.lblRecallPeriodLabel = New System.Windows.Forms.Label
        Me.lblNormSet = New System.Windows.Forms.Label
        Me.lblNormSetLabel = New System.Windows.Forms.Label
        Me.lblSurveyName = New System.Windows.Forms.Label
        Me.lblSurveyLabel = New System.Windows.Forms.Label
        Me.lblProjectName = New System.Windows.Forms.Label
        Me.lblProjectNameLabel = New System.Windows.Forms.Label
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.grpProjectData = New System.Windows.Forms.GroupBox
        Me.lblTotalSurveys = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpActions = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnDQEMDEReports = New System.Windows.Forms.Button
        Me.btnAggregateReports = New System.Windows.Forms.Button
        Me.cmdAddRecord = New System.Windows.Forms.Button
        Me.btnRespondents = New System.Windows.Forms.Button
        Me.btnRespondentReports = New System.Windows.Forms.Button
        Me.cmdImportData = New System.Windows.Forms.Button
        Me.btnEditProject = New System.Windows.Forms.Button
        Me.btnSurveyForm = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.cmdClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.grpProjectInfo.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProjectData.SuspendLayout()
        Me.grpActions.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpProjectInfo
        '
        Me.grpProjectInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProjectInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.grpProjectInfo.Controls.Add(Me.lblBenchmarks)
        Me.grpProjectInfo.Controls.Add(Me.lblBenchmarkLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblScoringOptions)
        Me.grpProjectInfo.Controls.Add(Me.lblScoringOptionsLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblMDE)
        Me.grpProjectInfo.Controls.Add(Me.lblMDEMethodLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblCollectMemberInfo)
        Me.grpProjectInfo.Controls.Add(Me.lblMemberInfoLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblRecallPeriod)
        Me.grpProjectInfo.Controls.Add(Me.lblRecallPeriodLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblNormSet)
        Me.grpProjectInfo.Controls.Add(Me.lblNormSetLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblSurveyName)
        Me.grpProjectInfo.Controls.Add(Me.lblSurveyLabel)
        Me.grpProjectInfo.Controls.Add(Me.lblProjectName)
        Me.grpProjectInfo.Controls.Add(Me.lblProjectNameLabel)
        Me.grpProjectInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpProjectInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProjectInfo.Location = New System.Drawing.Point(12, 3)
        Me.grpProjectInfo.Name = "grpProjectInfo"
        Me.grpProjectInfo.Size = New System.Drawing.Size(906, 124)
        Me.grpProjectInfo.TabIndex = 0
        Me.grpProjectInfo.TabStop = False
        Me.grpProjectInfo.Text = "Project Information"
        '
        'lblBenchmarks
        '
        Me.lblBenchmarks.AutoSize = True
        Me.lblBenchmarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBenchmarks.Location = New System.Drawing.Point(516, 99)
        Me.lblBenchmarks.Name = "lblBenchmarks"
        Me.lblBenchmarks.Size = New System.Drawing.Size(76, 13)
        Me.lblBenchmarks.TabIndex = 15
        Me.lblBenchmarks.Text = "lblBenchmarks"
        '
        'lblBenchmarkLabel
        '
        Me.lblBenchmarkLabel.AutoSize = True
        Me.lblBenchmarkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBenchmarkLabel.Location = New System.Drawing.Point(363, 99)
        Me.lblBenchmarkLabel.Name = "lblBenchmarkLabel"
        Me.lblBenchmarkLabel.Size = New System.Drawing.Size(137, 13)
        Me.lblBenchmarkLabel.TabIndex = 14
        Me.lblBenchmarkLabel.Text = "Condition Benchmarks:"
        '
        'lblScoringOptions
        '
        Me.lblScoringOptions.AutoSize = True
        Me.lblScoringOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScoringOptions.Location = New System.Drawing.Point(113, 99)
        Me.lblScoringOptions.Name = "lblScoringOptions"
        Me.lblScoringOptions.Size = New System.Drawing.Size(33, 13)
        Me.lblScoringOptions.TabIndex = 13
        Me.lblScoringOptions.Text = "None"
        '
        'lblScoringOptionsLabel
        '
        Me.lblScoringOptionsLabel.AutoSize = True
        Me.lblScoringOptionsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScoringOptionsLabel.Location = New System.Drawing.Point(6, 99)
        Me.lblScoringOptionsLabel.Name = "lblScoringOptionsLabel"
        Me.lblScoringOptionsLabel.Size = New System.Drawing.Size(101, 13)
        Me.lblScoringOptionsLabel.TabIndex = 12
        Me.lblScoringOptionsLabel.Text = "Scoring Options:"
        '
        'lblMDE
        '
        Me.lblMDE.AutoSize = True
        Me.lblMDE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMDE.Location = New System.Drawing.Point(112, 47)
        Me.lblMDE.Name = "lblMDE"
        Me.lblMDE.Size = New System.Drawing.Size(31, 13)
        Me.lblMDE.TabIndex = 11
        Me.lblMDE.Text = "MDE"
        '
        'lblMDEMethodLabel
        '
        Me.lblMDEMethodLabel.AutoSize = True
        Me.lblMDEMethodLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMDEMethodLabel.Location = New System.Drawing.Point(6, 47)
        Me.lblMDEMethodLabel.Name = "lblMDEMethodLabel"
        Me.lblMDEMethodLabel.Size = New System.Drawing.Size(100, 13)
        Me.lblMDEMethodLabel.TabIndex = 10
        Me.lblMDEMethodLabel.Text = "Scoring Method:"
        '
        'lblCollectMemberInfo
        '
        Me.lblCollectMemberInfo.AutoSize = True
        Me.lblCollectMemberInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCollectMemberInfo.Location = New System.Drawing.Point(142, 75)
        Me.lblCollectMemberInfo.Name = "lblCollectMemberInfo"
        Me.lblCollectMemberInfo.Size = New System.Drawing.Size(21, 13)
        Me.lblCollectMemberInfo.TabIndex = 9
        Me.lblCollectMemberInfo.Text = "No"
        '
        'lblMemberInfoLabel
        '
        Me.lblMemberInfoLabel.AutoSize = True
        Me.lblMemberInfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemberInfoLabel.Location = New System.Drawing.Point(6, 75)
        Me.lblMemberInfoLabel.Name = "lblMemberInfoLabel"
        Me.lblMemberInfoLabel.Size = New System.Drawing.Size(124, 13)
        Me.lblMemberInfoLabel.TabIndex = 8
        Me.lblMemberInfoLabel.Text = "Collect Member Info:"
        '
        'lblRecallPeriod
        '
        Me.lblRecallPeriod.AutoSize = True
        Me.lblRecallPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecallPeriod.Location = New System.Drawing.Point(517, 75)
        Me.lblRecallPeriod.Name = "lblRecallPeriod"
        Me.lblRecallPeriod.Size = New System.Drawing.Size(47, 13)
        Me.lblRecallPeriod.TabIndex = 7
        Me.lblRecallPeriod.Text = "lblRecall"
        '
        'lblRecallPeriodLabel
        '
        Me.lblRecallPeriodLabel.AutoSize = True
        Me.lblRecallPeriodLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecallPeriodLabel.Location = New System.Drawing.Point(414, 75)
        Me.lblRecallPeriodLabel.Name = "lblRecallPeriodLabel"
        Me.lblRecallPeriodLabel.Size = New System.Drawing.Size(87, 13)
        Me.lblRecallPeriodLabel.TabIndex = 6
        Me.lblRecallPeriodLabel.Text = "Recall Period:"
        '
        'lblNormSet
        '
        Me.lblNormSet.AutoSize = True
        Me.lblNormSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNormSet.Location = New System.Drawing.Point(517, 47)
        Me.lblNormSet.Name = "lblNormSet"
        Me.lblNormSet.Size = New System.Drawing.Size(58, 13)
        Me.lblNormSet.TabIndex = 5
        Me.lblNormSet.Text = "lblNormSet"
        '
        'lblNormSetLabel
        '
        Me.lblNormSetLabel.AutoSize = True
        Me.lblNormSetLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNormSetLabel.Location = New System.Drawing.Point(438, 47)
        Me.lblNormSetLabel.Name = "lblNormSetLabel"
        Me.lblNormSetLabel.Size = New System.Drawing.Size(63, 13)
        Me.lblNormSetLabel.TabIndex = 4
        Me.lblNormSetLabel.Text = "Norm Set:"
        '
        'lblSurveyName
        '
        Me.lblSurveyName.AutoSize = True
        Me.lblSurveyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurveyName.Location = New System.Drawing.Point(517, 21)
        Me.lblSurveyName.Name = "lblSurveyName"
        Me.lblSurveyName.Size = New System.Drawing.Size(50, 13)
        Me.lblSurveyName.TabIndex = 3
        Me.lblSurveyName.Text = "lblSurvey"
        '
        'lblSurveyLabel
        '
        Me.lblSurveyLabel.AutoSize = True
        Me.lblSurveyLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurveyLabel.Location = New System.Drawing.Point(451, 21)
        Me.lblSurveyLabel.Name = "lblSurveyLabel"
        Me.lblSurveyLabel.Size = New System.Drawing.Size(50, 13)
        Me.lblSurveyLabel.TabIndex = 2
        Me.lblSurveyLabel.Text = "Survey:"
        '
        'lblProjectName
        '
        Me.lblProjectName.AutoSize = True
        Me.lblProjectName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectName.Location = New System.Drawing.Point(93, 21)
        Me.lblProjectName.Name = "lblProjectName"
        Me.lblProjectName.Size = New System.Drawing.Size(78, 13)
        Me.lblProjectName.TabIndex = 1
        Me.lblProjectName.Text = "lblProjectName"
        '
        'lblProjectNameLabel
        '
        Me.lblProjectNameLabel.AutoSize = True
        Me.lblProjectNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectNameLabel.Location = New System.Drawing.Point(6, 21)
        Me.lblProjectNameLabel.Name = "lblProjectNameLabel"
        Me.lblProjectNameLabel.Size = New System.Drawing.Size(87, 13)
        Me.lblProjectNameLabel.TabIndex = 0
        Me.lblProjectNameLabel.Text = "Project Name:"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Location = New System.Drawing.Point(9, 43)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ShowEditingIcon = False
        Me.DataGridView1.Size = New System.Drawing.Size(891, 274)
        Me.DataGridView1.TabIndex = 9
        Me.DataGridView1.TabStop = False
        '
        'grpProjectData
        '
        Me.grpProjectData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProjectData.Controls.Add(Me.lblTotalSurveys)
        Me.grpProjectData.Controls.Add(Me.Label1)
        Me.grpProjectData.Controls.Add(Me.DataGridView1)
        Me.grpProjectData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProjectData.Location = New System.Drawing.Point(12, 213)
        Me.grpProjectData.Name = "grpProjectData"
        Me.grpProjectData.Size = New System.Drawing.Size(906, 323)
        Me.grpProjectData.TabIndex = 5
        Me.grpProjectData.TabStop = False
        Me.grpProjectData.Text = "Project Data"
        '
        'lblTotalSurveys
        '
        Me.lblTotalSurveys.AutoSize = True
        Me.lblTotalSurveys.Location = New System.Drawing.Point(105, 27)
        Me.lblTotalSurveys.Name = "lblTotalSurveys"
        Me.lblTotalSurveys.Size = New System.Drawing.Size(14, 13)
        Me.lblTotalSurveys.TabIndex = 7
        Me.lblTotalSurveys.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Record Count: "
        '
        'grpActions
        '
        Me.grpActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpActions.Controls.Add(Me.Button1)
        Me.grpActions.Controls.Add(Me.PictureBox3)
        Me.grpActions.Controls.Add(Me.PictureBox2)
        Me.grpActions.Controls.Add(Me.PictureBox1)
        Me.grpActions.Controls.Add(Me.btnDQEMDEReports)
        Me.grpActions.Controls.Add(Me.btnAggregateReports)
        Me.grpActions.Controls.Add(Me.cmdAddRecord)
        Me.grpActions.Controls.Add(Me.btnRespondents)
        Me.grpActions.Controls.Add(Me.btnRespondentReports)
        Me.grpActions.Controls.Add(Me.cmdImportData)
        Me.grpActions.Controls.Add(Me.btnEditProject)
        Me.grpActions.Controls.Add(Me.btnSurveyForm)
        Me.grpActions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpActions.Location = New System.Drawing.Point(12, 133)
        Me.grpActions.Name = "grpActions"
        Me.grpActions.Size = New System.Drawing.Size(906, 74)
        Me.grpActions.TabIndex = 6
        Me.grpActions.TabStop = False
        Me.grpActions.Text = "Action Items"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.BackgroundImage = My.Resources.Resources.button_11
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(700, 14)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(91, 49)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "E&xport Project Data"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.seperator
        Me.PictureBox3.InitialImage = My.Resources.Resources.seperator
        Me.PictureBox3.Location = New System.Drawing.Point(801, 13)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(4, 52)
        Me.PictureBox3.TabIndex = 11
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.seperator
        Me.PictureBox2.InitialImage = My.Resources.Resources.seperator
        Me.PictureBox2.Location = New System.Drawing.Point(403, 13)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(4, 52)
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.seperator
        Me.PictureBox1.InitialImage = My.Resources.Resources.seperator
        Me.PictureBox1.Location = New System.Drawing.Point(101, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(4, 52)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'btnDQEMDEReports
        '
        Me.btnDQEMDEReports.BackColor = System.Drawing.SystemColors.Control
        Me.btnDQEMDEReports.BackgroundImage = My.Resources.Resources.button_11
        Me.btnDQEMDEReports.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDQEMDEReports.FlatAppearance.BorderSize = 0
        Me.btnDQEMDEReports.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDQEMDEReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDQEMDEReports.Location = New System.Drawing.Point(603, 14)
        Me.btnDQEMDEReports.Name = "btnDQEMDEReports"
        Me.btnDQEMDEReports.Size = New System.Drawing.Size(91, 49)
        Me.btnDQEMDEReports.TabIndex = 7
        Me.btnDQEMDEReports.Text = "D&QE, MDE Reports"
        Me.btnDQEMDEReports.UseVisualStyleBackColor = False
        '
        'btnAggregateReports
        '
        Me.btnAggregateReports.BackColor = System.Drawing.SystemColors.Control
        Me.btnAggregateReports.BackgroundImage = My.Resources.Resources.button_11
        Me.btnAggregateReports.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAggregateReports.FlatAppearance.BorderSize = 0
        Me.btnAggregateReports.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAggregateReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAggregateReports.Location = New System.Drawing.Point(506, 14)
        Me.btnAggregateReports.Name = "btnAggregateReports"
        Me.btnAggregateReports.Size = New System.Drawing.Size(91, 49)
        Me.btnAggregateReports.TabIndex = 6
        Me.btnAggregateReports.Text = "&Aggregate Reports"
        Me.btnAggregateReports.UseVisualStyleBackColor = False
        '
        'cmdAddRecord
        '
        Me.cmdAddRecord.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddRecord.BackgroundImage = My.Resources.Resources.button_11
        Me.cmdAddRecord.BackgroundImageLayout = System.Windows.Forms.ImageLayout.[Center]
        Me.cmdAddRecord.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdAddRecord.FlatAppearance.BorderSize = 0
        Me.cmdAddRecord.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddRecord.Location = New System.Drawing.Point(210, 14)
        Me.cmdAddRecord.Name = "cmdAddRecord"
        Me.cmdAddRecord.Size = New System.Drawing.Size(92, 49)
        Me.cmdAddRecord.TabIndex = 3
        Me.cmdAddRecord.Text = "Add Record Using &Data Grid"
        Me.cmdAddRecord.UseVisualStyleBackColor = False
        '
        'btnRespondents
        '
        Me.btnRespondents.BackColor = System.Drawing.SystemColors.Control
        Me.btnRespondents.BackgroundImage = My.Resources.Resources.button_11
        Me.btnRespondents.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRespondents.FlatAppearance.BorderSize = 0
        Me.btnRespondents.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRespondents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRespondents.Location = New System.Drawing.Point(809, 14)
        Me.btnRespondents.Name = "btnRespondents"
        Me.btnRespondents.Size = New System.Drawing.Size(91, 49)
        Me.btnRespondents.TabIndex = 9
        Me.btnRespondents.Text = "View &Respondent Data"
        Me.btnRespondents.UseVisualStyleBackColor = False
        '
        'btnRespondentReports
        '
        Me.btnRespondentReports.BackColor = System.Drawing.SystemColors.Control
        Me.btnRespondentReports.BackgroundImage = My.Resources.Resources.button_11
        Me.btnRespondentReports.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRespondentReports.FlatAppearance.BorderSize = 0
        Me.btnRespondentReports.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRespondentReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRespondentReports.Location = New System.Drawing.Point(409, 14)
        Me.btnRespondentReports.Name = "btnRespondentReports"
        Me.btnRespondentReports.Size = New System.Drawing.Size(91, 49)
        Me.btnRespondentReports.TabIndex = 5
        Me.btnRespondentReports.Text = "&Respondent Reports"
        Me.btnRespondentReports.UseVisualStyleBackColor = False
        '
        'cmdImportData
        '
        Me.cmdImportData.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImportData.BackgroundImage = My.Resources.Resources.button_11
        Me.cmdImportData.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdImportData.FlatAppearance.BorderSize = 0
        Me.cmdImportData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImportData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImportData.Location = New System.Drawing.Point(308, 14)
        Me.cmdImportData.Name = "cmdImportData"
        Me.cmdImportData.Size = New System.Drawing.Size(91, 49)
        Me.cmdImportData.TabIndex = 4
        Me.cmdImportData.Text = "&Import External Survey Data (From CSV File)"
        Me.cmdImportData.UseVisualStyleBackColor = False
        '
        'btnEditProject
        '
        Me.btnEditProject.BackColor = System.Drawing.SystemColors.Control
        Me.btnEditProject.BackgroundImage = My.Resources.Resources.button_11
        Me.btnEditProject.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnEditProject.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEditProject.FlatAppearance.BorderSize = 0
        Me.btnEditProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditProject.Location = New System.Drawing.Point(6, 14)
        Me.btnEditProject.Name = "btnEditProject"
        Me.btnEditProject.Size = New System.Drawing.Size(92, 49)
        Me.btnEditProject.TabIndex = 1
        Me.btnEditProject.Text = "Edit &Project Information"
        Me.btnEditProject.UseVisualStyleBackColor = False
        '
        'btnSurveyForm
        '
        Me.btnSurveyForm.BackColor = System.Drawing.SystemColors.Control
        Me.btnSurveyForm.BackgroundImage = My.Resources.Resources.button_11
        Me.btnSurveyForm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSurveyForm.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSurveyForm.FlatAppearance.BorderSize = 0
        Me.btnSurveyForm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSurveyForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSurveyForm.Location = New System.Drawing.Point(108, 13)
        Me.btnSurveyForm.Name = "btnSurveyForm"
        Me.btnSurveyForm.Size = New System.Drawing.Size(96, 49)
        Me.btnSurveyForm.TabIndex = 2
        Me.btnSurveyForm.Text = "Administer &Survey Form"
        Me.btnSurveyForm.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(806, 542)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(112, 23)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(688, 542)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(112, 23)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmProjectMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(930, 568)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.grpActions)
        Me.Controls.Add(Me.grpProjectData)
        Me.Controls.Add(Me.grpProjectInfo)
        Me.KeyPreview = True
        Me.Name = "frmProjectMain"
        Me.ShowIcon = False
        Me.Text = "Manage Project"
        Me.grpProjectInfo.ResumeLayout(False)
        Me.grpProjectInfo.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProjectData.ResumeLayout(False)
        Me.grpProjectData.PerformLayout()
        Me.grpActions.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpProjectInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblNormSet As System.Windows.Forms.Label
    Friend WithEvents lblNormSetLabel As System.Windows.Forms.Label
    Friend WithEvents lblSurveyName As System.Windows.Forms.Label
    Friend WithEvents lblSurveyLabel As System.Windows.Forms.Label
    Friend WithEvents lblProjectName As System.Windows.Forms.Label
    Friend WithEvents lblProjectNameLabel As System.Windows.Forms.Label
    Friend WithEvents btnEditProject As System.Windows.Forms.Button
    Friend WithEvents btnSurveyForm As System.Windows.Forms.Button
    Friend WithEvents lblCollectMemberInfo As System.Windows.Forms.Label
    Friend WithEvents lblMemberInfoLabel As System.Windows.Forms.Label
    Friend WithEvents lblRecallPeriod As System.Windows.Forms.Label
    Friend WithEvents lblRecallPeriodLabel As System.Windows.Forms.Label
    Friend WithEvents cmdImportData As System.Windows.Forms.Button
    Friend WithEvents lblMDE As System.Windows.Forms.Label
    Friend WithEvents lblMDEMethodLabel As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblScoringOptions As System.Windows.Forms.Label
    Friend WithEvents lblScoringOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents grpProjectData As System.Windows.Forms.GroupBox
    Friend WithEvents btnRespondentReports As System.Windows.Forms.Button
    Friend WithEvents cmdAddRecord As System.Windows.Forms.Button
    Friend WithEvents grpActions As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnRespondents As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblTotalSurveys As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnDQEMDEReports As System.Windows.Forms.Button
    Friend WithEvents btnAggregateReports As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblBenchmarks As System.Windows.Forms.Label
    Friend WithEvents lblBenchmarkLabel As System.Windows.Forms.Label
End Class
