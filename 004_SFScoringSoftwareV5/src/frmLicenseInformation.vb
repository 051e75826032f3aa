' Reads a license key through QMLicensingV2 and shows each product's credits and feature
' entitlements in a grid. The form's Load handler calls ShowLicenses. ShowLicenses fetches the
' key, empties the grid and adds a header row, then survey rows, then benchmark rows, each through
' AddLicenseRow. AddLicenseRow styles the new row, turns "True"/"False" into "Yes"/"No" and greys
' out "N/A" cells and exhausted products. Option Compare Text makes every string comparison here
' case-insensitive.
Option Compare Text
Imports QMLicensingV2
Public Class frmLicenseInformation

    ''' <summary>
    ''' Passed to GetLicenseKey each time ShowLicenses runs.
    ''' </summary>
    Private p_AuthToken As String = "YOUR-LICENSE-AUTH-TOKEN"


    ''' <summary>
    ''' Appends one row and fills its cells by column name, so the grid must define Product,
    ''' Credits, MDE, UtilityIndex, RCI, DQEReport and Installed columns. The header flag gives a
    ''' bold row on the control colour, and the benchmark flag greys only the Credits cell.
    ''' </summary>
    Private Sub AddLicenseRow(ByVal product As String, ByVal credits As String, ByVal MDE As String, _
                              ByVal utilityIndex As String, ByVal RCI As String, _
                              ByVal DQEReport As String, ByVal Installed As String, _
                              Optional ByVal isHeaderRow As Boolean = False, _
                              Optional ByVal isBenchmarkRow As Boolean = False)

        Dim rowIndex As Integer = -1

        dgDataGrid.Rows.Add()
        ' Relies on Rows.Add having appended the new row at the end, so the last index is taken as
        ' that row.
        rowIndex = dgDataGrid.Rows.Count - 1

        If (isHeaderRow) Then
            dgDataGrid.Rows(rowIndex).DefaultCellStyle.BackColor = SystemColors.Control
            dgDataGrid.Rows(rowIndex).DefaultCellStyle.ForeColor = Color.Black
            dgDataGrid.Rows(rowIndex).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Bold, GraphicsUnit.Point, 0)
        Else
            dgDataGrid.Rows(rowIndex).DefaultCellStyle.BackColor = Color.White
            If (Not isBenchmarkRow) Then
                ' Only product rows reach CInt, so their credits must be an integer string or CInt
                ' throws. For example, "0" or "-3" greys the whole row, while "5" keeps the
                ' default text colour.
                If (CInt(credits) <= 0) Then
                    dgDataGrid.Rows(rowIndex).DefaultCellStyle.ForeColor = Color.LightGray
                End If
            Else
                ' Benchmark rows pass "N/A" as credits, which CInt would reject, so they skip the
                ' numeric check and grey just that cell.
                dgDataGrid.Rows(rowIndex).Cells("Credits").Style.ForeColor = Color.LightGray
            End If
        End If

        dgDataGrid.Rows(rowIndex).Cells("Product").Value = product
        dgDataGrid.Rows(rowIndex).Cells("Credits").Value = credits
        ' Cell values are set after styling, and only the five flag columns go through
        ' ConvertBoolToText. Product names and credit counts are stored as given.
        dgDataGrid.Rows(rowIndex).Cells("MDE").Value = ConvertBoolToText(MDE)
        dgDataGrid.Rows(rowIndex).Cells("UtilityIndex").Value = ConvertBoolToText(utilityIndex)
        dgDataGrid.Rows(rowIndex).Cells("RCI").Value = ConvertBoolToText(RCI)
        dgDataGrid.Rows(rowIndex).Cells("DQEReport").Value = ConvertBoolToText(DQEReport)
        dgDataGrid.Rows(rowIndex).Cells("Installed").Value = ConvertBoolToText(Installed)

        ' Any flag cell the product does not offer is passed as "N/A" and shown greyed. Header
        ' labels such as "MDE" never equal "N/A", so they stay black.
        If (MDE = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("MDE").Style.ForeColor = Color.LightGray
        End If
        If (utilityIndex = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("UtilityIndex").Style.ForeColor = Color.LightGray
        End If
        If (RCI = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("RCI").Style.ForeColor = Color.LightGray
        End If
        If (RCI = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("RCI").Style.ForeColor = Color.LightGray
        End If
        If (DQEReport = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("DQEReport").Style.ForeColor = Color.LightGray
        End If
        If (Installed = "N/A") Then
            dgDataGrid.Rows(rowIndex).Cells("Installed").Style.ForeColor = Color.LightGray
        End If

    End Sub

    ''' <summary>
    ''' Because of Option Compare Text, "TRUE" or "false" match as well. Anything else, including
    ''' "N/A" and header labels, is returned unchanged.
    ''' </summary>
    Private Function ConvertBoolToText(ByVal boolString As String) As String
        Dim ret As String = String.Empty
        Select Case boolString
            Case "True"
                ret = "Yes"
            Case "False"
                ret = "No"
            Case Else
                ret = boolString
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' The grid is filled as soon as the form loads.
    ''' </summary>
    Private Sub LicenseManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowLicenses()
    End Sub

    Public Sub ShowLicenses()
        Dim licenseKey As New QMLicensingV2.LicenseKey
        ' Fills the key object before any of its credit or flag properties are read below.
        licenseKey.GetLicenseKey(p_AuthToken, QMLicenseTypes.LicenseBySoftware)

        ' The current cell is dropped before clearing, and again after refilling, so the grid ends
        ' with no current cell. Because the rows are cleared first, ShowLicenses can be called
        ' again to refresh without duplicating rows.
        dgDataGrid.CurrentCell = Nothing
        dgDataGrid.Rows.Clear()

        ' Add the header row
        AddLicenseRow("Product", "# Credits", "MDE", "Utility Index", "RCI", "DQE, MDE Report", "Installed", True, False)

        ' Add the product licenses.
        AddLicenseRow("SF-8 Health Survey", licenseKey.SF8Credits.ToString, licenseKey.SF8MDE.ToString, "N/A", "N/A", licenseKey.SF8DQEReport.ToString, "N/A", False, False)
        ' Products without MDE, utility index, RCI or report features pass "N/A" for those
        ' columns, which AddLicenseRow greys.
        AddLicenseRow("SF-10 Health Survey for Children", licenseKey.SF10R1Credits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("SF-12 Health Survey", licenseKey.SF12v1Credits.ToString, licenseKey.SF12v1MDE.ToString, licenseKey.SF12v1UtilityIndex.ToString, "N/A", licenseKey.SF12v1DQEReport.ToString, "N/A", False, False)
        AddLicenseRow("SF-12v2 Health Survey", licenseKey.SF12v2Credits.ToString, licenseKey.SF12v2MDE.ToString, licenseKey.SF12v2UtilityIndex.ToString, "N/A", licenseKey.SF12v2DQEReport.ToString, "N/A", False, False)
        AddLicenseRow("SF-36 Health Survey", licenseKey.SF36v1Credits.ToString, licenseKey.SF36v1MDE.ToString, licenseKey.SF36v1UtilityIndex.ToString, licenseKey.SF36v1RCI.ToString, licenseKey.SF36v1DQEReport.ToString, "N/A", False, False)
        AddLicenseRow("SF-36v2 Health Survey", licenseKey.SF36v2Credits.ToString, licenseKey.SF36v2MDE.ToString, licenseKey.SF36v2UtilityIndex.ToString, licenseKey.SF36v2RCI.ToString, licenseKey.SF36v2DQEReport.ToString, "N/A", False, False)
        AddLicenseRow("Medical Expenditure", licenseKey.MedicalExpenditureCredits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("MH Enhanced", licenseKey.MHEnhancedCredits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)

        AddLicenseRow("Pain Impact Questionnaire (PIQ-6) / Pain Enhanced", licenseKey.PIQ6Credits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("Asthma Control Test (ACT)", licenseKey.ACTCredits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("Headache Impact Test (HIT-6)", licenseKey.HIT6Credits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("Rhinitis Impact Survey (RIS-6)", licenseKey.RIS6Credits.ToString, "N/A", "N/A", "N/A", "N/A", "N/A", False, False)

        AddLicenseRow("MOS 6-Item Sleep Scale", licenseKey.MOSSleep6Credits.ToString, licenseKey.MOSSleep6MDE.ToString, "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("MOS 12-Item Sleep Scale", licenseKey.MOSSleep12Credits.ToString, licenseKey.MOSSleep12MDE.ToString, "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("MOS 6-Item Sleep Scale - Revised 2010", licenseKey.MOSSleep6Revised2010Credits.ToString, licenseKey.MOSSleep6Revised2010MDE.ToString, "N/A", "N/A", "N/A", "N/A", False, False)
        AddLicenseRow("MOS 12-Item Sleep Scale - Revised 2010", licenseKey.MOSSleep12Revised2010Credits.ToString, licenseKey.MOSSleep12Revised2010MDE.ToString, "N/A", "N/A", "N/A", "N/A", False, False)

        ' Benchmark rows carry their entitlement only in the Installed column, shown as Yes/No.
        ' The final True flag keeps them off the integer credits path.
        AddLicenseRow("Anxiety All Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.AnxietyAllBenchmarks.ToString, False, True)
        AddLicenseRow("Arthritis Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.ArthritisBenchmarks.ToString, False, True)
        AddLicenseRow("Asthma Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.AsthmaBenchmarks.ToString, False, True)
        AddLicenseRow("Cardio Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.CardioBenchmarks.ToString, False, True)
        AddLicenseRow("COPD Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.COPDBenchmarks.ToString, False, True)
        AddLicenseRow("Depression Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.DepressionBenchmarks.ToString, False, True)
        AddLicenseRow("Diabetes Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.DiabetesBenchmarks.ToString, False, True)
        AddLicenseRow("Migraine Benchmarks", "N/A", "N/A", "N/A", "N/A", "N/A", licenseKey.MigraineBenchmarks.ToString, False, True)

        dgDataGrid.CurrentCell = Nothing

    End Sub

    ''' <summary>
    ''' Only closes the form. The grid is rebuilt from the key on the next load.
    ''' </summary>
    Private Sub btnCloseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseInfo.Click
        Me.Close()
    End Sub

End Class
