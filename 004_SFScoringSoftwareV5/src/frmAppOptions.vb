' Lets the user view and change the application's default settings: the list of missing-data
' masks, silent mode, input validation, the default mask, and the survey form page format and
' action. On load, the controls are filled from shared variables declared outside this form. Apply
' and OK write each control's value to the Default Settings registry key under LocalMachine
' through SetRegistryKey, then call LoadAppDefaults, so saving always comes before reloading.
' Cancel closes the form without saving. Each read and write has its own Try block, so one failing
' setting does not stop the others.
Option Compare Text
Option Explicit On

Public Class frmAppOptions

    Private Sub frmAppOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sTmp As String
        If Not sMissingDataMasks Is Nothing Then
            If sMissingDataMasks.Length > 0 Then
                Try
                    ListBox1.Items.Clear()
                    ListBox1.BeginUpdate()
                    For Each sTmp In sMissingDataMasks
                        ' Inserting at Items.Count appends each mask, so the list keeps the
                        ' array's order.
                        ListBox1.Items.Insert(ListBox1.Items.Count, sTmp)
                    Next sTmp
                    ListBox1.EndUpdate()
                Catch ex As Exception

                End Try
            End If
        End If
        Try
            chkSilentMode.Checked = bSilentMode
        Catch ex As Exception
            ' If reading the shared value fails, silent mode falls back to on, while validation
            ' below falls back to off.
            chkSilentMode.Checked = True
        End Try
        Try
            chkValidation.Checked = bValidateInput
        Catch ex As Exception
            chkValidation.Checked = False
        End Try
        Try
            txtDefaultMissingDataMask.Text = sDefaultMissingDataMask
        Catch ex As Exception

        End Try
        Try
            ' Stored formats are 1-based and combo indexes are 0-based, so a stored "2" selects
            ' the second entry. A non-numeric value makes CInt throw, which leaves the selection
            ' unchanged.
            cboSurveyFormPageFormat.SelectedIndex = CInt(sDefaultSurveyFormPageFormat) - 1
        Catch ex As Exception

        End Try
        Try
            cboSurveyAction.SelectedIndex = CInt(sDefaultSurveyFormAction) - 1
        Catch ex As Exception

        End Try


    End Sub


    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        ' This only enables Remove once an item is selected; nothing in this form disables it
        ' again.
        If ListBox1.SelectedIndex <> -1 Then
            cmdRemove.Enabled = True
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        If ListBox1.Items.Count > 0 Then
            Try
                ' With no selection, SelectedIndex is -1 and RemoveAt throws, which is swallowed.
                ' After a removal the selection moves to the first item; if the list is now empty,
                ' setting index 0 throws and is also swallowed.
                ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
                ListBox1.SelectedIndex = 0
            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If txtMaskToAdd.Text <> String.Empty Then
            ' A mask that is already in the list is ignored without a message.
            If ListBox1.Items.IndexOf(txtMaskToAdd.Text) = -1 Then
                ' Commas are rejected because SaveDefaults stores the whole list as one
                ' comma-joined string.
                If txtMaskToAdd.Text.IndexOf(",") >= 0 Then
                    MsgBox("You may not use a comma within a Missing Data Mark.  Please enter an alternate value.", MsgBoxStyle.Information, "Invalid Value Entered")
                    With txtMaskToAdd
                        .Text = String.Empty
                        .Focus()

                    End With
                    Exit Sub
                End If
                ListBox1.Items.Add(txtMaskToAdd.Text)
                txtMaskToAdd.Text = String.Empty
            End If
        End If

        ' Focus returns to the text box whether the mask was added, skipped or rejected.
        With txtMaskToAdd
            .Focus()
            .Select()

        End With
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        SaveDefaults()
        LoadAppDefaults()
    End Sub

    Private Sub SaveDefaults()
        Dim iCnt As Integer
        Dim sDefaultMaskSettings As String = String.Empty
        Try
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Use Silent Mode", chkSilentMode.Checked.ToString, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
        Try
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Validate Input Data", chkValidation.Checked.ToString, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
        If ListBox1.Items.Count > 0 Then
            Try
                ' Each mask is followed by a comma, then the last comma is cut off. For example,
                ' items "-9" and "." build "-9,.," and end as "-9,.".
                For iCnt = 0 To ListBox1.Items.Count - 1
                    sDefaultMaskSettings &= CStr(ListBox1.Items(iCnt)) & ","
                Next iCnt
                sDefaultMaskSettings = sDefaultMaskSettings.Substring(0, sDefaultMaskSettings.LastIndexOf(",")).Trim()
            Catch ex As Exception

            End Try
        Else
            sDefaultMaskSettings = String.Empty
        End If
        Try
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Missing Data Masks", sDefaultMaskSettings, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
        Try
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Default Missing Data Mask", txtDefaultMissingDataMask.Text, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
        Try
            ' The index plus one mirrors the minus one used on load. If nothing is selected, the
            ' index is -1 and "0" is saved.
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Default Survey Form Page Format", (cboSurveyFormPageFormat.SelectedIndex + 1).ToString, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
        Try
            SetRegistryKey("Software\\DraleTra Incorporated\\Health Outcomes Scoring Software 5.0\\Default Settings", "Default Survey Form Action", (cboSurveyAction.SelectedIndex + 1).ToString, Microsoft.Win32.RegistryHive.LocalMachine, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SaveDefaults()
        LoadAppDefaults()
        Me.Close()
    End Sub

    Private Sub txtMaskToAdd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaskToAdd.TextChanged
        ' Add is enabled only while there is text to add.
        If txtMaskToAdd.Text <> String.Empty Then
            cmdAdd.Enabled = True
        Else
            cmdAdd.Enabled = False
        End If
    End Sub

    Private Sub frmAppOptions_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Try
                    ' F1 opens the help file at sHelpPath. Any failure is ignored.
                    Help.ShowHelp(Me, sHelpPath)
                Catch ex As Exception

                End Try
        End Select
    End Sub

    Private Sub cmdCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
