<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewProject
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtProjectName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboSurvey = New System.Windows.Forms.ComboBox
        Me.btnCreateProject = New System.Windows.Forms.Button
        Me.btnCreateProjectandEnterData = New System.Windows.Forms.Button
        Me.cboRecall = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboNorms = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.pnlMemberInfo = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.radCollectMemberInfo_no = New System.Windows.Forms.RadioButton
        Me.radCollectMemberInfo_yes = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboMDEMethod = New System.Windows.Forms.ComboBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label14 = New System.Windows.Forms.Label
        Me.radOblique_no = New System.Windows.Forms.RadioButton
        Me.radOblique_yes = New System.Windows.Forms.RadioButton
        Me.pnlMedicalExpenditure = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.radMedicalExpenditure_no = New System.Windows.Forms.RadioButton
        Me.radMedicalExpenditure_yes = New System.Windows.Forms.RadioButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtProjectDescription = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtBenchmarks = New System.Windows.Forms.TextBox
        Me.btnChooseBenchmarks = New System.Windows.Forms.Button
        Me.pnlMemberInfo.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlMedicalExpenditure.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Project Name:"
        '
        'txtProjectName
        '
        Me.txtProjectName.Location = New System.Drawing.Point(20, 25)
        Me.txtProjectName.MaxLength = 45
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(376, 20)
        Me.txtProjectName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Survey:"
        '
        'cboSurvey
        '
        Me.cboSurvey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSurvey.FormattingEnabled = True
        Me.cboSurvey.ItemHeight = 13
        Me.cboSurvey.Location = New System.Drawing.Point(20, 66)
        Me.cboSurvey.Name = "cboSurvey"
        Me.cboSurvey.Size = New System.Drawing.Size(376, 21)
        Me.cboSurvey.TabIndex = 2
        '
        'btnCreateProject
        '
        Me.btnCreateProject.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCreateProject.Location = New System.Drawing.Point(166, 601)
        Me.btnCreateProject.Name = "btnCreateProject"
        Me.btnCreateProject.Size = New System.Drawing.Size(112, 27)
        Me.btnCreateProject.TabIndex = 10
        Me.btnCreateProject.Text = "Save"
        Me.btnCreateProject.UseVisualStyleBackColor = True
        '
        'btnCreateProjectandEnterData
        '
        Me.btnCreateProjectandEnterData.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCreateProjectandEnterData.Location = New System.Drawing.Point(20, 601)
        Me.btnCreateProjectandEnterData.Name = "btnCreateProjectandEnterData"
        Me.btnCreateProjectandEnterData.Size = New System.Drawing.Size(140, 27)
        Me.btnCreateProjectandEnterData.TabIndex = 34
        Me.btnCreateProjectandEnterData.Text = "Save and Enter Data"
        Me.btnCreateProjectandEnterData.UseVisualStyleBackColor = True
        '
        'cboRecall
        '
        Me.cboRecall.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecall.FormattingEnabled = True
        Me.cboRecall.Location = New System.Drawing.Point(20, 112)
        Me.cboRecall.Name = "cboRecall"
        Me.cboRecall.Size = New System.Drawing.Size(376, 21)
        Me.cboRecall.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Recall Period:"
        '
        'cboNorms
        '
        Me.cboNorms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNorms.FormattingEnabled = True
        Me.cboNorms.Location = New System.Drawing.Point(20, 152)
        Me.cboNorms.Name = "cboNorms"
        Me.cboNorms.Size = New System.Drawing.Size(376, 21)
        Me.cboNorms.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Norms"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(21, 411)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Respondent  Option"
        '
        'pnlMemberInfo
        '
        Me.pnlMemberInfo.Controls.Add(Me.Label7)
        Me.pnlMemberInfo.Controls.Add(Me.radCollectMemberInfo_no)
        Me.pnlMemberInfo.Controls.Add(Me.radCollectMemberInfo_yes)
        Me.pnlMemberInfo.Location = New System.Drawing.Point(20, 433)
        Me.pnlMemberInfo.Name = "pnlMemberInfo"
        Me.pnlMemberInfo.Size = New System.Drawing.Size(376, 51)
        Me.pnlMemberInfo.TabIndex = 8
        Me.pnlMemberInfo.TabStop = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(0, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(347, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Will Respondent personal information (name, age, gender) be collected?"
        '
        'radCollectMemberInfo_no
        '
        Me.radCollectMemberInfo_no.AutoSize = True
        Me.radCollectMemberInfo_no.Checked = True
        Me.radCollectMemberInfo_no.Location = New System.Drawing.Point(62, 26)
        Me.radCollectMemberInfo_no.Name = "radCollectMemberInfo_no"
        Me.radCollectMemberInfo_no.Size = New System.Drawing.Size(39, 17)
        Me.radCollectMemberInfo_no.TabIndex = 2
        Me.radCollectMemberInfo_no.TabStop = True
        Me.radCollectMemberInfo_no.Text = "No"
        Me.radCollectMemberInfo_no.UseVisualStyleBackColor = True
        '
        'radCollectMemberInfo_yes
        '
        Me.radCollectMemberInfo_yes.AutoSize = True
        Me.radCollectMemberInfo_yes.Location = New System.Drawing.Point(0, 26)
        Me.radCollectMemberInfo_yes.Name = "radCollectMemberInfo_yes"
        Me.radCollectMemberInfo_yes.Size = New System.Drawing.Size(43, 17)
        Me.radCollectMemberInfo_yes.TabIndex = 1
        Me.radCollectMemberInfo_yes.TabStop = True
        Me.radCollectMemberInfo_yes.Text = "Yes"
        Me.radCollectMemberInfo_yes.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Location = New System.Drawing.Point(284, 601)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 27)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(20, 245)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(122, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Scoring Options "
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(20, 272)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(197, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Missing Data Estimation (MDE) Method: "
        '
        'cboMDEMethod
        '
        Me.cboMDEMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMDEMethod.FormattingEnabled = True
        Me.cboMDEMethod.Location = New System.Drawing.Point(20, 288)
        Me.cboMDEMethod.Name = "cboMDEMethod"
        Me.cboMDEMethod.Size = New System.Drawing.Size(376, 21)
        Me.cboMDEMethod.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.radOblique_no)
        Me.Panel3.Controls.Add(Me.radOblique_yes)
        Me.Panel3.Location = New System.Drawing.Point(20, 367)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(379, 44)
        Me.Panel3.TabIndex = 7
        Me.Panel3.TabStop = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(0, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(267, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Additional component scores using alternative method?"
        '
        'radOblique_no
        '
        Me.radOblique_no.AutoSize = True
        Me.radOblique_no.Checked = True
        Me.radOblique_no.Location = New System.Drawing.Point(62, 24)
        Me.radOblique_no.Name = "radOblique_no"
        Me.radOblique_no.Size = New System.Drawing.Size(39, 17)
        Me.radOblique_no.TabIndex = 2
        Me.radOblique_no.TabStop = True
        Me.radOblique_no.Text = "No"
        Me.radOblique_no.UseVisualStyleBackColor = True
        '
        'radOblique_yes
        '
        Me.radOblique_yes.AutoSize = True
        Me.radOblique_yes.Enabled = False
        Me.radOblique_yes.Location = New System.Drawing.Point(0, 24)
        Me.radOblique_yes.Name = "radOblique_yes"
        Me.radOblique_yes.Size = New System.Drawing.Size(43, 17)
        Me.radOblique_yes.TabIndex = 1
        Me.radOblique_yes.TabStop = True
        Me.radOblique_yes.Text = "Yes"
        Me.radOblique_yes.UseVisualStyleBackColor = True
        '
        'pnlMedicalExpenditure
        '
        Me.pnlMedicalExpenditure.Controls.Add(Me.Label12)
        Me.pnlMedicalExpenditure.Controls.Add(Me.radMedicalExpenditure_no)
        Me.pnlMedicalExpenditure.Controls.Add(Me.radMedicalExpenditure_yes)
        Me.pnlMedicalExpenditure.Location = New System.Drawing.Point(20, 318)
        Me.pnlMedicalExpenditure.Name = "pnlMedicalExpenditure"
        Me.pnlMedicalExpenditure.Size = New System.Drawing.Size(380, 43)
        Me.pnlMedicalExpenditure.TabIndex = 6
        Me.pnlMedicalExpenditure.TabStop = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(0, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(285, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Calculate Medical Expenditure? (Requires age and gender)"
        '
        'radMedicalExpenditure_no
        '
        Me.radMedicalExpenditure_no.AutoSize = True
        Me.radMedicalExpenditure_no.Checked = True
        Me.radMedicalExpenditure_no.Enabled = False
        Me.radMedicalExpenditure_no.Location = New System.Drawing.Point(62, 23)
        Me.radMedicalExpenditure_no.Name = "radMedicalExpenditure_no"
        Me.radMedicalExpenditure_no.Size = New System.Drawing.Size(39, 17)
        Me.radMedicalExpenditure_no.TabIndex = 2
        Me.radMedicalExpenditure_no.TabStop = True
        Me.radMedicalExpenditure_no.Text = "No"
        Me.radMedicalExpenditure_no.UseVisualStyleBackColor = True
        '
        'radMedicalExpenditure_yes
        '
        Me.radMedicalExpenditure_yes.AutoSize = True
        Me.radMedicalExpenditure_yes.Enabled = False
        Me.radMedicalExpenditure_yes.Location = New System.Drawing.Point(0, 23)
        Me.radMedicalExpenditure_yes.Name = "radMedicalExpenditure_yes"
        Me.radMedicalExpenditure_yes.Size = New System.Drawing.Size(43, 17)
        Me.radMedicalExpenditure_yes.TabIndex = 1
        Me.radMedicalExpenditure_yes.TabStop = True
        Me.radMedicalExpenditure_yes.Text = "Yes"
        Me.radMedicalExpenditure_yes.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(27, 498)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(217, 16)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Project Description/Comments"
        '
        'txtProjectDescription
        '
        Me.txtProjectDescription.Location = New System.Drawing.Point(23, 517)
        Me.txtProjectDescription.Multiline = True
        Me.txtProjectDescription.Name = "txtProjectDescription"
        Me.txtProjectDescription.Size = New System.Drawing.Size(373, 71)
        Me.txtProjectDescription.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Condition Benchmarks"
        '
        'txtBenchmarks
        '
        Me.txtBenchmarks.BackColor = System.Drawing.Color.White
        Me.txtBenchmarks.Enabled = False
        Me.txtBenchmarks.ForeColor = System.Drawing.Color.Black
        Me.txtBenchmarks.Location = New System.Drawing.Point(20, 196)
        Me.txtBenchmarks.Multiline = True
        Me.txtBenchmarks.Name = "txtBenchmarks"
        Me.txtBenchmarks.ReadOnly = True
        Me.txtBenchmarks.Size = New System.Drawing.Size(321, 36)
        Me.txtBenchmarks.TabIndex = 32
        '
        'btnChooseBenchmarks
        '
        Me.btnChooseBenchmarks.Enabled = False
        Me.btnChooseBenchmarks.Location = New System.Drawing.Point(347, 196)
        Me.btnChooseBenchmarks.Name = "btnChooseBenchmarks"
        Me.btnChooseBenchmarks.Size = New System.Drawing.Size(48, 23)
        Me.btnChooseBenchmarks.TabIndex = 33
        Me.btnChooseBenchmarks.Text = "Select"
        Me.btnChooseBenchmarks.UseVisualStyleBackColor = True
        '
        'frmNewProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(420, 640)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnChooseBenchmarks)
        Me.Controls.Add(Me.txtBenchmarks)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtProjectDescription)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.pnlMedicalExpenditure)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cboMDEMethod)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlMemberInfo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboNorms)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboRecall)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCreateProject)
        Me.Controls.Add(Me.btnCreateProjectandEnterData)
        Me.Controls.Add(Me.cboSurvey)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtProjectName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmNewProject"
        Me.ShowIcon = False
        Me.Text = "Create Project"
        Me.pnlMemberInfo.ResumeLayout(False)
        Me.pnlMemberInfo.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlMedicalExpenditure.ResumeLayout(False)
        Me.pnlMedicalExpenditure.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSurvey As System.Windows.Forms.ComboBox
    Friend WithEvents btnCreateProject As System.Windows.Forms.Button
    Friend WithEvents btnCreateProjectandEnterData As System.Windows.Forms.Button
    Friend WithEvents cboRecall As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboNorms As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlMemberInfo As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents radCollectMemberInfo_no As System.Windows.Forms.RadioButton
    Friend WithEvents radCollectMemberInfo_yes As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboMDEMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents radOblique_no As System.Windows.Forms.RadioButton
    Friend WithEvents radOblique_yes As System.Windows.Forms.RadioButton
    Friend WithEvents pnlMedicalExpenditure As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents radMedicalExpenditure_no As System.Windows.Forms.RadioButton
    Friend WithEvents radMedicalExpenditure_yes As System.Windows.Forms.RadioButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtProjectDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBenchmarks As System.Windows.Forms.TextBox
    Friend WithEvents btnChooseBenchmarks As System.Windows.Forms.Button
End Class
