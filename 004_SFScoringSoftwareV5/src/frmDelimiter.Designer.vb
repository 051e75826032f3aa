Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class frmDelimiter
	Inherits System.Windows.Forms.Form
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents grpText As System.Windows.Forms.GroupBox
	Friend WithEvents rdoComma As System.Windows.Forms.RadioButton
	Friend WithEvents rdoTab As System.Windows.Forms.RadioButton
	Friend WithEvents rdoSpace As System.Windows.Forms.RadioButton
	Friend WithEvents rdoNotSure As System.Windows.Forms.RadioButton
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpText = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.rdoNotSure = New System.Windows.Forms.RadioButton
        Me.rdoSpace = New System.Windows.Forms.RadioButton
        Me.rdoTab = New System.Windows.Forms.RadioButton
        Me.rdoComma = New System.Windows.Forms.RadioButton
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpText.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpText
        '
        Me.grpText.Controls.Add(Me.cmdCancel)
        Me.grpText.Controls.Add(Me.cmdOK)
        Me.grpText.Controls.Add(Me.rdoNotSure)
        Me.grpText.Controls.Add(Me.rdoSpace)
        Me.grpText.Controls.Add(Me.rdoTab)
        Me.grpText.Controls.Add(Me.rdoComma)
        Me.grpText.Location = New System.Drawing.Point(8, 8)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(312, 168)
        Me.grpText.TabIndex = 0
        Me.grpText.TabStop = False
        Me.grpText.Text = "This file is..."
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(194, 139)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(16, 139)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'rdoNotSure
        '
        Me.HelpProvider1.SetHelpKeyword(Me.rdoNotSure, "/html/datafile.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.rdoNotSure, System.Windows.Forms.HelpNavigator.Topic)
        Me.rdoNotSure.Location = New System.Drawing.Point(16, 96)
        Me.rdoNotSure.Name = "rdoNotSure"
        Me.HelpProvider1.SetShowHelp(Me.rdoNotSure, True)
        Me.rdoNotSure.Size = New System.Drawing.Size(272, 24)
        Me.rdoNotSure.TabIndex = 4
        Me.rdoNotSure.Text = "I am not sure"
        '
        'rdoSpace
        '
        Me.HelpProvider1.SetHelpKeyword(Me.rdoSpace, "/html/datafile.htm#space")
        Me.HelpProvider1.SetHelpNavigator(Me.rdoSpace, System.Windows.Forms.HelpNavigator.Topic)
        Me.rdoSpace.Location = New System.Drawing.Point(16, 72)
        Me.rdoSpace.Name = "rdoSpace"
        Me.HelpProvider1.SetShowHelp(Me.rdoSpace, True)
        Me.rdoSpace.Size = New System.Drawing.Size(280, 24)
        Me.rdoSpace.TabIndex = 3
        Me.rdoSpace.Text = "Space delimited (.txt, .prn)"
        '
        'rdoTab
        '
        Me.HelpProvider1.SetHelpKeyword(Me.rdoTab, "/html/datafile.htm#tab")
        Me.HelpProvider1.SetHelpNavigator(Me.rdoTab, System.Windows.Forms.HelpNavigator.Topic)
        Me.rdoTab.Location = New System.Drawing.Point(16, 48)
        Me.rdoTab.Name = "rdoTab"
        Me.HelpProvider1.SetShowHelp(Me.rdoTab, True)
        Me.rdoTab.Size = New System.Drawing.Size(280, 24)
        Me.rdoTab.TabIndex = 2
        Me.rdoTab.Text = "Tab delimited (.txt, .tab)"
        '
        'rdoComma
        '
        Me.rdoComma.Checked = True
        Me.HelpProvider1.SetHelpKeyword(Me.rdoComma, "comma delimeted")
        Me.HelpProvider1.SetHelpNavigator(Me.rdoComma, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.rdoComma.Location = New System.Drawing.Point(16, 24)
        Me.rdoComma.Name = "rdoComma"
        Me.HelpProvider1.SetShowHelp(Me.rdoComma, True)
        Me.rdoComma.Size = New System.Drawing.Size(280, 24)
        Me.rdoComma.TabIndex = 1
        Me.rdoComma.TabStop = True
        Me.rdoComma.Text = "Comma delimited (.csv, .txt)"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = modMain.sHelpPath
        '
        'frmDelimiter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(327, 182)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDelimiter"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.Text = "Select Text Delimeter"
        Me.grpText.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
