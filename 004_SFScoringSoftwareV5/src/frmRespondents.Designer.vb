<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRespondents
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
        Me.components = New System.ComponentModel.Container
        Dim FirstNameLabel As System.Windows.Forms.Label
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim MiddleNameLabel As System.Windows.Forms.Label
        Dim LastNameLabel As System.Windows.Forms.Label
        Dim SystemUserIDLabel As System.Windows.Forms.Label
        Dim GenderLabel As System.Windows.Forms.Label
        Dim AuxiliaryIDLabel As System.Windows.Forms.Label
        Dim DOBLabel1 As System.Windows.Forms.Label
        Me.grpMemberSearch = New System.Windows.Forms.GroupBox
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnNewRespondent = New System.Windows.Forms.Button
        Me.gvMemberList = New System.Windows.Forms.DataGridView
        Me.SystemUserID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.UserID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DOB = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SystemUserIDTextBox = New System.Windows.Forms.TextBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.grpRespondentInfo = New System.Windows.Forms.GroupBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.dtDOB = New System.Windows.Forms.MaskedTextBox
        Me.cmbGender = New System.Windows.Forms.ComboBox
        Me.UserIDTextBox = New System.Windows.Forms.TextBox
        Me.LastNameTextBox = New System.Windows.Forms.TextBox
        Me.MiddleNameTextBox = New System.Windows.Forms.TextBox
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox
        Me.grpRespondentSearchForm = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSearchDOB = New System.Windows.Forms.MaskedTextBox
        Me.txtSearchSurveyRecordID = New System.Windows.Forms.TextBox
        Me.txtSearchUserID = New System.Windows.Forms.TextBox
        Me.txtSearchFirstName = New System.Windows.Forms.TextBox
        Me.txtSearchLastName = New System.Windows.Forms.TextBox
        Me.btnRespondentSearch = New System.Windows.Forms.Button
        Me.MemberBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        FirstNameLabel = New System.Windows.Forms.Label
        MiddleNameLabel = New System.Windows.Forms.Label
        LastNameLabel = New System.Windows.Forms.Label
        SystemUserIDLabel = New System.Windows.Forms.Label
        GenderLabel = New System.Windows.Forms.Label
        AuxiliaryIDLabel = New System.Windows.Forms.Label
        DOBLabel1 = New System.Windows.Forms.Label
        Me.grpMemberSearch.SuspendLayout()
        CType(Me.gvMemberList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRespondentInfo.SuspendLayout()
        Me.grpRespondentSearchForm.SuspendLayout()
        CType(Me.MemberBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FirstNameLabel
        '
        FirstNameLabel.AutoSize = True
        FirstNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        FirstNameLabel.Location = New System.Drawing.Point(21, 22)
        FirstNameLabel.Name = "FirstNameLabel"
        FirstNameLabel.Size = New System.Drawing.Size(60, 13)
        FirstNameLabel.TabIndex = 0
        FirstNameLabel.Text = "First Name:"
        FirstNameLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MiddleNameLabel
        '
        MiddleNameLabel.AutoSize = True
        MiddleNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        MiddleNameLabel.Location = New System.Drawing.Point(245, 26)
        MiddleNameLabel.Name = "MiddleNameLabel"
        MiddleNameLabel.Size = New System.Drawing.Size(72, 13)
        MiddleNameLabel.TabIndex = 2
        MiddleNameLabel.Text = "Middle Name:"
        '
        'LastNameLabel
        '
        LastNameLabel.AutoSize = True
        LastNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        LastNameLabel.Location = New System.Drawing.Point(494, 22)
        LastNameLabel.Name = "LastNameLabel"
        LastNameLabel.Size = New System.Drawing.Size(61, 13)
        LastNameLabel.TabIndex = 4
        LastNameLabel.Text = "Last Name:"
        '
        'SystemUserIDLabel
        '
        SystemUserIDLabel.AutoSize = True
        SystemUserIDLabel.Location = New System.Drawing.Point(12, 77)
        SystemUserIDLabel.Name = "SystemUserIDLabel"
        SystemUserIDLabel.Size = New System.Drawing.Size(72, 13)
        SystemUserIDLabel.TabIndex = 6
        SystemUserIDLabel.Text = "Member ID:"
        SystemUserIDLabel.Visible = False
        '
        'GenderLabel
        '
        GenderLabel.AutoSize = True
        GenderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GenderLabel.Location = New System.Drawing.Point(272, 48)
        GenderLabel.Name = "GenderLabel"
        GenderLabel.Size = New System.Drawing.Size(45, 13)
        GenderLabel.TabIndex = 8
        GenderLabel.Text = "Gender:"
        '
        'AuxiliaryIDLabel
        '
        AuxiliaryIDLabel.AutoSize = True
        AuxiliaryIDLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        AuxiliaryIDLabel.Location = New System.Drawing.Point(509, 48)
        AuxiliaryIDLabel.Name = "AuxiliaryIDLabel"
        AuxiliaryIDLabel.Size = New System.Drawing.Size(46, 13)
        AuxiliaryIDLabel.TabIndex = 2
        AuxiliaryIDLabel.Text = "User ID:"
        '
        'DOBLabel1
        '
        DOBLabel1.AutoSize = True
        DOBLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DOBLabel1.Location = New System.Drawing.Point(12, 48)
        DOBLabel1.Name = "DOBLabel1"
        DOBLabel1.Size = New System.Drawing.Size(69, 13)
        DOBLabel1.TabIndex = 16
        DOBLabel1.Text = "Date of Birth:"
        DOBLabel1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpMemberSearch
        '
        Me.grpMemberSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMemberSearch.Controls.Add(Me.btnDelete)
        Me.grpMemberSearch.Controls.Add(Me.btnNewRespondent)
        Me.grpMemberSearch.Controls.Add(Me.gvMemberList)
        Me.grpMemberSearch.Controls.Add(Me.SystemUserIDTextBox)
        Me.grpMemberSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMemberSearch.Location = New System.Drawing.Point(14, 131)
        Me.grpMemberSearch.Name = "grpMemberSearch"
        Me.grpMemberSearch.Size = New System.Drawing.Size(861, 295)
        Me.grpMemberSearch.TabIndex = 2
        Me.grpMemberSearch.TabStop = False
        Me.grpMemberSearch.Text = "Respondents"
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(106, 15)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(87, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnNewRespondent
        '
        Me.btnNewRespondent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewRespondent.Location = New System.Drawing.Point(12, 15)
        Me.btnNewRespondent.Name = "btnNewRespondent"
        Me.btnNewRespondent.Size = New System.Drawing.Size(87, 23)
        Me.btnNewRespondent.TabIndex = 1
        Me.btnNewRespondent.Text = "New"
        Me.btnNewRespondent.UseVisualStyleBackColor = True
        '
        'gvMemberList
        '
        Me.gvMemberList.AllowUserToAddRows = False
        Me.gvMemberList.AllowUserToDeleteRows = False
        Me.gvMemberList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gvMemberList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.gvMemberList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gvMemberList.AutoGenerateColumns = False
        Me.gvMemberList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SystemUserID, Me.UserID, Me.DOB, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10})
        Me.gvMemberList.DataSource = Me.MemberBindingSource
        Me.gvMemberList.Location = New System.Drawing.Point(12, 43)
        Me.gvMemberList.Name = "gvMemberList"
        Me.gvMemberList.ReadOnly = True
        Me.gvMemberList.RowHeadersWidth = 40
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gvMemberList.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.gvMemberList.Size = New System.Drawing.Size(824, 238)
        Me.gvMemberList.TabIndex = 3
        '
        'SystemUserID
        '
        Me.SystemUserID.DataPropertyName = "SystemUserID"
        Me.SystemUserID.HeaderText = "SystemUserID"
        Me.SystemUserID.Name = "SystemUserID"
        Me.SystemUserID.ReadOnly = True
        Me.SystemUserID.Visible = False
        '
        'UserID
        '
        Me.UserID.DataPropertyName = "UserID"
        Me.UserID.HeaderText = "UserID"
        Me.UserID.Name = "UserID"
        Me.UserID.ReadOnly = True
        Me.UserID.ToolTipText = "Unique Identifier for the Respondent"
        '
        'DOB
        '
        Me.DOB.DataPropertyName = "DateOfBirth"
        Me.DOB.HeaderText = "DateOfBirth"
        Me.DOB.Name = "DOB"
        Me.DOB.ReadOnly = True
        Me.DOB.ToolTipText = "Date Of Birth"
        Me.DOB.Width = 95
        '
        'SystemUserIDTextBox
        '
        Me.SystemUserIDTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SystemUserIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "SystemUserID", True))
        Me.SystemUserIDTextBox.Location = New System.Drawing.Point(17, 247)
        Me.SystemUserIDTextBox.Name = "SystemUserIDTextBox"
        Me.SystemUserIDTextBox.Size = New System.Drawing.Size(284, 20)
        Me.SystemUserIDTextBox.TabIndex = 20
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(763, 559)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(106, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpRespondentInfo
        '
        Me.grpRespondentInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRespondentInfo.Controls.Add(Me.btnSave)
        Me.grpRespondentInfo.Controls.Add(Me.btnCancel)
        Me.grpRespondentInfo.Controls.Add(DOBLabel1)
        Me.grpRespondentInfo.Controls.Add(SystemUserIDLabel)
        Me.grpRespondentInfo.Controls.Add(Me.dtDOB)
        Me.grpRespondentInfo.Controls.Add(Me.cmbGender)
        Me.grpRespondentInfo.Controls.Add(AuxiliaryIDLabel)
        Me.grpRespondentInfo.Controls.Add(Me.UserIDTextBox)
        Me.grpRespondentInfo.Controls.Add(GenderLabel)
        Me.grpRespondentInfo.Controls.Add(LastNameLabel)
        Me.grpRespondentInfo.Controls.Add(Me.LastNameTextBox)
        Me.grpRespondentInfo.Controls.Add(MiddleNameLabel)
        Me.grpRespondentInfo.Controls.Add(Me.MiddleNameTextBox)
        Me.grpRespondentInfo.Controls.Add(FirstNameLabel)
        Me.grpRespondentInfo.Controls.Add(Me.FirstNameTextBox)
        Me.grpRespondentInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRespondentInfo.Location = New System.Drawing.Point(14, 432)
        Me.grpRespondentInfo.Name = "grpRespondentInfo"
        Me.grpRespondentInfo.Size = New System.Drawing.Size(861, 125)
        Me.grpRespondentInfo.TabIndex = 3
        Me.grpRespondentInfo.TabStop = False
        Me.grpRespondentInfo.Text = "Respondent Information"
        Me.grpRespondentInfo.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(7, 96)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(106, 23)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(120, 96)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dtDOB
        '
        Me.dtDOB.Culture = New System.Globalization.CultureInfo("")
        Me.dtDOB.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "DOB", True))
        Me.dtDOB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtDOB.Location = New System.Drawing.Point(87, 45)
        Me.dtDOB.Name = "dtDOB"
        Me.dtDOB.Size = New System.Drawing.Size(143, 20)
        Me.dtDOB.TabIndex = 4
        Me.dtDOB.ValidatingType = GetType(Date)
        '
        'cmbGender
        '
        Me.cmbGender.AutoCompleteCustomSource.AddRange(New String() {"Female", "Male", "Unknown"})
        Me.cmbGender.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbGender.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbGender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGender.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbGender.Items.AddRange(New Object() {"Male", "Female"})
        Me.cmbGender.Location = New System.Drawing.Point(331, 45)
        Me.cmbGender.Name = "cmbGender"
        Me.cmbGender.Size = New System.Drawing.Size(143, 21)
        Me.cmbGender.TabIndex = 5
        '
        'UserIDTextBox
        '
        Me.UserIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "UserID", True))
        Me.UserIDTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserIDTextBox.Location = New System.Drawing.Point(566, 45)
        Me.UserIDTextBox.MaxLength = 100
        Me.UserIDTextBox.Name = "UserIDTextBox"
        Me.UserIDTextBox.Size = New System.Drawing.Size(143, 20)
        Me.UserIDTextBox.TabIndex = 6
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "LastName", True))
        Me.LastNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastNameTextBox.Location = New System.Drawing.Point(566, 19)
        Me.LastNameTextBox.MaxLength = 100
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.Size = New System.Drawing.Size(143, 20)
        Me.LastNameTextBox.TabIndex = 3
        '
        'MiddleNameTextBox
        '
        Me.MiddleNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "MiddleName", True))
        Me.MiddleNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MiddleNameTextBox.Location = New System.Drawing.Point(331, 19)
        Me.MiddleNameTextBox.MaxLength = 100
        Me.MiddleNameTextBox.Name = "MiddleNameTextBox"
        Me.MiddleNameTextBox.Size = New System.Drawing.Size(143, 20)
        Me.MiddleNameTextBox.TabIndex = 2
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MemberBindingSource, "FirstName", True))
        Me.FirstNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstNameTextBox.Location = New System.Drawing.Point(87, 19)
        Me.FirstNameTextBox.MaxLength = 100
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.Size = New System.Drawing.Size(143, 20)
        Me.FirstNameTextBox.TabIndex = 1
        '
        'grpRespondentSearchForm
        '
        Me.grpRespondentSearchForm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRespondentSearchForm.Controls.Add(Me.Label5)
        Me.grpRespondentSearchForm.Controls.Add(Me.Label4)
        Me.grpRespondentSearchForm.Controls.Add(Me.Label3)
        Me.grpRespondentSearchForm.Controls.Add(Me.Label2)
        Me.grpRespondentSearchForm.Controls.Add(Me.Label1)
        Me.grpRespondentSearchForm.Controls.Add(Me.txtSearchDOB)
        Me.grpRespondentSearchForm.Controls.Add(Me.txtSearchSurveyRecordID)
        Me.grpRespondentSearchForm.Controls.Add(Me.txtSearchUserID)
        Me.grpRespondentSearchForm.Controls.Add(Me.txtSearchFirstName)
        Me.grpRespondentSearchForm.Controls.Add(Me.txtSearchLastName)
        Me.grpRespondentSearchForm.Controls.Add(Me.btnRespondentSearch)
        Me.grpRespondentSearchForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRespondentSearchForm.Location = New System.Drawing.Point(14, 12)
        Me.grpRespondentSearchForm.Name = "grpRespondentSearchForm"
        Me.grpRespondentSearchForm.Size = New System.Drawing.Size(861, 113)
        Me.grpRespondentSearchForm.TabIndex = 1
        Me.grpRespondentSearchForm.TabStop = False
        Me.grpRespondentSearchForm.Text = "Respondent Search"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(496, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Record ID:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(279, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "User ID:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Date Of Birth:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "First Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(264, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Last Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSearchDOB
        '
        Me.txtSearchDOB.Culture = New System.Globalization.CultureInfo("")
        Me.txtSearchDOB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchDOB.Location = New System.Drawing.Point(87, 48)
        Me.txtSearchDOB.Name = "txtSearchDOB"
        Me.txtSearchDOB.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchDOB.TabIndex = 4
        '
        'txtSearchSurveyRecordID
        '
        Me.txtSearchSurveyRecordID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchSurveyRecordID.Location = New System.Drawing.Point(561, 19)
        Me.txtSearchSurveyRecordID.Name = "txtSearchSurveyRecordID"
        Me.txtSearchSurveyRecordID.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchSurveyRecordID.TabIndex = 3
        '
        'txtSearchUserID
        '
        Me.txtSearchUserID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchUserID.Location = New System.Drawing.Point(331, 48)
        Me.txtSearchUserID.Name = "txtSearchUserID"
        Me.txtSearchUserID.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchUserID.TabIndex = 5
        '
        'txtSearchFirstName
        '
        Me.txtSearchFirstName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchFirstName.Location = New System.Drawing.Point(87, 22)
        Me.txtSearchFirstName.Name = "txtSearchFirstName"
        Me.txtSearchFirstName.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchFirstName.TabIndex = 1
        '
        'txtSearchLastName
        '
        Me.txtSearchLastName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchLastName.Location = New System.Drawing.Point(331, 19)
        Me.txtSearchLastName.Name = "txtSearchLastName"
        Me.txtSearchLastName.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchLastName.TabIndex = 2
        '
        'btnRespondentSearch
        '
        Me.btnRespondentSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnRespondentSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRespondentSearch.Location = New System.Drawing.Point(12, 78)
        Me.btnRespondentSearch.Name = "btnRespondentSearch"
        Me.btnRespondentSearch.Size = New System.Drawing.Size(106, 23)
        Me.btnRespondentSearch.TabIndex = 6
        Me.btnRespondentSearch.Text = "Search"
        Me.btnRespondentSearch.UseVisualStyleBackColor = True
        '
        'MemberBindingSource
        '
        Me.MemberBindingSource.DataSource = GetType(SFScoringSoftwareV5.Member)
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "FirstName"
        Me.DataGridViewTextBoxColumn13.HeaderText = "FirstName"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.ToolTipText = "First Name of the Respondent"
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.DataPropertyName = "MiddleName"
        Me.DataGridViewTextBoxColumn15.HeaderText = "MiddleName"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.ToolTipText = "Middle Name of the Respondent"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "LastName"
        Me.DataGridViewTextBoxColumn7.HeaderText = "LastName"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.ToolTipText = "Last Name of the Respondent"
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.DataPropertyName = "Gender"
        Me.DataGridViewTextBoxColumn11.HeaderText = "Gender"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "LastUpdated"
        Me.DataGridViewTextBoxColumn9.HeaderText = "LastUpdatedDate"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.ToolTipText = "Date the Respondent Information was last updated"
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "CreateDate"
        Me.DataGridViewTextBoxColumn10.HeaderText = "CreatedDate"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.ToolTipText = "Date the Respondent Information was created"
        '
        'frmRespondents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(875, 583)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpRespondentSearchForm)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpRespondentInfo)
        Me.Controls.Add(Me.grpMemberSearch)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "frmRespondents"
        Me.ShowIcon = False
        Me.Text = "Respondents"
        Me.grpMemberSearch.ResumeLayout(False)
        Me.grpMemberSearch.PerformLayout()
        CType(Me.gvMemberList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRespondentInfo.ResumeLayout(False)
        Me.grpRespondentInfo.PerformLayout()
        Me.grpRespondentSearchForm.ResumeLayout(False)
        Me.grpRespondentSearchForm.PerformLayout()
        CType(Me.MemberBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMemberSearch As System.Windows.Forms.GroupBox
    Friend WithEvents MemberBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents grpRespondentInfo As System.Windows.Forms.GroupBox
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MiddleNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents cmbGender As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dtDOB As System.Windows.Forms.MaskedTextBox
    Friend WithEvents gvMemberList As System.Windows.Forms.DataGridView
    Friend WithEvents grpRespondentSearchForm As System.Windows.Forms.GroupBox
    Friend WithEvents btnRespondentSearch As System.Windows.Forms.Button
    Friend WithEvents btnNewRespondent As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SystemUserIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SystemUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DOB As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtSearchDOB As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtSearchSurveyRecordID As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchLastName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
