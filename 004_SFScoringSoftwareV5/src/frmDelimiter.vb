' Dialog that asks how an input file is delimited, stores the answer as a numeric code in the
' shared modMain.iFileFormat, then closes. Callers read that field after the form closes. Cancel
' and the close box leave it as it was.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class frmDelimiter
	Inherits System.Windows.Forms.Form
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		' With no option chosen, the dialog stays open and iFileFormat is left unchanged.
		If rdoComma.Checked = False And rdoNotSure.Checked = False And rdoSpace.Checked = False And rdoTab.Checked = False Then
			MsgBox("Please choose the file delimiter.  " & "If you are unsure how the file is delimited, select ""I am not sure"" and the application will attempt to determine it for you.", MsgBoxStyle.OkOnly, "Please Select file Delimiter")
			Exit Sub
			
		End If
		
		' Codes are comma 1, tab 2, space 3 and not sure 4, so tab and space are not numbered in
		' on-screen order.
		If rdoComma.Checked = True Then
			modMain.iFileFormat = 1
		End If
		
		If rdoSpace.Checked = True Then
			modMain.iFileFormat = 3
		End If
		
		If rdoTab.Checked = True Then
			modMain.iFileFormat = 2
		End If
		
		If rdoNotSure.Checked = True Then
			modMain.iFileFormat = 4
		End If
		Me.Close()
	End Sub
	
	Private Sub frmDelimiter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                Try
                    ' Any error from the help viewer is shown as a message rather than raised.
                    System.Windows.Forms.Help.ShowHelp(Me, modMain.sHelpPath)
                Catch Exp As Exception
                    MsgBox("Unable to display Help at this time.", MsgBoxStyle.OkOnly, "Error Displaying Help")
                End Try
        End Select
	End Sub
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
		
	End Sub
End Class
