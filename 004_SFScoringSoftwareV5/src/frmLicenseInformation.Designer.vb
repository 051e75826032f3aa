<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseInformation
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenseInformation))
        Me.dgDataGrid = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnCloseInfo = New System.Windows.Forms.Button
        Me.Product = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Credits = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MDE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.UtilityIndex = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RCI = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DQEReport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Installed = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgDataGrid
        '
        Me.dgDataGrid.AllowUserToAddRows = False
        Me.dgDataGrid.AllowUserToDeleteRows = False
        Me.dgDataGrid.AllowUserToResizeColumns = False
        Me.dgDataGrid.AllowUserToResizeRows = False
        Me.dgDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgDataGrid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgDataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgDataGrid.CausesValidation = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.InactiveCaption
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.Desktop
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgDataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDataGrid.ColumnHeadersVisible = False
        Me.dgDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Product, Me.Credits, Me.MDE, Me.UtilityIndex, Me.RCI, Me.DQEReport, Me.Installed})
        Me.dgDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgDataGrid.Location = New System.Drawing.Point(8, 24)
        Me.dgDataGrid.MultiSelect = False
        Me.dgDataGrid.Name = "dgDataGrid"
        Me.dgDataGrid.ReadOnly = True
        Me.dgDataGrid.RowHeadersVisible = False
        Me.dgDataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgDataGrid.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgDataGrid.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        Me.dgDataGrid.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgDataGrid.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgDataGrid.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        Me.dgDataGrid.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.dgDataGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgDataGrid.ShowCellErrors = False
        Me.dgDataGrid.ShowCellToolTips = False
        Me.dgDataGrid.ShowEditingIcon = False
        Me.dgDataGrid.ShowRowErrors = False
        Me.dgDataGrid.Size = New System.Drawing.Size(862, 391)
        Me.dgDataGrid.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Licensed Products"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnCloseInfo
        '
        Me.btnCloseInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseInfo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCloseInfo.Location = New System.Drawing.Point(758, 421)
        Me.btnCloseInfo.Name = "btnCloseInfo"
        Me.btnCloseInfo.Size = New System.Drawing.Size(112, 23)
        Me.btnCloseInfo.TabIndex = 11
        Me.btnCloseInfo.Text = "Close"
        Me.btnCloseInfo.UseVisualStyleBackColor = True
        '
        'Product
        '
        Me.Product.Frozen = True
        Me.Product.HeaderText = "Product"
        Me.Product.Name = "Product"
        Me.Product.ReadOnly = True
        Me.Product.Width = 270
        '
        'Credits
        '
        Me.Credits.Frozen = True
        Me.Credits.HeaderText = "# Credits"
        Me.Credits.Name = "Credits"
        Me.Credits.ReadOnly = True
        Me.Credits.Width = 90
        '
        'MDE
        '
        Me.MDE.Frozen = True
        Me.MDE.HeaderText = "MDE"
        Me.MDE.Name = "MDE"
        Me.MDE.ReadOnly = True
        Me.MDE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MDE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MDE.Width = 65
        '
        'UtilityIndex
        '
        Me.UtilityIndex.Frozen = True
        Me.UtilityIndex.HeaderText = "Utility Index"
        Me.UtilityIndex.Name = "UtilityIndex"
        Me.UtilityIndex.ReadOnly = True
        Me.UtilityIndex.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UtilityIndex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'RCI
        '
        Me.RCI.Frozen = True
        Me.RCI.HeaderText = "RCI"
        Me.RCI.Name = "RCI"
        Me.RCI.ReadOnly = True
        Me.RCI.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RCI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RCI.Width = 65
        '
        'DQEReport
        '
        Me.DQEReport.HeaderText = "DQE, MDE Report"
        Me.DQEReport.Name = "DQEReport"
        Me.DQEReport.ReadOnly = True
        Me.DQEReport.Width = 135
        '
        'Installed
        '
        Me.Installed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Installed.HeaderText = "Installed"
        Me.Installed.Name = "Installed"
        Me.Installed.ReadOnly = True
        '
        'frmLicenseInformation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(882, 459)
        Me.Controls.Add(Me.btnCloseInfo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgDataGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(898, 497)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(898, 497)
        Me.Name = "frmLicenseInformation"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Information"
        CType(Me.dgDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnCloseInfo As System.Windows.Forms.Button
    Friend WithEvents Product As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Credits As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MDE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UtilityIndex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RCI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DQEReport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Installed As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
