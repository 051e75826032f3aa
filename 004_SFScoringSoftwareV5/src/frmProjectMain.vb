' Hosts the main window for an opened project: it shows the project's settings in labels, loads
' the project's survey records into a grid, and opens the child forms for data entry, import,
' reports, respondents and project editing. On load, IntializeProjectMainForm fills the labels and
' button states from the global oCurrentProject and oCurrentSurvey. InitializeDataGridView then
' reads the records into a DataTable, adds and fills norm and benchmark comparison columns for
' survey IDs 2, 4, 11, 12, 13 and 14, and binds the table through bindingSource1. The data-entry
' buttons first pass CheckCredits, which can stop them when license credits are missing.
' DeleteSurveyData removes rows from the database and then from bindingSource1, so the grid and
' the stored data stay in step.
Option Compare Text
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports SFScoringSoftwareV5.modMain
Imports SFScoringSoftwareV5.modProject
Imports SFScoringSoftwareV5.modScoring
Imports SFScoringSoftwareV5.modDBAccess
Imports SFScoringSoftwareV5.modXmlUtil


''' This form is used for displaying (and maintenance features) for a particular project once that project has been opened in the application. 
Public Class frmProjectMain

#Region "Form_Level Variables"
    ''' Variables used through the form.  
    Private cn As SqlCeConnection = Nothing
    Private cmd As New SqlCeCommand
    Private dataReader As SqlCeDataReader
    Private dataAdapter As SqlCeDataAdapter
    ''' <summary>
    ''' Created by InitializeDataGridView over the loaded DataTable and bound to DataGridView1.
    ''' DeleteSurveyData removes deleted records through it, so the grid updates without a reload.
    ''' It is Nothing until the grid has been initialised once.
    ''' </summary>
    Private bindingSource1 As BindingSource
    Private sOriginalValue As String
    Private bRowDataChanged As Boolean = False
    Private bCanContinue As Boolean = False
    Protected oInputDataTable As DataTable

#End Region

#Region "Event Handlers"

#Region "Button Handlers"
    ''' This event displays the survey form for the currently selected survey - as long as the user has a valid license for the survey. 
    Private Sub btnSurveyForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSurveyForm.Click
        ' CheckRemainingSurveys runs before the credit check on all three data-entry paths (survey
        ' form, grid entry, import). A child form is created only when CheckCredits returns True;
        ' otherwise the handler just returns, and CheckCredits has already shown the reason.
        Call CheckRemainingSurveys(oCurrentSurvey.SurveyID)
        If CheckCredits() = True Then
            ' A new instance is made on each click, so several survey forms can be open at once
            ' inside the MDI parent.
            Dim oFrm As New frmSurveyForm
            With oFrm
                .MdiParent = frmMDIMain
                .WindowState = FormWindowState.Maximized
                .TopMost = True
                .Show()
            End With
        Else
            Exit Sub
        End If
    End Sub


    ''' This event displays the individual report for the current project. 
    Private Sub btnRespondentReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRespondentReports.Click
        Dim iRec As Integer
        ' Option Compare Text is in force, so 'no', 'No' and 'NO' all block the report here.
        If GetSurveyAttribute("individual", "REPORTS") = "no" Then
            MessageBox.Show("Individual Reports are not available for the " & oCurrentProject.SurveyName, "Reports Unavailable")
            Exit Sub
        End If
        ' A project with no records cannot produce an individual report, so the record count from
        ' the project file is checked before the report form opens.
        iRec = GetSurveyCount(oCurrentProject.ProjectPath)
        If iRec.ToString = 0 Then
            MessageBox.Show("There are no records in the current project. Reports cannot be generated.", "No Project Data")
            Exit Sub
        Else
            ' frmReport is referenced by its class name, which in VB uses the form's default
            ' instance. While that instance is open, repeated clicks bring back the same report
            ' window instead of creating a new one.
            With frmReport
                .MdiParent = frmMDIMain
                .Show()
                .WindowState = FormWindowState.Maximized
                .TopMost = True
                .Focus()
            End With
        End If
    End Sub


    ''' This event displays the aggregate report for the current project. 
    Private Sub btnAggregateReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAggregateReports.Click
        ' Unlike the individual report, no record count is checked here, so the aggregate form
        ' opens for an empty project too. frmAggReport is also used through its default instance.
        If GetSurveyAttribute("aggregate", "REPORTS") = "no" Then
            MsgBox("Aggregate Reports are not available for the " & oCurrentProject.SurveyName, , "Reports Unavailable")
            Exit Sub
        End If
        With frmAggReport
            .MdiParent = frmMDIMain
            .Show()
            .WindowState = FormWindowState.Maximized
            .TopMost = True
            .Focus()
        End With
    End Sub

    ''' This event runs the DQE-MDE report for the current project. 
    Private Sub btnDQEMDEReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDQEMDEReports.Click
        ' IntializeProjectMainForm disables this button when the survey's 'dqe' report attribute
        ' is 'no' or HasDQEReportForSurveyID returns False.
        GenerateMDEDQEReport()
    End Sub


    ''' This exports the current project to a CSV file for the user. 
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any exception raised during the export is shown in a message box with its text, instead
        ' of escaping from the click event.
        Try
            WriteDataToCSVFile()
        Catch ex As Exception
            MsgBox("An error occurred while trying to export Project data.  The error is as follows:" & vbCrLf & _
                   vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Data Export Error")
        End Try
    End Sub

    ''' This event allows the user to edit the project setup information.  
    Private Sub btnEditProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditProject.Click
        Dim oFrm As New frmNewProject
        ' This form gives up TopMost so that the edit form, which is made TopMost, is not held
        ' behind it. The labels here are refreshed by the GotFocus handler when this form gets
        ' focus again.
        Me.TopMost = False
        With oFrm
            .MdiParent = frmMDIMain
            .WindowState = FormWindowState.Maximized
            .TopMost = True
            .Show()
            .Focus()
        End With
    End Sub

    ''' This event allows the user to add a record using the data grid feature of the forms. 
    Private Sub cmdAddRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddRecord.Click
        Call CheckRemainingSurveys(oCurrentSurvey.SurveyID)
        If CheckCredits() = True Then
            ' Grid entry gets a fresh frmFastDataGrid each time, opened maximised like the survey
            ' form.
            Dim oFrm As New frmFastDataGrid
            With oFrm
                .MdiParent = frmMDIMain
                .WindowState = FormWindowState.Maximized
                .TopMost = True
                .Show()
                .Focus()
            End With
        Else
            Exit Sub
        End If

    End Sub


    ''' This event imports data for the current project using the frmDataImport display.  
    Private Sub cmdImportData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportData.Click
        Call CheckRemainingSurveys(oCurrentSurvey.SurveyID)
        If CheckCredits() = True Then
            ' The import form is shown TopMost but, unlike the other child forms, it is not
            ' maximised.
            Dim oFrm As New frmDataImport
            With oFrm
                .MdiParent = frmMDIMain
                .Show()
                .TopMost = True
                .Focus()
            End With
        Else
            Exit Sub
        End If

    End Sub


    ''' This event displays the respondents within the current project.
    Private Sub btnRespondents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRespondents.Click
        ' This button is visible only when the project collects member info; the Load handler sets
        ' that. It gives up TopMost in the same way as the edit-project button.
        Dim oFrm As New frmRespondents
        Me.TopMost = False
        With oFrm
            .MdiParent = frmMDIMain
            .Show()
            .WindowState = FormWindowState.Maximized
            .TopMost = True
            .Focus()
        End With
    End Sub


    ''' This event closes the form.  
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Closing raises FormClosing, which closes the grid's connection.
        Me.Close()
    End Sub


    ''' This event attempts to delete the rows that are currently selected in the datagrid.  
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' This shares DeleteSurveyData with the grid's Delete-key handler, so both paths confirm
        ' and delete in the same way.
        DeleteSurveyData()
    End Sub

#End Region

#Region "Form level handlers"
    ''' This event displays the Help file for the form.
    Private Sub frmProjectMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode ' Switch Case on CommandButton
            Case Keys.F1 ' Check for keypress
                ' F1 opens the help index from the global sHelpPath; all other keys pass through
                ' unchanged.
                Help.ShowHelpIndex(Me, sHelpPath) ' Show default help screen
        End Select
    End Sub

    ''' This event maximizes the window each time the form is activated 
    Private Sub frmProjectMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Re-maximising on every activation keeps this MDI child full size, even after the user
        ' has restored it to a smaller window.
        Me.WindowState = FormWindowState.Maximized
    End Sub

    ''' This event is used to load the form.
    Private Sub frmProjectMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The labels are set before the grid is filled. InitializeDataGridView reports its own
        ' errors in a message box, so a failed load there still reaches the cursor reset.
        Me.Cursor = Cursors.WaitCursor
        Call IntializeProjectMainForm()
        Call InitializeDataGridView()
        ' The respondents view only makes sense when member rows are collected, so the button
        ' follows CollectMemberInfoFlag.
        btnRespondents.Visible = oCurrentProject.CollectMemberInfoFlag
        Me.Cursor = Cursors.Default
    End Sub


    ''' This event closes the SQL connections.  
    Private Sub frmProjectMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' cn is Nothing when InitializeDataGridView failed before creating it. The empty Catch
            ' absorbs that error and any close error, so neither stops the form from closing.
            cn.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' Initialize the parent form each time it receives focus.
    ''' This is being done to ensure that if a child form changes project and survey parameters, the labels are updated appropriately
    Private Sub frmProjectMain_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Only labels and button states are refreshed here. The grid is not reloaded, so it shows
        ' records added by child forms only after InitializeDataGridView is called again.
        Call IntializeProjectMainForm()
    End Sub
#End Region

#Region "Datagrid Event Handlers"

    ''' This event is used for deleting rows from the datagrid.  
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        Dim bTestValue As Boolean = False
        Dim iDefaultStringTest As Integer = 0
        Dim vReturn As Object
        vReturn = False
        Dim sMsg As String = ""
        ' The Delete key follows the same confirm-and-delete path as btnDelete; every other key
        ' goes to the grid's default handling.
        If e.KeyCode = Keys.Delete Then
            DeleteSurveyData()
        End If
    End Sub

#End Region

#End Region

#Region "Private Methods"

#Region "Data Manipulation Methods"


    ''' This method adds the condition benchmark summary columns as necessary for the given survey type.
    Private Sub AddBenchmarkConditionColumns(ByVal dt As DataTable)
        ' For each project benchmark, columns are named with the benchmark name plus a scale
        ' suffix. Survey IDs 2, 12 and 14 get ten columns (eight scales plus PCS and MCS), IDs 4,
        ' 11 and 13 get two (PCS and MCS), and any other ID gets none. Example: benchmarks B1 and
        ' B2 on survey 2 add B1_PF through B2_MCS, 20 columns in all.
        Dim oBenchmark As ProjectBenchmark

        For Each oBenchmark In oCurrentProject.ProjectBenchmarks

            Select Case oCurrentProject.SurveyID
                Case 2, 12, 14 'FH, AH
                    ' A column is added only when it is missing, so a second call on the same
                    ' table, or two benchmarks with the same name, raises no duplicate-column
                    ' error. A column created from a name alone has the DataColumn default type,
                    ' String, so the interpretation results are stored as text.
                    If dt.Columns(oBenchmark.Benchmark & "_PF") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_PF")
                    If dt.Columns(oBenchmark.Benchmark & "_RP") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_RP")
                    If dt.Columns(oBenchmark.Benchmark & "_BP") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_BP")
                    If dt.Columns(oBenchmark.Benchmark & "_GH") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_GH")
                    If dt.Columns(oBenchmark.Benchmark & "_VT") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_VT")
                    If dt.Columns(oBenchmark.Benchmark & "_SF") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_SF")
                    If dt.Columns(oBenchmark.Benchmark & "_RE") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_RE")
                    If dt.Columns(oBenchmark.Benchmark & "_MH") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_MH")

                    If dt.Columns(oBenchmark.Benchmark & "_PCS") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_PCS")
                    If dt.Columns(oBenchmark.Benchmark & "_MCS") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_MCS")

                Case 4, 11, 13 'SleepAdult38, MOS20, PSQI

                    If dt.Columns(oBenchmark.Benchmark & "_PCS") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_PCS")
                    If dt.Columns(oBenchmark.Benchmark & "_MCS") Is Nothing Then dt.Columns.Add(oBenchmark.Benchmark & "_MCS")

            End Select
        Next

    End Sub

    ''' This method adds the age-gender summary columns as necessary for the given survey type.
    Private Sub AddAgeGenderInterpretationColumns(ByVal dt As DataTable)
        ' This uses the same survey split as the benchmark columns, but with one fixed
        ' 'Agegender_' prefix. That gives 10 columns for IDs 2, 12 and 14 and 2 for IDs 4, 11 and
        ' 13, whatever the number of benchmarks. These names must match the ones that
        ' CalculateAgeGenderInterpretationValues writes and InitializeDataGridView formats.
        Select Case oCurrentProject.SurveyID
            Case 2, 12, 14 'FH, AH
                If dt.Columns("Agegender_PF") Is Nothing Then dt.Columns.Add("Agegender_PF")
                If dt.Columns("Agegender_RP") Is Nothing Then dt.Columns.Add("Agegender_RP")
                If dt.Columns("Agegender_BP") Is Nothing Then dt.Columns.Add("Agegender_BP")
                If dt.Columns("Agegender_GH") Is Nothing Then dt.Columns.Add("Agegender_GH")
                If dt.Columns("Agegender_VT") Is Nothing Then dt.Columns.Add("Agegender_VT")
                If dt.Columns("Agegender_SF") Is Nothing Then dt.Columns.Add("Agegender_SF")
                If dt.Columns("Agegender_RE") Is Nothing Then dt.Columns.Add("Agegender_RE")
                If dt.Columns("Agegender_MH") Is Nothing Then dt.Columns.Add("Agegender_MH")

                If dt.Columns("Agegender_PCS") Is Nothing Then dt.Columns.Add("Agegender_PCS")
                If dt.Columns("Agegender_MCS") Is Nothing Then dt.Columns.Add("Agegender_MCS")

            Case 4, 11, 13  'SleepAdult38, MOS20, PSQI

                If dt.Columns("Agegender_PCS") Is Nothing Then dt.Columns.Add("Agegender_PCS")
                If dt.Columns("Agegender_MCS") Is Nothing Then dt.Columns.Add("Agegender_MCS")

        End Select

    End Sub


    ''' This method calculates the age-gender summary values for each survey data record.
    Private Sub CalculateAgeGenderInterpretationValues(ByVal dt As DataTable)

        ' This must run after AddAgeGenderInterpretationColumns, because it writes to the
        ' Agegender_ cells by name and a missing column would raise an error. iGender is declared
        ' outside the loop, but every branch of the gender switch assigns it, so no value carries
        ' over from one row to the next.
        Dim iGender As Nullable(Of Benchmarks.Gender) = Nothing
        Dim dPF As Double = 0
        Dim dRP As Double = 0
        Dim dBP As Double = 0
        Dim dGH As Double = 0
        Dim dVT As Double = 0
        Dim dSF As Double = 0
        Dim dRE As Double = 0
        Dim dMH As Double = 0
        Dim dPCS As Double = 0
        Dim dMCS As Double = 0

        ' The scores, gender and age are reset for each row, and a score of 0 or DBNull is never
        ' interpreted. Its comparison cell stays DBNull, and the grid shows it with the missing-data mask.
        For Each oRow As DataRow In dt.Rows
            Dim sGender As String = String.Empty
            Dim dtDOB As DateTime = Nothing
            ' -1 is the age passed to the norm lookup when no birth date is available. That
            ' includes every row when member info is not collected.
            Dim iAge As Integer = -1
            dPF = 0
            dRP = 0
            dGH = 0
            dVT = 0
            dBP = 0
            dSF = 0
            dRE = 0
            dMH = 0
            dMCS = 0
            dPCS = 0

            ' Gender and DateOfBirth come from the Member join, which InitializeDataGridView adds
            ' only when member info is collected. Without the flag these columns do not exist, so
            ' they are read only under it.
            If oCurrentProject.CollectMemberInfoFlag Then
                If Not IsDBNull(oRow("Gender")) Then
                    sGender = CType(oRow("Gender"), String)
                End If
                ' IsDate guards the cast. A non-null value that is not a date leaves dtDOB at
                ' MinValue and the age at -1.
                If Not IsDBNull(oRow("DateOfBirth")) AndAlso IsDate(oRow("DateOfBirth")) Then
                    dtDOB = CType(oRow("DateOfBirth"), DateTime)
                End If
                ' A DateTime set to Nothing equals MinValue, so this test means "a birth date was
                ' read". Age stays -1 otherwise.
                If Not dtDOB = System.DateTime.MinValue Then
                    iAge = CInt(Age(dtDOB, Today))
                End If
            End If

            ' Option Compare Text makes this Select Case ignore case, so 'MALE' or 'FEMALE' also
            ' match. Any other value, including the empty string, leaves the gender as a null
            ' Nullable.
            Select Case sGender
                Case "M", "m", "Male", "male"
                    iGender = Benchmarks.Gender.Men
                Case "F", "f", "Female", "female"
                    iGender = Benchmarks.Gender.Women
                Case Else
                    iGender = Nothing
            End Select

            ' PCS and MCS are read for every survey ID that reaches this method. A DBNull keeps
            ' the value at 0, so no interpretation is written for it.
            If Not IsDBNull(oRow("PCS")) Then dPCS = CType(oRow("PCS"), Double)
            If Not IsDBNull(oRow("MCS")) Then dMCS = CType(oRow("MCS"), Double)


            ' Scale norm-based scores are interpreted only for survey IDs 2, 12 and 14, and only
            ' when member info is collected. Otherwise dPF through dMH stay 0, and only the PCS
            ' and MCS comparisons are filled.
            If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then
                If oCurrentProject.CollectMemberInfoFlag Then
                    If Not IsDBNull(oRow("PF_NBS")) Then dPF = CType(oRow("PF_NBS"), Double)
                    If Not IsDBNull(oRow("RP_NBS")) Then dRP = CType(oRow("RP_NBS"), Double)
                    If Not IsDBNull(oRow("BP_NBS")) Then dBP = CType(oRow("BP_NBS"), Double)
                    If Not IsDBNull(oRow("GH_NBS")) Then dGH = CType(oRow("GH_NBS"), Double)
                    If Not IsDBNull(oRow("VT_NBS")) Then dVT = CType(oRow("VT_NBS"), Double)
                    If Not IsDBNull(oRow("SF_NBS")) Then dSF = CType(oRow("SF_NBS"), Double)
                    If Not IsDBNull(oRow("RE_NBS")) Then dRE = CType(oRow("RE_NBS"), Double)
                    If Not IsDBNull(oRow("MH_NBS")) Then dMH = CType(oRow("MH_NBS"), Double)
                End If
                ' Each lookup passes the project's norm set and recall period, the score, the
                ' scale code, the gender and the age. Example: a row with PF_NBS 45.2, Gender 'F'
                ' and an age of 40 calls GetAgeGenderInterpretation(NormSet, RecallPeriodID, 45.2,
                ' "PF", Women, 40), and the result goes into Agegender_PF.
                If Not dPF = 0 Then oRow("Agegender_PF") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dPF, "PF", iGender, iAge)
                If Not dRP = 0 Then oRow("Agegender_RP") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dRP, "RP", iGender, iAge)
                If Not dBP = 0 Then oRow("Agegender_BP") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dBP, "BP", iGender, iAge)
                If Not dGH = 0 Then oRow("Agegender_GH") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dGH, "GH", iGender, iAge)
                If Not dVT = 0 Then oRow("Agegender_VT") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dVT, "VT", iGender, iAge)
                If Not dSF = 0 Then oRow("Agegender_SF") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dSF, "SF", iGender, iAge)
                If Not dRE = 0 Then oRow("Agegender_RE") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dRE, "RE", iGender, iAge)
                If Not dMH = 0 Then oRow("Agegender_MH") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dMH, "MH", iGender, iAge)
            End If

            ' These two run for survey IDs 4, 11 and 13 as well, which is why those surveys get
            ' only the PCS and MCS comparison columns.
            If Not dPCS = 0 Then oRow("Agegender_PCS") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dPCS, "PCS", iGender, iAge)
            If Not dMCS = 0 Then oRow("Agegender_MCS") = colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dMCS, "MCS", iGender, iAge)
        Next
    End Sub

    ''' This method calculates the condition benchmark summary values for each survey data record.
    Private Sub CalculateConditionBenchmarkValues(ByVal dt As DataTable)

        ' Like CalculateAgeGenderInterpretationValues, this must follow the matching column-adding
        ' method, because it writes to benchmark-named columns.
        Dim iGender As Nullable(Of Benchmarks.Gender) = Nothing
        Dim dPF As Double = 0
        Dim dRP As Double = 0
        Dim dBP As Double = 0
        Dim dGH As Double = 0
        Dim dVT As Double = 0
        Dim dSF As Double = 0
        Dim dRE As Double = 0
        Dim dMH As Double = 0
        Dim dPCS As Double = 0
        Dim dMCS As Double = 0
        Dim oBenchmark As ProjectBenchmark


        ' Each row is processed once per project benchmark, so R rows and B benchmarks give R×B
        ' passes. For example, 100 rows and 3 benchmarks give 300 passes, each making up to ten
        ' lookups.
        For Each oRow As DataRow In dt.Rows
            Dim sGender As String = String.Empty
            Dim dtDOB As DateTime = Nothing
            Dim iAge As Integer = -1

            For Each oBenchmark In oCurrentProject.ProjectBenchmarks
                ' The scores are reset and read again on every benchmark pass, so one benchmark's
                ' values cannot carry into the next.
                dPF = 0
                dRP = 0
                dGH = 0
                dVT = 0
                dBP = 0
                dSF = 0
                dRE = 0
                dMH = 0
                dMCS = 0
                dPCS = 0


                ' Gender and birth date are read again on every benchmark pass even though they
                ' depend only on the row; each pass gets the same result.
                If oCurrentProject.CollectMemberInfoFlag Then
                    If Not IsDBNull(oRow("Gender")) Then
                        sGender = CType(oRow("Gender"), String)
                    End If
                    If Not IsDBNull(oRow("DateOfBirth")) AndAlso IsDate(oRow("DateOfBirth")) Then
                        dtDOB = CType(oRow("DateOfBirth"), DateTime)
                    End If
                    If Not dtDOB = System.DateTime.MinValue Then
                        iAge = CInt(Age(dtDOB, Today))
                    End If
                End If

                Select Case sGender
                    Case "M", "m", "Male", "male"
                        iGender = Benchmarks.Gender.Men
                    Case "F", "f", "Female", "female"
                        iGender = Benchmarks.Gender.Women
                    Case Else
                        iGender = Nothing
                End Select

                If Not IsDBNull(oRow("PCS")) Then dPCS = CType(oRow("PCS"), Double)
                If Not IsDBNull(oRow("MCS")) Then dMCS = CType(oRow("MCS"), Double)

                ' This uses the same gating as the age-gender method: scale scores only for survey
                ' IDs 2, 12 and 14 with member info, and PCS and MCS for every ID that reaches
                ' here.
                If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then
                    If oCurrentProject.CollectMemberInfoFlag Then
                        If Not IsDBNull(oRow("PF_NBS")) Then dPF = CType(oRow("PF_NBS"), Double)
                        If Not IsDBNull(oRow("RP_NBS")) Then dRP = CType(oRow("RP_NBS"), Double)
                        If Not IsDBNull(oRow("BP_NBS")) Then dBP = CType(oRow("BP_NBS"), Double)
                        If Not IsDBNull(oRow("GH_NBS")) Then dGH = CType(oRow("GH_NBS"), Double)
                        If Not IsDBNull(oRow("VT_NBS")) Then dVT = CType(oRow("VT_NBS"), Double)
                        If Not IsDBNull(oRow("SF_NBS")) Then dSF = CType(oRow("SF_NBS"), Double)
                        If Not IsDBNull(oRow("RE_NBS")) Then dRE = CType(oRow("RE_NBS"), Double)
                        If Not IsDBNull(oRow("MH_NBS")) Then dMH = CType(oRow("MH_NBS"), Double)
                    End If

                    ' The target column is the benchmark name plus the scale suffix, matching
                    ' AddBenchmarkConditionColumns. The lookup is keyed by BenchmarkID instead of
                    ' the norm set. Example: benchmark B1 with a PCS of 42 stores
                    ' GetConditionBenchmarkInterpretation(B1's ID, 42, "PCS", gender, age) in
                    ' B1_PCS.
                    If Not dPF = 0 Then oRow(oBenchmark.Benchmark & "_PF") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dPF, "PF", iGender, iAge)
                    If Not dRP = 0 Then oRow(oBenchmark.Benchmark & "_RP") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dRP, "RP", iGender, iAge)
                    If Not dBP = 0 Then oRow(oBenchmark.Benchmark & "_BP") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dBP, "BP", iGender, iAge)
                    If Not dGH = 0 Then oRow(oBenchmark.Benchmark & "_GH") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dGH, "GH", iGender, iAge)
                    If Not dVT = 0 Then oRow(oBenchmark.Benchmark & "_VT") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dVT, "VT", iGender, iAge)
                    If Not dSF = 0 Then oRow(oBenchmark.Benchmark & "_SF") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dSF, "SF", iGender, iAge)
                    If Not dRE = 0 Then oRow(oBenchmark.Benchmark & "_RE") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dRE, "RE", iGender, iAge)
                    If Not dMH = 0 Then oRow(oBenchmark.Benchmark & "_MH") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dMH, "MH", iGender, iAge)

                End If

                If Not dPCS = 0 Then oRow(oBenchmark.Benchmark & "_PCS") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dPCS, "PCS", iGender, iAge)
                If Not dMCS = 0 Then oRow(oBenchmark.Benchmark & "_MCS") = colItemBenchmarks.GetConditionBenchmarkInterpretation(oBenchmark.BenchmarkID, dMCS, "MCS", iGender, iAge)
            Next

        Next

    End Sub

    ''' This method checks that sufficient credits exist for the survey and returns a boolean to the calling method.
    Private Function CheckCredits() As Boolean
        ' Returns True only when the survey has a credit and, if a scoring method is set, MDE is
        ' enabled. When add-on credits (medical expenditure, MH enhanced, pain enhanced) are
        ' missing, the user can choose to go on anyway.
        Dim bReturn As Boolean
        bReturn = False
        Dim IsPEenabled As Boolean = True
        Dim IsMHEnabled As Boolean = True
        Dim IsMederror As Boolean = True
        Dim msg As MsgBoxResult
        Dim ErrorCounter As Integer = 0
        Dim minfos As String = String.Empty
        Dim hasMDE As Boolean = False
        ' Any ScoringMethodID above 0 marks the project as using a scoring method, and that
        ' requires MDE on the license.
        If oCurrentProject.ScoringMethodID > 0 Then hasMDE = True

        ' One credit is requested with the last argument False, unlike IntializeProjectMainForm,
        ' which passes the MDE flag. MDE is checked on its own just below.
        bReturn = HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, False)
        If Not bReturn Then
            MessageBox.Show(oProduct.LicenseRequiredAlert, "License Required")

        Else
            ' When hasMDE is False, bReturn keeps the True from the credit check, so the test
            ' below passes.
            If hasMDE Then bReturn = HasMDEForSurveyID(oCurrentProject.SurveyID)
            If Not bReturn Then
                MessageBox.Show("This feature requires MDE enabled.  Your current license does not have MDE enabled for this survey. Please contact DraleTra Customer Service", "License Required")
                Return bReturn
            End If
            ' The three add-on checks do not stop at the first failure. Each failed check adds its
            ' name to minfos and counts in ErrorCounter, so a single prompt can list them all.
            If oCurrentProject.MedicalExpenditureFlag Then
                IsMederror = HasCreditsForProductID(7, 1, False)
                If IsMederror = False Then
                    ErrorCounter += 1
                    ' Example: if the MH enhanced and pain enhanced checks both fail, minfos
                    ' becomes ' MHEnhanced  and  PainEnhanced '. The prompt then reads 'You do not
                    ' have enough credits to score  MHEnhanced  and  PainEnhanced .'
                    If minfos <> "" Then
                        minfos += " and "
                    End If
                    minfos += " Medical Expenditure "
                End If

            End If

            ' These add-on checks depend on the survey's own flags, not on project settings like
            ' the medical expenditure check above.
            If oCurrentSurvey.HasMHEnhanced = True Then
                IsMHEnabled = HasCreditsForProductID(8, 1, False)
                If IsMHEnabled = False Then
                    ErrorCounter += 1
                    If minfos <> "" Then
                        minfos += " and "
                    End If
                    minfos += " MHEnhanced "
                End If
            End If

            If oCurrentSurvey.HasPainEnhanced = True Then
                IsPEenabled = HasCreditsForProductID(9, 1, False)
                If IsPEenabled = False Then
                    ErrorCounter += 1
                    If minfos <> "" Then
                        minfos += " and "
                    End If
                    minfos += " PainEnhanced "
                End If
            End If

            If ErrorCounter > 0 Then
                ErrorCounter += 1
                ' OK keeps bReturn True, so the caller opens its data-entry form, going on without
                ' those scores as the prompt tells the user. Cancel returns False, and the caller
                ' exits.
                msg = MsgBox("You do not have enough credits to score " & minfos & "." & vbCrLf & "Would you like to continue and not get scores for " & minfos & "?", MsgBoxStyle.OkCancel, "License Required")
                If msg = MsgBoxResult.Ok Then
                    bReturn = True
                Else
                    bReturn = False
                    Return bReturn
                End If

            End If


        End If
        ' This returns True when every check passed or the user accepted the prompt, and False
        ' when the survey credit check failed; in that case the license alert has already been
        ' shown.
        Return bReturn
    End Function

    ''' This method deletes records from the survey data table
    Private Sub DeleteSurveyData()
        Dim bTestValue As Boolean = False
        Dim iDefaultStringTest As Integer = 0
        Dim vReturn As Object
        Dim iRows As Integer
        Dim oRow As System.Windows.Forms.DataGridViewRow
        Dim iResult As MsgBoxResult
        vReturn = False
        Dim sSQLIN As String = ""
        Dim sSQLMemberIN As String = ""

        ' Only whole selected rows count. Cells selected without their rows leave SelectedRows
        ' empty and bring up the 'No rows are selected' message. In the prompt, Yes deletes, while
        ' No and Cancel both leave the data alone.
        If DataGridView1.SelectedRows.Count > 0 Then
            iResult = MsgBox("Do you wish to delete the selected rows? The data will be permanently deleted.", MsgBoxStyle.YesNoCancel, "Delete Project Data?")
            If iResult = MsgBoxResult.Yes Then
                Try
                    ' The delete statements run on modDBAccess's connection opened on the project
                    ' file, not on this form's cn. The Finally block closes it whether or not the
                    ' delete succeeds.
                    modDBAccess.OpenConnection(oCurrentProject.ProjectPath)
                    For Each oRow In DataGridView1.SelectedRows
                        ' This builds a comma-separated list of quoted IDs for an SQL IN clause,
                        ' doubling any apostrophe so it stays inside its literal. Example:
                        ' selected rows with SystemRecordID A1 and O'B give 'A1','O''B'.
                        If sSQLIN = String.Empty Then
                            sSQLIN = "'" & oRow.Cells("SystemRecordID").Value.ToString.Replace("'", "''") & "'"
                        Else
                            sSQLIN = sSQLIN & ",'" & oRow.Cells("SystemRecordID").Value.ToString.Replace("'", "''") & "'"
                        End If
                        If sSQLMemberIN = String.Empty Then
                            ' The member list gets one entry per selected row, so a respondent
                            ' with several selected records appears more than once. IN accepts the
                            ' repeats.
                            sSQLMemberIN = "'" & oRow.Cells("SystemUserID").Value.ToString.Replace("'", "''") & "'"
                        Else
                            sSQLMemberIN = sSQLMemberIN & ",'" & oRow.Cells("SystemUserID").Value.ToString.Replace("'", "''") & "'"
                        End If
                    Next
                    ' Member rows are deleted first, and only when CollectMemberInfoFlag is False.
                    ' Otherwise iRows is set to 0, so the survey-data delete still runs.
                    If Not (oCurrentProject.CollectMemberInfoFlag) Then
                        iRows = ExecuteSQLReturnNothing("DELETE FROM Member WHERE SystemUserID IN (" & sSQLMemberIN & ")")
                    Else
                        iRows = 0
                    End If
                    ' A -1 from the member delete skips the survey-data delete, and no message is
                    ' shown for it.
                    If Not iRows = -1 Then
                        iRows = ExecuteSQLReturnNothing("DELETE FROM SURVEYDATA WHERE SystemRecordID IN (" & sSQLIN & ")")
                        ' Zero or fewer affected rows counts as failure. The grid is then left as
                        ' it is, so it still lists the rows the user tried to delete.
                        If iRows <= 0 Then
                            MsgBox("One or more rows could not be deleted. Please retry your operation again", MsgBoxStyle.Exclamation, "Delete Survey Data")
                        Else
                            ' The DataBoundItems are copied into a list first, because each
                            ' removal from bindingSource1 changes SelectedRows, which would
                            ' otherwise be enumerated while it changes.
                            For Each oItem As Object In DataGridView1.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.DataBoundItem).ToList()
                                bindingSource1.Remove(oItem)
                            Next
                            lblTotalSurveys.Text = DataGridView1.RowCount.ToString
                            ' The project's DQE status is reset through UpdateProjectDQEStatus(0)
                            ' only after rows have actually been removed.
                            Call modProject.UpdateProjectDQEStatus(0)
                        End If
                    End If

                Catch SqlEx As Exception
                    MsgBox("An error has occured while deleteing your survey data.  The error encountered was as follows:" & vbCrLf & _
                              vbCrLf & SqlEx.Message & vbCrLf & vbCrLf & "Please retry the operation again.", , "Unable to select survey data")
                Finally
                    CloseConnection()
                End Try
            End If

        Else
            MsgBox("No rows are selected. Highlight the rows you wish to delete and try again.", MsgBoxStyle.Information, "Delete Project Data")
            Exit Sub
        End If

    End Sub

    ''' This method fills the data grid with the project data
    Friend Sub InitializeDataGridView()
        ' Declared Friend, so code elsewhere in the assembly can call it to reload the grid. Each
        ' call creates a new connection, adapter, DataTable and BindingSource, replacing the ones
        ' held in the fields.
        Dim sSQLCmd As String = ""
        Dim sValue As String = String.Empty
        Dim bShowItems As Boolean = True
        Dim iCount As Integer
        Dim bHasEnrollment As Boolean = False
        Dim bHasHEDIS As Boolean = False
        Dim oItem As Item = Nothing
        Dim oResponse As Response
        Dim oScale As Scale = Nothing
        Dim oNode As XmlNode
        Dim nNodes As XmlNodeList
        Dim sItemText As String = String.Empty
        Dim sStemText As String = String.Empty
        Dim sSQL As String = "SELECT SurveyData.* "
        oScale = Nothing
        oItem = Nothing
        ' With member info, the WHERE clause joins on SystemUserID. Only survey records with a
        ' matching Member row are loaded, and the Member columns are added to each row, including
        ' the Gender and DateOfBirth used by the comparison methods.
        If oCurrentProject.CollectMemberInfoFlag Then
            sSQL = sSQL & ", Member.FirstName , Member.MiddleName, Member.LastName , Member.UserID, Member.Gender, Member.DateOfBirth  FROM SurveyData, Member WHERE Member.SystemUserID = SurveyData.SystemUserID"


        Else
            ' Without member info the query is 'SELECT SurveyData.* FROM SurveyData'; the trailing
            ' space in the first part keeps the two words apart.
            sSQL = sSQL & "FROM SurveyData"

        End If

        Try

            ' The connection string is only the project file path. Fill opens the closed
            ' connection itself and closes it again when it finishes.
            cn = New SqlCeConnection("Data Source=" & oCurrentProject.ProjectPath)

            dataAdapter = New SqlCeDataAdapter(sSQL, cn)

            ' The command builder attaches to dataAdapter so that insert, update and delete
            ' commands can be derived from the SELECT. The local reference is not kept after this
            ' method.
            Dim dtAdapt As New SqlCeCommandBuilder(dataAdapter)

            Dim dt As New DataTable()
            ' Invariant culture on the table keeps its string comparison, sorting and filtering
            ' independent of the user's regional settings.
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture


            dataAdapter.Fill(dt)

            ' The comparison columns are added and filled before binding, so the grid generates
            ' columns for them. Each add step must come before its calculate step, which writes to
            ' those columns by name.
            If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Or oCurrentProject.SurveyID = 4 Or oCurrentProject.SurveyID = 11 Or oCurrentProject.SurveyID = 13 Then
                Call AddAgeGenderInterpretationColumns(dt)
                Call CalculateAgeGenderInterpretationValues(dt)
                Call AddBenchmarkConditionColumns(dt)
                Call CalculateConditionBenchmarkValues(dt)
            End If

            bindingSource1 = New BindingSource()
            bindingSource1.DataSource = dt

            ' Survey IDs 3 and 5 hide the 0-100 scale score columns. Those columns are configured
            ' only inside the SurveyType 'SF' block below.
            If oCurrentSurvey.SurveyID = 3 Or oCurrentSurvey.SurveyID = 5 Then
                bShowItems = False
            End If
            With Me.DataGridView1
                .DataSource = bindingSource1
                ' DBNull cells, including comparison values that were never computed, show the
                ' global missing-data mask instead of a blank.
                .DefaultCellStyle.NullValue = sDefaultMissingDataMask
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                ' The columns were already generated when DataSource was set. Turning
                ' AutoGenerateColumns off afterwards keeps that set of columns fixed if the data
                ' source changes.
                .AutoGenerateColumns = False
                ' Copying grid cells to the clipboard always includes the column headers.
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                With .Columns
                    ' Every column named below must exist in the loaded table. If one is missing,
                    ' .Item gives Nothing, the With block then fails, and the outer Catch reports
                    ' it as a load error.
                    With .Item("SystemRecordID")
                        .Visible = False
                        .HeaderCell.ToolTipText = "Internal Unique Identifier for the record"
                    End With
                    With .Item("SystemUserID")
                        .Visible = False
                        .HeaderCell.ToolTipText = "Internal Unique User for the respondent"
                    End With

                    .Item("RecordID").HeaderCell.ToolTipText = "Identifier for the record"

                    ' Bookkeeping columns such as Age, LastUpdated, start and end times and
                    ' InputMethod are hidden but stay in the bound table.
                    .Item("Age").Visible = False
                    With .Item("CreateDate")
                        .ReadOnly = True
                        .HeaderCell.ToolTipText = "Date Survey was entered into project"
                        ' Dates are shown with the user's short date pattern and long time
                        ' pattern, separated by a space.
                        .DefaultCellStyle.Format = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToString & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern.ToString

                    End With
                    .Item("Timepoint").HeaderCell.ToolTipText = "Timepoint identifier for the record"
                    .Item("LastUpdated").Visible = False
                    .Item("StartDateTime").Visible = False
                    .Item("EndDateTime").Visible = False
                    .Item("InputMethod").Visible = False

                    ' The Agegender columns exist only for survey IDs 2, 4, 11, 12, 13 and 14,
                    ' which is why each one is checked before use. They are hidden by default and
                    ' shown again below only when SurveyType is 'SF' and the ID is in one of those
                    ' groups.
                    If Not .Item("Agegender_PF") Is Nothing Then
                        .Item("Agegender_PF").Visible = False
                    End If
                    If Not .Item("Agegender_RP") Is Nothing Then
                        .Item("Agegender_RP").Visible = False
                    End If
                    If Not .Item("Agegender_BP") Is Nothing Then
                        .Item("Agegender_BP").Visible = False
                    End If
                    If Not .Item("Agegender_GH") Is Nothing Then
                        .Item("Agegender_GH").Visible = False
                    End If
                    If Not .Item("Agegender_VT") Is Nothing Then
                        .Item("Agegender_VT").Visible = False
                    End If
                    If Not .Item("Agegender_SF") Is Nothing Then
                        .Item("Agegender_SF").Visible = False
                    End If
                    If Not .Item("Agegender_RE") Is Nothing Then
                        .Item("Agegender_RE").Visible = False
                    End If
                    If Not .Item("Agegender_MH") Is Nothing Then
                        .Item("Agegender_MH").Visible = False
                    End If
                    If Not .Item("Agegender_PCS") Is Nothing Then
                        .Item("Agegender_PCS").Visible = False
                    End If
                    If Not .Item("Agegender_MCS") Is Nothing Then
                        .Item("Agegender_MCS").Visible = False
                    End If

                    With .Item("SurveyDate")
                        .ReadOnly = True
                        .HeaderCell.ToolTipText = "Date Survey was administered"
                        .DefaultCellStyle.Format = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToString & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern.ToString
                    End With

                    ' Under Option Compare Text, these SurveyType comparisons ignore case.
                    If oCurrentSurvey.SurveyType = "SF10" Then
                        With .Item("PSS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Psychosocial Component Summary Score"
                        End With
                        With .Item("PHS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Physical Component Summary Score"
                        End With
                    End If

                    ' All score columns for the 'SF' survey type are read-only, because they are
                    ' computed values, not user input.
                    If oCurrentSurvey.SurveyType = "SF" Then
                        With .Item("PF")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Physical Functioning 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("RP")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Role Physical 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("BP")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Bodily Pain 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("GH")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "General Health 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("VT")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Vitality 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("SF")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Social Functioning 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("RE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Role Emotional 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("MH")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Mental Health 0-100 Score"
                            .Visible = bShowItems
                        End With
                        With .Item("PF_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Physical Functioning Norm-Based Score"
                            ' The norm-based scale scores are shown for every SF survey except ID
                            ' 3.
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With

                        With .Item("RP_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Role Physical Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With
                        With .Item("BP_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Bodily Pain Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With
                        With .Item("GH_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "General Health Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With
                        With .Item("VT_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Vitality Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With
                        With .Item("SF_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Social Functioning Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With
                        With .Item("RE_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Role Emotional Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)

                        End With
                        With .Item("MH_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Mental Health Norm-Based Score"
                            .Visible = (oCurrentSurvey.SurveyID <> 3)
                        End With

                        With .Item("PCS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Physical Component Score"
                        End With
                        With .Item("MCS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Mental Component Score"
                        End With
                        With .Item("SF6D")
                            .ReadOnly = True
                            ' The two utility index columns and the consistency score follow
                            ' survey capability flags, and the oblique and expenditure columns
                            ' follow project options.
                            .Visible = oCurrentSurvey.HasUtilityIndex
                            .HeaderCell.ToolTipText = "SF-6D (Utility Index) Score"
                        End With
                        With .Item("SF6D_R2")
                            .ReadOnly = True
                            .Visible = oCurrentSurvey.HasUtilityIndex_R2
                            .HeaderCell.ToolTipText = "SF-6D_R2 (Utility Index Release 2) Score"
                        End With
                        With .Item("RCI")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Response Consistency Score"
                            .Visible = oCurrentSurvey.HasRCI
                        End With

                        With .Item("PCS_OBL")
                            .ReadOnly = True
                            .Visible = oCurrentProject.IncludeObliqueFlag
                            .HeaderCell.ToolTipText = "Physical Component Score (using Oblique method)"
                        End With
                        With .Item("MCS_OBL")
                            .ReadOnly = True
                            .Visible = oCurrentProject.IncludeObliqueFlag
                            .HeaderCell.ToolTipText = "Mental Component Score (using Oblique method)"
                        End With
                        With .Item("MedicalExpenditure")
                            .ReadOnly = True
                            .Visible = oCurrentProject.MedicalExpenditureFlag
                            .HeaderCell.ToolTipText = "Medical Expenditure Guideline $/Per month"
                        End With

                        ' These two flags repeat the survey ID groups used when the comparison
                        ' columns were added, so they select the same ten-column and two-column
                        ' sets.
                        If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then bHasEnrollment = True
                        If oCurrentProject.SurveyID = 4 Or oCurrentProject.SurveyID = 11 Or oCurrentProject.SurveyID = 13 Then bHasHEDIS = True

                        If bHasEnrollment Then
                            With .Item("Agegender_PF")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Physical Functioning Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_RP")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Role Physical Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_BP")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Bodily Pain Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_GH")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "General Health Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_VT")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Vitality Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_SF")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Social Functioning Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_RE")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Role Emotional Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_MH")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Mental Health Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_PCS")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Physical Component Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_MCS")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Mental Component Norm Comparison"
                                .Visible = True
                            End With
                        End If
                        If bHasHEDIS Then

                            With .Item("Agegender_PCS")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Physical Component Norm Comparison"
                                .Visible = True
                            End With
                            With .Item("Agegender_MCS")
                                .ReadOnly = True
                                .HeaderCell.ToolTipText = "Mental Component Norm Comparison"
                                .Visible = True
                            End With
                        End If

                        Dim oBenchmark As ProjectBenchmark
                        ' The benchmark columns are shown and given tooltips per benchmark, with
                        ' names built the same way as in AddBenchmarkConditionColumns.
                        For Each oBenchmark In oCurrentProject.ProjectBenchmarks
                            If bHasEnrollment Then

                                With .Item(oBenchmark.Benchmark & "_PF")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Physical Functioning Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_RP")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Role Physical Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_BP")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Bodily Pain Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_GH")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " General Health Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_VT")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Vitality Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_SF")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Social Functioning Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_RE")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Role Emotional Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_MH")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Mental Health Benchmark Comparison"
                                    .Visible = True
                                End With

                            End If

                            ' PCS and MCS benchmark columns exist for both ID groups; the eight
                            ' scale columns exist only for the first group.
                            If bHasHEDIS Or bHasEnrollment Then
                                With .Item(oBenchmark.Benchmark & "_PCS")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Physical Component Benchmark Comparison"
                                    .Visible = True
                                End With
                                With .Item(oBenchmark.Benchmark & "_MCS")
                                    .ReadOnly = True
                                    .HeaderCell.ToolTipText = oBenchmark.Benchmark & " Mental Component Benchmark Comparison"
                                    .Visible = True
                                End With

                            End If

                        Next
                    End If
                    If oCurrentSurvey.SurveyType = "ACT" Then
                        With .Item("ACTSCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Asthma Control Test Score"
                        End With
                    End If
                    If oCurrentSurvey.SurveyType = "HIT6" Then
                        With .Item("HITSCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Headache Impact Test Score"
                        End With
                    End If
                    ' Each sleep survey type marks its own set of score columns read-only. The
                    ' 12-item revised type has the largest set, and it includes both index scores.
                    If oCurrentSurvey.SurveyType = "MOSSleep6" Or oCurrentSurvey.SurveyType = "MOSSleep6Revised2010" Then

                        With .Item("SLP_I6_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Problems Index 1 Score"
                        End With
                    End If
                    If oCurrentSurvey.SurveyType = "MOSSleep12" Then

                        With .Item("SLP_I6_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Problems Index 1 Score"
                        End With

                        With .Item("SLP_I9_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Problems Index 2 Score"
                        End With
                    End If
                    If oCurrentSurvey.SurveyType = "MOSSleep12Revised2010" Then
                        With .Item("SLP_D_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Disturbance Score"
                        End With
                        With .Item("SLP_SN_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Snoring Score"
                        End With
                        With .Item("SLP_SOB_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Shortness Of Breath Score"
                        End With
                        With .Item("SLP_ADQ_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Adequacy Score"
                        End With
                        With .Item("SLP_SM_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Somnolence Score"
                        End With

                        With .Item("SLP_I6_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Problems Index 1 Score"
                        End With

                        With .Item("SLP_I9_NBS")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Sleep Problems Index 2 Score"
                        End With

                        With .Item("SLPOP1")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Optimal Sleep Scale"
                        End With

                    End If
                    If oCurrentSurvey.SurveyType = "RIS6" Then
                        With .Item("RIS6SCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Rhinitis Impact Survey - 6 Score"
                        End With
                    End If
                    ' The pain impact columns are configured for the PIQ6 survey type and also for
                    ' any survey flagged HasPainEnhanced.
                    If oCurrentSurvey.SurveyType = "PIQ6" Or oCurrentSurvey.HasPainEnhanced Then

                        With .Item("PAINIMPACTSUMSCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Pain Impact Summary Score"
                        End With
                        With .Item("PAINIMPACTWMLSCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "Pain Impact WML Score"
                        End With
                    End If
                    If oCurrentSurvey.HasMHEnhanced Then
                        With .Item("MHEnhancedSCORE")
                            .ReadOnly = True
                            .HeaderCell.ToolTipText = "MH Enhanced Score"
                        End With
                    End If
                    ' These member columns exist only when the Member join was part of the query.
                    If oCurrentProject.CollectMemberInfoFlag Then
                        .Item("UserID").HeaderCell.ToolTipText = "Unique Identifier for the Respondent"
                        .Item("FirstName").HeaderCell.ToolTipText = "First Name of the Respondent"
                        .Item("MiddleName").HeaderCell.ToolTipText = "Middle Name of the Respondent"
                        .Item("LastName").HeaderCell.ToolTipText = "Last Name of the Respondent"
                        .Item("Gender").HeaderCell.ToolTipText = "Gender of the Respondent"
                        .Item("DateOfBirth").HeaderCell.ToolTipText = "Date of Birth of the Respondent"
                    End If
                End With

                'we are going to parse the XML file for the current survey and make text for the question (for hover text) element accessible
                'so that tooltips can be set for the columns. 

                Dim xDoc As New XmlDocument
                ' Without a resolver, no external DTDs or entities are fetched while the survey's
                ' XML configuration loads.
                xDoc.XmlResolver = Nothing
                ' The base path and file name are joined directly, so sXMLConfigBasePath must end
                ' with a path separator.
                xDoc.Load(sXMLConfigBasePath & oCurrentSurvey.XMLConfig)
                ' GetItemNode resolves each ITEM node's name attribute to the item's definition.
                ' The text built for it becomes the tooltip of the grid column whose name equals
                ' ItemName.
                nNodes = xDoc.SelectNodes("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/ITEMS/ITEM")
                For iCount = 0 To nNodes.Count - 1
                    oItem = New Item
                    oNode = nNodes.Item(iCount)
                    oItem = GetItemNode(GetXmlAttribute(oNode, "name"))
                    sStemText = String.Empty
                    sItemText = String.Empty
                    ' The stem, when present, goes on its own line above the numbered item text,
                    ' for example 'stem' then '3) item text'.
                    sStemText = oItem.ItemStem.StemText
                    sItemText = String.Concat(oItem.ItemNumber, ") ", oItem.ItemText)


                    If Not sStemText = String.Empty Then
                        sItemText = sStemText & ControlChars.CrLf & sItemText
                    End If
                    ' The emphasis markers are removed, and the recall placeholders are replaced
                    ' with the current survey's recall period texts.
                    sItemText = sItemText.Replace("[EMPHASIZE]", String.Empty)
                    sItemText = sItemText.Replace("[ENDEMPHASIZE]", String.Empty)
                    sItemText = sItemText.Replace("[RECALL_TEXT]", oCurrentSurvey.RecallPeriodText)
                    sItemText = sItemText.Replace("[HT_RECALL_TEXT]", oCurrentSurvey.HT_RecallPeriodText)

                    ' A blank line separates the question from its list of responses.
                    sItemText = String.Concat(sItemText, ControlChars.CrLf, ControlChars.CrLf)

                    For Each oResponse In oItem.Responses

                        ' Each response becomes a line with its value. Example: response text
                        ' 'Yes,<br/>always' with value 1 adds '- Yes, always (Response value 1)'.
                        sItemText = String.Concat(sItemText, "- ", oResponse.ResponseText.Replace("<br/>", " "), " (Response value ", CStr(oResponse.Value), ")", ControlChars.CrLf)
                        sItemText = sItemText.Replace("[HT_RECALL_TEXT]", oCurrentSurvey.HT_RecallPeriodText)
                        ' The double-space collapse runs over all the text built so far, once per
                        ' response. Each pass turns a run of three spaces into two, so longer runs
                        ' shrink across several responses.
                        sItemText = Replace(sItemText, "  ", " ")


                    Next
                    ' An item with no grid column of the same name makes this line fail, and the
                    ' outer Catch reports that as a load error.
                    Me.DataGridView1.Columns(oItem.ItemName).ToolTipText = sItemText
                Next

                .Refresh()

            End With
            Try
                ' The connection is normally closed by now, because Fill closed it. The empty
                ' Catch keeps a close error from being reported as a load failure.
                cn.Close()
            Catch ex As Exception
            End Try

        Catch Sqlex As Exception
            ' A failure in the query, the column setup or the XML tooltips ends up here. The grid
            ' keeps whatever was bound before the failure.
            MsgBox("An error has occured while selecting your survey data.  The error encountered was as follows:" & vbCrLf & _
                    vbCrLf & Sqlex.Message & vbCrLf & vbCrLf & "Please check the file and try again.", , "Unable to select survey data")
        End Try
        ' This runs after both success and failure, so the count always reflects what the grid
        ' currently shows.
        lblTotalSurveys.Text = DataGridView1.RowCount.ToString
    End Sub


#End Region

#End Region

#Region "Public Methods"
    ''' This method initializes the project in the form.  
    Public Sub IntializeProjectMainForm()
        ' This is called on load and on every GotFocus. It reads only the global current project
        ' and survey, so other forms can change those and have the labels follow.
        Dim sMDE As String = String.Empty
        Dim bHasMDE As Boolean = False
        Dim bHasCredits As Boolean = False
        lblProjectName.Text = oCurrentProject.ProjectName
        lblSurveyName.Text = oCurrentProject.SurveyName
        lblNormSet.Text = oCurrentProject.NormSet
        lblRecallPeriod.Text = oCurrentSurvey.RecallPeriodName


        ' This switch reads oCurrentSurvey.SurveyID, while the grid code reads
        ' oCurrentProject.SurveyID. Both must refer to the same survey for the benchmark label and
        ' the benchmark columns to agree.
        Select Case oCurrentSurvey.SurveyID
            Case 2, 4, 11, 12, 13, 14
                lblBenchmarkLabel.Visible = True
                lblBenchmarks.Visible = True
                lblBenchmarks.Text = oCurrentProject.ProjectBenchmarks.GetDelimetedBenchmarkList


            Case Else
                lblBenchmarkLabel.Visible = False
                lblBenchmarks.Visible = False

        End Select
        lblMDE.Text = oCurrentProject.ScoringMethodName

        If oCurrentProject.CollectMemberInfoFlag Then
            lblCollectMemberInfo.Text = "Yes"
        Else
            lblCollectMemberInfo.Text = "No"
        End If
        ' Example: with both options on, the label reads 'Medical Expenditure,Additional PCS and
        ' MCS Scores using alternative method'. With neither, it reads 'None'.
        If oCurrentProject.MedicalExpenditureFlag = True Then sMDE = "Medical Expenditure"
        If oCurrentProject.IncludeObliqueFlag Then
            If sMDE.Length = 0 Then
                sMDE = "Additional PCS and MCS Scores using alternative method"
            Else
                sMDE = sMDE & "," & "Additional PCS and MCS Scores using alternative method"
            End If

        End If
        If sMDE.Length = 0 Then
            lblScoringOptions.Text = "None"
        Else
            lblScoringOptions.Text = sMDE
        End If
        If oCurrentProject.ScoringMethodID > 0 Then
            bHasMDE = True
        End If
        bHasCredits = HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, bHasMDE)
        If bHasCredits And oCurrentProject.MedicalExpenditureFlag Then  ' check to see if checkbox value exists
            bHasCredits = HasCreditsForProductID(7, 1, False)
        End If
        ' This method only ever sets Enabled to False, so a refresh on GotFocus cannot turn a
        ' report button back on.
        If GetSurveyAttribute("individual", "REPORTS") = "no" Then btnRespondentReports.Enabled = False
        If GetSurveyAttribute("aggregate", "REPORTS") = "no" Then btnAggregateReports.Enabled = False
        ' This is a single-line If with an Else If. The DQE button is disabled when the 'dqe'
        ' attribute is 'no'; otherwise it is disabled when HasDQEReportForSurveyID finds no DQE
        ' report for the survey.
        If GetSurveyAttribute("dqe", "REPORTS") = "no" Then btnDQEMDEReports.Enabled = False Else If Not HasDQEReportForSurveyID(oCurrentProject.SurveyID) Then btnDQEMDEReports.Enabled = False
        If oCurrentSurvey.HasSurveyForm = False Then btnSurveyForm.Enabled = False

    End Sub

#End Region

End Class
