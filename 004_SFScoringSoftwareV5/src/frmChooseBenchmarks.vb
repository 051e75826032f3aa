' Lets the user pick benchmarks from the options in colItemBenchmarks and writes the choice back
' to the form that opened it. The caller must set FormCalledFrom and the matching form property
' before showing it, because Load and Save both use that form. For a new project each option
' becomes a check box, pre-checked from the project's benchmark text. For the aggregate report the
' options are radio buttons, so only one can be chosen. Save joins the checked names with ", " and
' closes.
Option Compare Text
Public Class frmChooseBenchmarks
    Public Enum CallingForm
        NewProject
        AggregateReport
    End Enum
    ''' <summary>
    ''' Defaults to NewProject, so Load then expects NewProjectForm to be set.
    ''' </summary>
    Private eCallingForm As CallingForm = CallingForm.NewProject

    Public Property FormCalledFrom() As CallingForm
        Get
            Return eCallingForm
        End Get
        set
            eCallingForm = value
        End Set
    End Property

    'Form Handles for Display of Condition Benchmarks
    Private oNewProjectForm As frmNewProject
    Private oAggregateReportForm As frmAggReport

    Public Property NewProjectForm() As frmNewProject
        Get
            Return oNewProjectForm
        End Get
        Set(ByVal value As frmNewProject)
            oNewProjectForm = value
        End Set
    End Property
    Public Property AggregateReportForm() As frmAggReport
        Get
            Return oAggregateReportForm
        End Get
        Set(ByVal value As frmAggReport)
            oAggregateReportForm = value
        End Set
    End Property

    Private Sub frmChooseBenchmarks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each objOption As Benchmarks.BenchmarkOption In colItemBenchmarks.GetBenchmarkOptions
            Dim oControl As Control
            If eCallingForm = CallingForm.NewProject Then : oControl = New CheckBox
            Else : oControl = New RadioButton
            End If
            ' Unavailable options are still listed but greyed out.
            oControl.Enabled = objOption.IsAvailable
            oControl.Text = objOption.BenchmarkName
            If eCallingForm = CallingForm.NewProject Then
                ' This is a substring test against the comma-joined list that Save writes.
                If oNewProjectForm.txtBenchmarks.Text.Contains(objOption.BenchmarkName) Then
                    DirectCast(oControl, CheckBox).Checked = True
                End If
            End If
            flowPanelBenchmarks.Controls.Add(oControl)
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sBenchmarks As New System.Text.StringBuilder
        ' A check box for a new project, a radio button for the aggregate report.
        For Each oControl As Object In flowPanelBenchmarks.Controls
            ' oControl is typed as Object, so Checked is resolved at run time, which lets one loop
            ' cover both check boxes and radio buttons.
            If oControl.Checked Then
                sBenchmarks.Append(oControl.Text + ", ")
            End If
        Next
        Dim strBenchmarks As String = sBenchmarks.ToString()
        If strBenchmarks <> "" Then
            ' Drops the trailing ", ", so "A, B, " (length 6) becomes "A, B".
            strBenchmarks = Strings.Left(strBenchmarks, (strBenchmarks.Length - 2))
        End If
        ' Replaces the project's list or the report's choice, even with an empty string.
        If eCallingForm = CallingForm.NewProject Then
            oNewProjectForm.txtBenchmarks.Text = strBenchmarks
        Else
            oAggregateReportForm.cboBenchmarks.Text = strBenchmarks
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without touching the calling form.
        Me.Close()
    End Sub
End Class
