<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAppOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblDefaultMissingDataMask = New System.Windows.Forms.Label
        Me.txtDefaultMissingDataMask = New System.Windows.Forms.TextBox
        Me.lblMissingDataMask = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.tabApplication = New System.Windows.Forms.TabControl
        Me.Application = New System.Windows.Forms.TabPage
        Me.chkValidation = New System.Windows.Forms.CheckBox
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.txtMaskToAdd = New System.Windows.Forms.TextBox
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.chkSilentMode = New System.Windows.Forms.CheckBox
        Me.tabSurveyOptions = New System.Windows.Forms.TabPage
        Me.cboSurveyFormPageFormat = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboSurveyAction = New System.Windows.Forms.ComboBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.tabApplication.SuspendLayout()
        Me.Application.SuspendLayout()
        Me.tabSurveyOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDefaultMissingDataMask
        '
        Me.lblDefaultMissingDataMask.Location = New System.Drawing.Point(12, 255)
        Me.lblDefaultMissingDataMask.Name = "lblDefaultMissingDataMask"
        Me.lblDefaultMissingDataMask.Size = New System.Drawing.Size(240, 16)
        Me.lblDefaultMissingDataMask.TabIndex = 23
        Me.lblDefaultMissingDataMask.Text = "Scored (Output) Data Missing Data Mark"
        Me.ToolTip1.SetToolTip(Me.lblDefaultMissingDataMask, "Enter the value you wish to use to indicate a scored value that cannot be determined.")
        '
        'txtDefaultMissingDataMask
        '
        Me.txtDefaultMissingDataMask.Location = New System.Drawing.Point(12, 271)
        Me.txtDefaultMissingDataMask.MaxLength = 12
        Me.txtDefaultMissingDataMask.Name = "txtDefaultMissingDataMask"
        Me.txtDefaultMissingDataMask.Size = New System.Drawing.Size(160, 20)
        Me.txtDefaultMissingDataMask.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtDefaultMissingDataMask, "Enter the value you wish to use to indicate a scored value that cannot be determined.")
        '
        'lblMissingDataMask
        '
        Me.lblMissingDataMask.Location = New System.Drawing.Point(12, 127)
        Me.lblMissingDataMask.Name = "lblMissingDataMask"
        Me.lblMissingDataMask.Size = New System.Drawing.Size(224, 16)
        Me.lblMissingDataMask.TabIndex = 18
        Me.lblMissingDataMask.Text = "Input Data Missing Data Marks"
        Me.ToolTip1.SetToolTip(Me.lblMissingDataMask, "Enter text values that will represent any missing data values in your input data file")
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(12, 143)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(240, 43)
        Me.ListBox1.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.ListBox1, "Enter/Remove the values you wish to use to represent missing data in your input data file")
        '
        'tabApplication
        '
        Me.tabApplication.Controls.Add(Me.Application)
        Me.tabApplication.Controls.Add(Me.tabSurveyOptions)
        Me.tabApplication.Location = New System.Drawing.Point(12, 3)
        Me.tabApplication.Name = "tabApplication"
        Me.tabApplication.SelectedIndex = 0
        Me.tabApplication.Size = New System.Drawing.Size(547, 383)
        Me.tabApplication.TabIndex = 1
        '
        'Application
        '
        Me.Application.Controls.Add(Me.lblDefaultMissingDataMask)
        Me.Application.Controls.Add(Me.txtDefaultMissingDataMask)
        Me.Application.Controls.Add(Me.chkValidation)
        Me.Application.Controls.Add(Me.cmdAdd)
        Me.Application.Controls.Add(Me.txtMaskToAdd)
        Me.Application.Controls.Add(Me.cmdRemove)
        Me.Application.Controls.Add(Me.lblMissingDataMask)
        Me.Application.Controls.Add(Me.ListBox1)
        Me.Application.Controls.Add(Me.chkSilentMode)
        Me.Application.Location = New System.Drawing.Point(4, 22)
        Me.Application.Name = "Application"
        Me.Application.Padding = New System.Windows.Forms.Padding(3)
        Me.Application.Size = New System.Drawing.Size(539, 357)
        Me.Application.TabIndex = 0
        Me.Application.Text = "Application"
        Me.Application.UseVisualStyleBackColor = True
        '
        'chkValidation
        '
        Me.chkValidation.Location = New System.Drawing.Point(12, 79)
        Me.chkValidation.Name = "chkValidation"
        Me.chkValidation.Size = New System.Drawing.Size(493, 32)
        Me.chkValidation.TabIndex = 3
        Me.chkValidation.Text = "Validate data on import (ensures that your response values are within accepted range, runs slower)"
        '
        'cmdAdd
        '
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(180, 215)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(72, 24)
        Me.cmdAdd.TabIndex = 7
        Me.cmdAdd.Text = "Add"
        '
        'txtMaskToAdd
        '
        Me.txtMaskToAdd.Location = New System.Drawing.Point(132, 217)
        Me.txtMaskToAdd.Name = "txtMaskToAdd"
        Me.txtMaskToAdd.Size = New System.Drawing.Size(48, 20)
        Me.txtMaskToAdd.TabIndex = 6
        '
        'cmdRemove
        '
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.Location = New System.Drawing.Point(12, 215)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(72, 24)
        Me.cmdRemove.TabIndex = 5
        Me.cmdRemove.Text = "Remove"
        '
        'chkSilentMode
        '
        Me.chkSilentMode.Location = New System.Drawing.Point(12, 39)
        Me.chkSilentMode.Name = "chkSilentMode"
        Me.chkSilentMode.Size = New System.Drawing.Size(420, 32)
        Me.chkSilentMode.TabIndex = 2
        Me.chkSilentMode.Text = "Run application in Silent Mode (suppresses error alerts while scoring and is faster)"
        '
        'tabSurveyOptions
        '
        Me.tabSurveyOptions.Controls.Add(Me.cboSurveyFormPageFormat)
        Me.tabSurveyOptions.Controls.Add(Me.Label2)
        Me.tabSurveyOptions.Controls.Add(Me.Label1)
        Me.tabSurveyOptions.Controls.Add(Me.cboSurveyAction)
        Me.tabSurveyOptions.Location = New System.Drawing.Point(4, 22)
        Me.tabSurveyOptions.Name = "tabSurveyOptions"
        Me.tabSurveyOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSurveyOptions.Size = New System.Drawing.Size(539, 357)
        Me.tabSurveyOptions.TabIndex = 1
        Me.tabSurveyOptions.Text = "Survey Form"
        Me.tabSurveyOptions.UseVisualStyleBackColor = True
        '
        'cboSurveyFormPageFormat
        '
        Me.cboSurveyFormPageFormat.FormattingEnabled = True
        Me.cboSurveyFormPageFormat.Items.AddRange(New Object() {"Single Page", "Mulitple Pages"})
        Me.cboSurveyFormPageFormat.Location = New System.Drawing.Point(20, 39)
        Me.cboSurveyFormPageFormat.Name = "cboSurveyFormPageFormat"
        Me.cboSurveyFormPageFormat.Size = New System.Drawing.Size(248, 21)
        Me.cboSurveyFormPageFormat.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Survey Display Option:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Action to perform after administering a survey form:"
        '
        'cboSurveyAction
        '
        Me.cboSurveyAction.FormattingEnabled = True
        Me.cboSurveyAction.Items.AddRange(New Object() {"Project Main Menu", "Display Report", "Administer Another Survey"})
        Me.cboSurveyAction.Location = New System.Drawing.Point(20, 92)
        Me.cboSurveyAction.Name = "cboSurveyAction"
        Me.cboSurveyAction.Size = New System.Drawing.Size(336, 21)
        Me.cboSurveyAction.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(447, 392)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(329, 392)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.Location = New System.Drawing.Point(211, 392)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(112, 23)
        Me.cmdApply.TabIndex = 9
        Me.cmdApply.Text = "Apply"
        '
        'frmAppOptions
        '
        Me.ClientSize = New System.Drawing.Size(582, 447)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.tabApplication)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmAppOptions"
        Me.Text = "Application Options"
        Me.tabApplication.ResumeLayout(False)
        Me.Application.ResumeLayout(False)
        Me.Application.PerformLayout()
        Me.tabSurveyOptions.ResumeLayout(False)
        Me.tabSurveyOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabApplication As System.Windows.Forms.TabControl
    Friend WithEvents Application As System.Windows.Forms.TabPage
    Friend WithEvents tabSurveyOptions As System.Windows.Forms.TabPage
    Friend WithEvents lblDefaultMissingDataMask As System.Windows.Forms.Label
    Friend WithEvents txtDefaultMissingDataMask As System.Windows.Forms.TextBox
    Friend WithEvents chkValidation As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents txtMaskToAdd As System.Windows.Forms.TextBox
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents lblMissingDataMask As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents chkSilentMode As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSurveyAction As System.Windows.Forms.ComboBox
    Friend WithEvents cboSurveyFormPageFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
