' Lists the current project's survey records in a grid and opens the respondent, provider or
' benchmark reports for the row the user clicks. On load, one SQL query joins SurveyData with
' Member, adding score columns for the current survey type. The results go into a DataTable bound
' through a BindingSource, and View button columns are inserted before the data columns. The click
' handler reads the clicked column's Name, and header text for benchmarks, plus the row's
' SystemRecordID, then passes them to the report browser form. Option Compare Text makes every =
' and Select Case string match here case-insensitive.
Option Compare Text

Imports System.Globalization
Imports System.Data.SqlServerCe

Public Class frmReport

    ''' <summary>
    ''' Replaced with a connection to the project file each time the grid is initialized; the
    ''' adapter opens and closes it during Fill.
    ''' </summary>
    Dim cn As New SqlServerCe.SqlCeConnection
    Dim cmd As New SqlServerCe.SqlCeCommand
    Dim dataReader As SqlServerCe.SqlCeDataReader
    Dim dataAdapter As SqlServerCe.SqlCeDataAdapter
    ''' <summary>
    ''' Holds the filled DataTable that the grid is bound to.
    ''' </summary>
    Dim bindingSource1 As BindingSource

    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Can have a parameter that refers to the type of report needed to load.
        ' Load HealthSurveyDS, and initialize data grid view.

        InitializeReportDataGridView()

    End Sub

    ''' <summary>
    ''' Runs on every activation, so the form is maximized again even after the user restores or
    ''' resizes it.
    ''' </summary>
    Private Sub frmReport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Enforce that window always in the same state.
        Me.WindowState = FormWindowState.Maximized

    End Sub

    Private Sub frmReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            Case Keys.F1
                Help.ShowHelpIndex(Me, modMain.sHelpPath)            'displays help file

            ' Marking these keys handled stops further processing, so refresh and
            ' browser-navigation keys do nothing on this form.
            Case Keys.F5, Keys.BrowserBack, Keys.BrowserFavorites, Keys.BrowserForward, Keys.BrowserHome, Keys.BrowserRefresh, Keys.BrowserSearch, Keys.BrowserStop
                e.Handled = True                                    ' Disables F5 (Refresh form).

        End Select

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Every benchmark button column shares the Name "BenchmarkReport", so the header text is the
    ''' only way to tell which benchmark was clicked.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

        Dim sReportType As String = String.Empty
        Dim sSpecialFunction As String = String.Empty
        Dim sColumnName As String = DataGridView1.Columns(e.ColumnIndex).Name
        Dim sColumnHeaderText As String = DataGridView1.Columns(e.ColumnIndex).HeaderText
        ' RowIndex -1 is the header row, which has no record to report on.
        If e.RowIndex = -1 Then Exit Sub

        Select Case sColumnName
            Case "ViewReport"
                sReportType = "respondent"
            Case "ViewProvider"
                sReportType = "provider"

            Case "BenchmarkReport"
                sReportType = "respondent"
                ' The header is built as Benchmark & " Report", so a header of "Norms Report"
                ' becomes "Norms" after the replace and trim.
                sSpecialFunction = sColumnHeaderText.Replace("Report", "").Trim
            ' Clicks on data cells fall through here and open nothing.
            Case Else
                Exit Sub
        End Select

        Dim sProjectId As String = modMain.oCurrentProject.ProjectID.ToString
        ' The record comes from the clicked row (e.RowIndex), and is
        ' read by column name, so SystemRecordID must stay in the grid even while hidden.
        Dim sSystemRecordId As String = Me.DataGridView1.Rows(e.RowIndex).Cells("SystemRecordID").Value.ToString
        Dim sProjectPath As String = modMain.oCurrentProject.ProjectPath

        frmRespondentReportWebBrowser.loadDisplayReport(sProjectId, sSystemRecordId, sProjectPath, sReportType, sSpecialFunction)
        frmRespondentReportWebBrowser.BringToFront()

    End Sub

    ''' <summary>
    ''' Draws a 1-based row number in each row header, so row index 0 shows "1", placed 20 pixels
    ''' right of and 4 pixels below the row's top-left corner.
    ''' </summary>
    Private Sub dataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint

        Using brush As SolidBrush = New SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)

            e.Graphics.DrawString((e.RowIndex + 1).ToString(CultureInfo.CurrentUICulture), DataGridView1.RowHeadersDefaultCellStyle.Font, brush, e.RowBounds.Location.X + 20, e.RowBounds.Location.Y + 4)

        End Using

    End Sub


    ''' <summary>
    ''' Builds the query, fills and binds the table, inserts the button columns at the left, and
    ''' then hides columns by name. Columns can only be hidden this way after binding, once
    ''' AutoGenerateColumns has created them from the table.
    ''' </summary>
    Private Sub InitializeReportDataGridView()

        Dim iColumnIndex As Integer = 0

        Dim sSelectSql As String = "SELECT SurveyData.SystemRecordID, SurveyData.RecordID, " & _
        " SurveyData.SystemUserID, " & _
        " LastName, " & _
        " MiddleName," & _
        "FirstName , SurveyData.SurveyDate, DateOfBirth , Gender,  UserID "


        'Before adding in other columns

        Select Case modMain.oCurrentSurvey.SurveyType
            ' Option Compare Text makes these survey type matches case-insensitive. A survey type
            ' that matches no case adds no score column.
            Case "SF"
                sSelectSql = sSelectSql & ", PCS, MCS "
            Case "SF10"
                sSelectSql = sSelectSql & ", PHS, PSS "
            Case "ACT"
                sSelectSql = sSelectSql & ", ACTScore "
            Case "RIS6"
                sSelectSql = sSelectSql & ", RIS6Score "
            Case "HIT6"
                sSelectSql = sSelectSql & ", HITScore "
            Case "PIQ6"
                sSelectSql = sSelectSql & ", PAINIMPACTSUMSCORE, PAINIMPACTWMLSCORE "
            Case "MOSSleep6Revised2010"
                sSelectSql = sSelectSql & ", SLP_I6_NBS "
            Case "MOSSleep12Revised2010"
                sSelectSql = sSelectSql & ", SLP_I9_NBS "
        End Select

        ' These flags are checked on their own, after the type-specific columns, so enhanced score
        ' columns can be added to any survey type.
        If modMain.oCurrentSurvey.HasMHEnhanced = True Then
            sSelectSql = sSelectSql & ", MHEnhancedSCORE "
        End If
        If modMain.oCurrentSurvey.HasPainEnhanced = True Then
            sSelectSql = sSelectSql & ", PAINIMPACTSUMSCORE, PAINIMPACTWMLSCORE "
        End If

        'Pain

        'They want scores.

        sSelectSql = sSelectSql & " FROM SurveyData, Member" & _
        " WHERE Member.SystemUserID = SurveyData.SystemUserID" & _
        " ORDER BY SurveyData.SurveyDate ASC, SurveyData.CreateDate ASC"

        ' Add in default columns FirstName, MiddleNAme, And Last name and Survey Date and Create Date at least.
        ' These column names and the column order will need to taken from the SurveyTypeColumns and ProjectColumns table.



        Try
            ' The project path is used as the database file itself in the connection string.
            cn = New SqlServerCe.SqlCeConnection("Data Source=" & modMain.oCurrentProject.ProjectPath)
            dataAdapter = New SqlServerCe.SqlCeDataAdapter(sSelectSql, cn)
            Dim table As New DataTable
            ' The invariant locale makes the table's own string comparisons, sorting and filtering
            ' independent of the user's culture.
            table.Locale = System.Globalization.CultureInfo.InvariantCulture
            dataAdapter.Fill(table)

            'Except for the last Name.
            Try
                ' A value of only "," becomes empty. A value starting or ending with a comma is
                ' cut at its first comma, so "Smith," gives "Smith" and ",Smith" gives an empty
                ' string. Any exception inside this block is caught and ignored, and the table
                ' stays as filled.
                For Each oRow As DataRow In table.Rows
                    Dim value As String = oRow("name").ToString.Trim()
                    If value.Trim = "," Then
                        oRow("name") = String.Empty
                    ElseIf (value.Trim.EndsWith(",") Or value.Trim.StartsWith(",")) Then
                        oRow("name") = value.Remove(value.IndexOf(","))
                    End If
                Next

            Catch ex As Exception

            End Try

            bindingSource1 = New BindingSource
            bindingSource1.DataSource = table
            With DataGridView1
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AutoGenerateColumns = True
                .DataSource = bindingSource1

            End With

            Dim viewReportButtonColumn As New DataGridViewButtonColumn()
            With viewReportButtonColumn
                .HeaderText = "Respondent Report"
                .Name = "ViewReport"
                .Text = "View"
                .UseColumnTextForButtonValue = True
            End With

            DataGridView1.Columns.Insert(iColumnIndex, viewReportButtonColumn)

            Dim viewProviderButtonColumn As New DataGridViewButtonColumn()

            'Displayed only if user configured on Acitve Project form for this project.

            With viewProviderButtonColumn
                .HeaderText = "Medical Expenditure Provider Report"
                .Name = "ViewProvider"
                .Text = "View"
                .UseColumnTextForButtonValue = True
            End With

            ' Each later button goes one position to the right, so button columns keep their
            ' insertion order and the data columns follow them.
            iColumnIndex = iColumnIndex + 1
            DataGridView1.Columns.Insert(iColumnIndex, viewProviderButtonColumn)

            ' The provider column is always added but hidden when the flag is off, which keeps the
            ' benchmark columns at the same indexes either way.
            If modMain.oCurrentProject.MedicalExpenditureFlag = False Then
                DataGridView1.Columns(iColumnIndex).Visible = False
            End If

            'Don't want Benchmark Reports for these.
            If modMain.oCurrentSurvey.SurveyID = 11 Or modMain.oCurrentSurvey.SurveyID = 13 Or modMain.oCurrentSurvey.SurveyID = 12 Or modMain.oCurrentSurvey.SurveyID = 14 Then
                'Do nothing.

            Else


                'New Benchmarks:  This is controlled by the ProjectBenchmarks table. if there records there for the project then add the report for each one.
                For Each oProjectBenchmark As ProjectBenchmark In modMain.oCurrentProject.ProjectBenchmarks
                    ' One button column is added per project benchmark, so the number of benchmark
                    ' columns matches the project's ProjectBenchmarks count.
                    Dim BenchmarkReportButtonColumn As New DataGridViewButtonColumn()
                    With BenchmarkReportButtonColumn
                        .HeaderText = oProjectBenchmark.Benchmark & " Report"
                        .Name = "BenchmarkReport"
                        .Text = "View"
                        .UseColumnTextForButtonValue = True
                    End With
                    iColumnIndex = iColumnIndex + 1

                    DataGridView1.Columns.Insert(iColumnIndex, BenchmarkReportButtonColumn)

                Next

            End If

            With DataGridView1

                With .Columns

                    ' These IDs stay in the grid but hidden, because the click handler reads
                    ' SystemRecordID from the row by column name.
                    .Item("SystemUserID").Visible = False

                    .Item("SystemRecordID").Visible = False

                End With

                ' Columns are resized again here because the button columns were inserted after
                ' the first resize.
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .Refresh()

            End With

            'v4.0 Should only be displayed if user configured on Acitve Project form for this project.
            'Columns that can be enabled/disabled default no.

            Try

                ' Member detail columns are hidden when member info is not collected. Any error
                ' while hiding them is caught and ignored.
                If modMain.oCurrentProject.CollectMemberInfoFlag = False Then

                    With DataGridView1
                        With .Columns
                            .Item("UserID").Visible = False
                            .Item("Gender").Visible = False

                            .Item("FirstName").Visible = False
                            .Item("LastName").Visible = False
                            .Item("MiddleName").Visible = False
                            .Item("DateOfBirth").Visible = False

                        End With

                    End With

                End If

            Catch ex As Exception

            End Try


        Catch ex As SqlServerCe.SqlCeException
            ' Only SqlCeException errors reach this message; other exception types are not caught
            ' by this handler.
            MessageBox.Show("An error has occured while selecting your survey data. The specific error is:" & ex.Message)
        End Try

    End Sub

End Class
