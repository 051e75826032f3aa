<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRespondentReportWebBrowser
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
        Me.oMemberSurveyReport_Browser = New System.Windows.Forms.WebBrowser
        Me.gbReportTitle = New System.Windows.Forms.GroupBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.gbReportTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'oMemberSurveyReport_Browser
        '
        Me.oMemberSurveyReport_Browser.AllowWebBrowserDrop = False
        Me.oMemberSurveyReport_Browser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oMemberSurveyReport_Browser.Location = New System.Drawing.Point(6, 19)
        Me.oMemberSurveyReport_Browser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.oMemberSurveyReport_Browser.Name = "oMemberSurveyReport_Browser"
        Me.oMemberSurveyReport_Browser.Size = New System.Drawing.Size(760, 357)
        Me.oMemberSurveyReport_Browser.TabIndex = 1
        '
        'gbReportTitle
        '
        Me.gbReportTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbReportTitle.Controls.Add(Me.btnClose)
        Me.gbReportTitle.Controls.Add(Me.oMemberSurveyReport_Browser)
        Me.gbReportTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbReportTitle.Location = New System.Drawing.Point(12, 12)
        Me.gbReportTitle.Name = "gbReportTitle"
        Me.gbReportTitle.Size = New System.Drawing.Size(772, 411)
        Me.gbReportTitle.TabIndex = 14
        Me.gbReportTitle.TabStop = False
        Me.gbReportTitle.Text = "Report"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(652, 382)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(111, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmRespondentReportWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 424)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbReportTitle)
        Me.KeyPreview = True
        Me.Name = "frmRespondentReportWebBrowser"
        Me.ShowIcon = False
        Me.Text = "frmMemberSurveyReport"
        Me.gbReportTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents oMemberSurveyReport_Browser As System.Windows.Forms.WebBrowser
    Friend WithEvents gbReportTitle As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
