<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAggReport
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
        Me.txtReportTitle = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboReportType = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblDateRange = New System.Windows.Forms.Label
        Me.txtTimepoint = New System.Windows.Forms.Label
        Me.cboTimepoint = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.pnlTimepoint = New System.Windows.Forms.Panel
        Me.pnlConditionBenchmarks = New System.Windows.Forms.Panel
        Me.pnlReportTitle = New System.Windows.Forms.Panel
        Me.pnlDateRange = New System.Windows.Forms.Panel
        Me.pnlStartDate = New System.Windows.Forms.Panel
        Me.pnlEndDate = New System.Windows.Forms.Panel
        Me.pnlComments = New System.Windows.Forms.Panel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.pnlReportType = New System.Windows.Forms.Panel
        Me.cboBenchmarks = New System.Windows.Forms.ComboBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlTimepoint.SuspendLayout()
        Me.pnlConditionBenchmarks.SuspendLayout()
        Me.pnlReportTitle.SuspendLayout()
        Me.pnlDateRange.SuspendLayout()
        Me.pnlStartDate.SuspendLayout()
        Me.pnlEndDate.SuspendLayout()
        Me.pnlComments.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlReportType.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Report Title:"
        '
        'txtReportTitle
        '
        Me.txtReportTitle.Location = New System.Drawing.Point(93, 9)
        Me.txtReportTitle.MaxLength = 200
        Me.txtReportTitle.Name = "txtReportTitle"
        Me.txtReportTitle.Size = New System.Drawing.Size(423, 20)
        Me.txtReportTitle.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Report Type:"
        '
        'cboReportType
        '
        Me.cboReportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReportType.FormattingEnabled = True
        Me.cboReportType.Location = New System.Drawing.Point(94, 7)
        Me.cboReportType.Name = "cboReportType"
        Me.cboReportType.Size = New System.Drawing.Size(200, 21)
        Me.cboReportType.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(19, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Start Date:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(24, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "End Date:"
        '
        'dtStartDate
        '
        Me.dtStartDate.Location = New System.Drawing.Point(93, 8)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtStartDate.TabIndex = 3
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(93, 8)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(200, 20)
        Me.dtEndDate.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(17, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Comments:"
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(94, 6)
        Me.txtComments.MaxLength = 500
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(420, 71)
        Me.txtComments.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Location = New System.Drawing.Point(212, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnOK.Location = New System.Drawing.Point(94, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Generate Report"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Survey Data Date Range:"
        '
        'lblDateRange
        '
        Me.lblDateRange.AutoSize = True
        Me.lblDateRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateRange.Location = New System.Drawing.Point(168, 14)
        Me.lblDateRange.Name = "lblDateRange"
        Me.lblDateRange.Size = New System.Drawing.Size(84, 13)
        Me.lblDateRange.TabIndex = 11
        Me.lblDateRange.Text = "lblDateRange"
        '
        'txtTimepoint
        '
        Me.txtTimepoint.AutoSize = True
        Me.txtTimepoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTimepoint.Location = New System.Drawing.Point(9, 10)
        Me.txtTimepoint.Name = "txtTimepoint"
        Me.txtTimepoint.Size = New System.Drawing.Size(66, 13)
        Me.txtTimepoint.TabIndex = 12
        Me.txtTimepoint.Text = "Timepoint:"
        '
        'cboTimepoint
        '
        Me.cboTimepoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimepoint.FormattingEnabled = True
        Me.cboTimepoint.Location = New System.Drawing.Point(93, 7)
        Me.cboTimepoint.Name = "cboTimepoint"
        Me.cboTimepoint.Size = New System.Drawing.Size(200, 21)
        Me.cboTimepoint.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 26)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Condition" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Benchmarks:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlTimepoint, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlConditionBenchmarks, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlReportTitle, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlDateRange, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlStartDate, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlEndDate, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlComments, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlButtons, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlReportType, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(529, 439)
        Me.TableLayoutPanel1.TabIndex = 17
        '
        'pnlTimepoint
        '
        Me.pnlTimepoint.Controls.Add(Me.txtTimepoint)
        Me.pnlTimepoint.Controls.Add(Me.cboTimepoint)
        Me.pnlTimepoint.Location = New System.Drawing.Point(3, 44)
        Me.pnlTimepoint.Name = "pnlTimepoint"
        Me.pnlTimepoint.Size = New System.Drawing.Size(523, 35)
        Me.pnlTimepoint.TabIndex = 1
        '
        'pnlConditionBenchmarks
        '
        Me.pnlConditionBenchmarks.Controls.Add(Me.cboBenchmarks)
        Me.pnlConditionBenchmarks.Controls.Add(Me.Label7)
        Me.pnlConditionBenchmarks.Location = New System.Drawing.Point(3, 85)
        Me.pnlConditionBenchmarks.Name = "pnlConditionBenchmarks"
        Me.pnlConditionBenchmarks.Size = New System.Drawing.Size(523, 45)
        Me.pnlConditionBenchmarks.TabIndex = 2
        Me.pnlConditionBenchmarks.Visible = False
        '
        'pnlReportTitle
        '
        Me.pnlReportTitle.Controls.Add(Me.txtReportTitle)
        Me.pnlReportTitle.Controls.Add(Me.Label1)
        Me.pnlReportTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReportTitle.Location = New System.Drawing.Point(3, 136)
        Me.pnlReportTitle.Name = "pnlReportTitle"
        Me.pnlReportTitle.Size = New System.Drawing.Size(523, 35)
        Me.pnlReportTitle.TabIndex = 3
        '
        'pnlDateRange
        '
        Me.pnlDateRange.Controls.Add(Me.Label6)
        Me.pnlDateRange.Controls.Add(Me.lblDateRange)
        Me.pnlDateRange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDateRange.Location = New System.Drawing.Point(3, 177)
        Me.pnlDateRange.Name = "pnlDateRange"
        Me.pnlDateRange.Size = New System.Drawing.Size(523, 35)
        Me.pnlDateRange.TabIndex = 4
        '
        'pnlStartDate
        '
        Me.pnlStartDate.Controls.Add(Me.dtStartDate)
        Me.pnlStartDate.Controls.Add(Me.Label3)
        Me.pnlStartDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStartDate.Location = New System.Drawing.Point(3, 218)
        Me.pnlStartDate.Name = "pnlStartDate"
        Me.pnlStartDate.Size = New System.Drawing.Size(523, 35)
        Me.pnlStartDate.TabIndex = 5
        '
        'pnlEndDate
        '
        Me.pnlEndDate.Controls.Add(Me.dtEndDate)
        Me.pnlEndDate.Controls.Add(Me.Label4)
        Me.pnlEndDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEndDate.Location = New System.Drawing.Point(3, 259)
        Me.pnlEndDate.Name = "pnlEndDate"
        Me.pnlEndDate.Size = New System.Drawing.Size(523, 35)
        Me.pnlEndDate.TabIndex = 6
        '
        'pnlComments
        '
        Me.pnlComments.Controls.Add(Me.txtComments)
        Me.pnlComments.Controls.Add(Me.Label5)
        Me.pnlComments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlComments.Location = New System.Drawing.Point(3, 300)
        Me.pnlComments.Name = "pnlComments"
        Me.pnlComments.Size = New System.Drawing.Size(523, 90)
        Me.pnlComments.TabIndex = 7
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlButtons.Location = New System.Drawing.Point(3, 396)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(523, 40)
        Me.pnlButtons.TabIndex = 8
        '
        'pnlReportType
        '
        Me.pnlReportType.Controls.Add(Me.Label2)
        Me.pnlReportType.Controls.Add(Me.cboReportType)
        Me.pnlReportType.Location = New System.Drawing.Point(3, 3)
        Me.pnlReportType.Name = "pnlReportType"
        Me.pnlReportType.Size = New System.Drawing.Size(523, 35)
        Me.pnlReportType.TabIndex = 0
        '
        'cboBenchmarks
        '
        Me.cboBenchmarks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBenchmarks.FormattingEnabled = True
        Me.cboBenchmarks.Location = New System.Drawing.Point(94, 11)
        Me.cboBenchmarks.Name = "cboBenchmarks"
        Me.cboBenchmarks.Size = New System.Drawing.Size(200, 21)
        Me.cboBenchmarks.TabIndex = 14
        '
        'frmAggReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(533, 449)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.KeyPreview = True
        Me.Name = "frmAggReport"
        Me.ShowIcon = False
        Me.Text = "Aggregrate Report - Selection Critiera"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlTimepoint.ResumeLayout(False)
        Me.pnlTimepoint.PerformLayout()
        Me.pnlConditionBenchmarks.ResumeLayout(False)
        Me.pnlConditionBenchmarks.PerformLayout()
        Me.pnlReportTitle.ResumeLayout(False)
        Me.pnlReportTitle.PerformLayout()
        Me.pnlDateRange.ResumeLayout(False)
        Me.pnlDateRange.PerformLayout()
        Me.pnlStartDate.ResumeLayout(False)
        Me.pnlStartDate.PerformLayout()
        Me.pnlEndDate.ResumeLayout(False)
        Me.pnlEndDate.PerformLayout()
        Me.pnlComments.ResumeLayout(False)
        Me.pnlComments.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlReportType.ResumeLayout(False)
        Me.pnlReportType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtReportTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboReportType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblDateRange As System.Windows.Forms.Label
    Friend WithEvents txtTimepoint As System.Windows.Forms.Label
    Friend WithEvents cboTimepoint As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlReportType As System.Windows.Forms.Panel
    Friend WithEvents pnlTimepoint As System.Windows.Forms.Panel
    Friend WithEvents pnlConditionBenchmarks As System.Windows.Forms.Panel
    Friend WithEvents pnlReportTitle As System.Windows.Forms.Panel
    Friend WithEvents pnlDateRange As System.Windows.Forms.Panel
    Friend WithEvents pnlStartDate As System.Windows.Forms.Panel
    Friend WithEvents pnlEndDate As System.Windows.Forms.Panel
    Friend WithEvents pnlComments As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cboBenchmarks As System.Windows.Forms.ComboBox

End Class
