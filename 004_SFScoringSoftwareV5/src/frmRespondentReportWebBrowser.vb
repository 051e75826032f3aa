' Shows a survey scoring report in an embedded web browser by pairing an HTML template on disk
' with a report model that loads the respondent's data. loadDisplayReport picks the template (a
' provider file, or one per oCurrentSurvey.ReportType), builds and loads the matching model, then
' starts navigation. When the page finishes, DocumentCompleted calls loadReportElements, which
' dispatches on the same ReportType to a per-survey fill routine. Each routine either reveals the
' page's error section, or writes values as "value" attributes and calls the page's RunReport
' script, or writes text, styles and image sources straight into the DOM. Option Compare Text
' makes every =, <> and Select Case string test here case-insensitive, but not String.Contains.
Option Compare Text

Imports System.Windows.Forms

Public Class frmRespondentReportWebBrowser
    ''' <summary>
    ''' There is one model per report type. loadDisplayReport builds the one that matches
    ''' oCurrentSurvey.ReportType afresh for each report; the others stay as constructed.
    ''' </summary>
    Private _SFSurveyReport As SFSurveyReport = New SFSurveyReport
    Private _SF10SurveyReport As SF10SurveyReport = New SF10SurveyReport
	Private _ACTSurveyReport As ACTSurveyReport = New ACTSurveyReport
	Private _RIS6SurveyReport As RIS6SurveyReport = New RIS6SurveyReport
	Private _SFMHSurveyReport As SFMHSurveyReport = New SFMHSurveyReport
    Private _SFPAINSurveyReport As SFPAINSurveyReport = New SFPAINSurveyReport
    ''' <summary>
    ''' One model serves both the 6-item and 12-item MOS Sleep report types;
    ''' loadMOSSleepReportElements asks the model through Is12ItemSurvey which variant was loaded.
    ''' </summary>
    Private _MOSSleepSurveyReport As MOSSleepRevised2010SurveyReport = New MOSSleepRevised2010SurveyReport

    ''' <summary>
    ''' Builds the designer controls, including the browser control and Close button, which
    ''' loadDisplayReport and the event handlers rely on.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing the form drops the report models held in its fields; a new report needs a new call
    ''' to loadDisplayReport.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' F1 opens the help index at the global sHelpPath. F5 and the browser navigation keys are
    ''' marked handled so they go no further. Every other key is left alone.
    ''' </summary>
    Private Sub frmRespondentReportWebBrowser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
			Case Keys.F1
                System.Windows.Forms.Help.ShowHelpIndex(Me, sHelpPath)
            Case Keys.F5, Keys.BrowserBack, Keys.BrowserFavorites, Keys.BrowserForward, Keys.BrowserHome, Keys.BrowserRefresh, Keys.BrowserSearch, Keys.BrowserStop
                e.Handled = True

        End Select

    End Sub

	''' <summary>
	''' Maximizes on load, so the report opens at full size inside its MDI parent.
	''' </summary>
	Private Sub frmRespondentReportWebBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Me.WindowState = FormWindowState.Maximized

	End Sub

	''' <summary>
	''' Fires after the template passed to Navigate has loaded. Only then can GetElementById find
	''' the template's elements, which is why filling happens here and not right after Navigate.
	''' </summary>
	Private Sub oMemberSurveyReportBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles oMemberSurveyReport_Browser.DocumentCompleted

		loadReportElements(oMemberSurveyReport_Browser.Document)

	End Sub

	''' <summary>
	''' Entry point for showing a report. sReportType chooses the template family: "provider", or
	''' anything else (the SF routine later checks the model for "respondent").
	''' oCurrentSurvey.ReportType chooses the survey-specific template and model. benchmarkType
	''' reaches only the SF model. The model is fully loaded before Navigate, so it is ready when
	''' DocumentCompleted reads it. Because oCurrentSurvey is global and read again in
	''' loadReportElements, its ReportType must not change between this call and the end of page
	''' loading.
	''' </summary>
	Public Sub loadDisplayReport(ByVal ProjectID As String, ByVal SystemRecordID As String, ByVal DataSource As String, ByVal sReportType As String, Optional ByVal benchmarkType As String = "")
        Dim sReportFile As String = String.Empty
        Dim sFormTitle As String = String.Empty
        ' Under Option Compare Text, "Provider" or "PROVIDER" also picks the provider template,
        ' whatever the survey type.
        Select Case sReportType
            Case "provider"
                ' The setting is concatenated directly onto the application folder, so it must
                ' start with a path separator, like the literal "\reports\..." paths below.
                sReportFile = My.Application.Info.DirectoryPath & My.Settings.ProviderReport
                sFormTitle = "Provider Report"
            Case Else
                ' Any report kind other than provider picks its template by the survey's
                ' ReportType. A type with no case here leaves sReportFile as String.Empty.
                Select Case oCurrentSurvey.ReportType
                    Case "SF"
                        sReportFile = My.Application.Info.DirectoryPath & My.Settings.RespondentReport
                    Case "SF10"
                        sReportFile = My.Application.Info.DirectoryPath & "\reports\SF10Report.htm"
                    Case "ACT"
                        sReportFile = My.Application.Info.DirectoryPath & "\reports\ACTReportForScoringSoftware.htm"
                    Case "RIS6"
                        sReportFile = My.Application.Info.DirectoryPath & "\reports\RIS6ReportForScoringSoftware.htm"
					' HIT6 and PIQ6 get no template path here and have no branch in the model
					' Select below or in loadReportElements, so no model is loaded and no fill
					' routine runs for them.
					Case "HIT6", "PIQ6"

					Case "SFMH"
						sReportFile = My.Application.Info.DirectoryPath & "\reports\sfmh\SFMHReportForScoringSoftware.htm"
                    Case "SFPAIN"
                        sReportFile = My.Application.Info.DirectoryPath & "\reports\sfpain\SFPainReportForScoringSoftware.htm"
                    Case "MOSSleep6Revised2010", "MOSSleep12Revised2010"
                        sReportFile = My.Application.Info.DirectoryPath & "\reports\MOSSleep\MOSSleepRevised2010.htm"
                End Select
                ' Every non-provider report gets this base title. The SF and SF10 fill routines
                ' later put " SurveyName " in front, e.g. " X Respondent Report" for a survey
                ' named X.
                sFormTitle = "Respondent Report"
        End Select
        ' The title is set before the page loads; the fill routines build on this value and do not
        ' replace it.
        Me.Text = sFormTitle

        '*** Load the model with the sReportType 
        Select Case oCurrentSurvey.ReportType
            ' Each call replaces the model for the active type with a new instance, so nothing
            ' from an earlier report shown in this form carries over. Models for other types keep
            ' whatever they held. No model is built for types without a case here.
            Case "SF"
                _SFSurveyReport = New SFSurveyReport
                ' Only the SF model receives benchmarkType; loadSFReportElements switches between
                ' norm-comparison and condition-benchmark output on the model's BenchmarkType.
                _SFSurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType, benchmarkType)
                ' ReportType is set after LoadReport. loadSFReportElements reads it to choose
                ' between the respondent-only sections and the medical expenditure sections.
                _SFSurveyReport.ReportType = sReportType
            Case "SF10"
                _SF10SurveyReport = New SF10SurveyReport
                _SF10SurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _SF10SurveyReport.ReportType = sReportType
            Case "ACT"
                _ACTSurveyReport = New ACTSurveyReport
                _ACTSurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _ACTSurveyReport.ReportType = sReportType
            Case "RIS6"
                _RIS6SurveyReport = New RIS6SurveyReport
                _RIS6SurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _RIS6SurveyReport.ReportType = sReportType
            Case "SFMH"
                _SFMHSurveyReport = New SFMHSurveyReport
                _SFMHSurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _SFMHSurveyReport.ReportType = sReportType
            Case "SFPAIN"
                _SFPAINSurveyReport = New SFPAINSurveyReport
                _SFPAINSurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _SFPAINSurveyReport.ReportType = sReportType
            ' Both MOS Sleep variants share one model type and one template; the model tells the
            ' two apart.
            Case "MOSSleep6Revised2010", "MOSSleep12Revised2010"
                _MOSSleepSurveyReport = New MOSSleepRevised2010SurveyReport
                _MOSSleepSurveyReport.LoadReport(ProjectID, SystemRecordID, DataSource, sReportType)
                _MOSSleepSurveyReport.ReportType = sReportType
        End Select

        ' Navigate returns before the page is loaded. The element filling runs later in the
        ' DocumentCompleted handler, not here.
        oMemberSurveyReport_Browser.Navigate(sReportFile)
		' The form becomes a child of the global main MDI window before it is shown, so it opens
		' inside that window.
		Me.MdiParent = frmMDIMain
		Me.Show()

	End Sub

	''' <summary>
	''' Fills the ACT template with hidden "value" attributes and then calls the page's RunReport
	''' script, which builds the visible report from them. If the model failed to load, only the
	''' error section is revealed with the model's message, and RunReport is not called.
	''' </summary>
	Private Sub loadACTReportElements(ByVal oSurveyReport As ACTSurveyReport, ByVal oDocument As HtmlDocument)

		If oSurveyReport.LoadErrorEncountered Then

			' Setting the inline style reveals the error block, which the template hides by
			' default; the rest of the template is left as it is.
			oDocument.GetElementById("ErrorSection").Style = "display: block;"
			oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

		Else

			' SetAttribute takes a string, so the score is converted to text with the current
			' culture.
			oDocument.GetElementById("Score").SetAttribute("value", oSurveyReport.CurrentACTScore)
			oDocument.GetElementById("ReportDate").SetAttribute("value", oSurveyReport.ReportDate.ToShortDateString)
			' The value holds bold tags as plain text; how they render depends on the page's
			' RunReport script.
			oDocument.GetElementById("ReportDateText").SetAttribute("value", "<b>Today's Date</b>: " & Today.ToShortDateString)
			oDocument.GetElementById("MemberName").SetAttribute("value", oSurveyReport.FullName)
			oDocument.GetElementById("UserID").SetAttribute("value", oSurveyReport.UserID)
			oDocument.GetElementById("RecordID").SetAttribute("value", oSurveyReport.RecordID)
			oDocument.GetElementById("ScoreLabel").SetAttribute("value", oSurveyReport.ScoreLabel)
            oDocument.GetElementById("InterpText").SetAttribute("value", oSurveyReport.InterpText)
			oDocument.GetElementById("QInterpText").SetAttribute("value", oSurveyReport.QInterpText)
			oDocument.GetElementById("ColData").SetAttribute("value", oSurveyReport.ColData)
			' RunReport has to come after every SetAttribute call, since the script reads the
			' values at the moment it runs.
			oDocument.InvokeScript("RunReport")

		End If

	End Sub

    ''' <summary>
    ''' Same value-then-RunReport pattern as the ACT routine, with an error fallback that reveals
    ''' only the error section. Is12ItemSurvey chooses the subtitle and whether the extra
    ''' second-page scale values are sent.
    ''' </summary>
    Private Sub loadMOSSleepReportElements(ByVal oSurveyReport As MOSSleepRevised2010SurveyReport, ByVal oDocument As HtmlDocument)

        If oSurveyReport.LoadErrorEncountered Then

            oDocument.GetElementById("ErrorSection").Style = "display: block;"
            oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

        Else

            ' The title is a fixed literal here, not the model's survey name, unlike the SFMH and
            ' SFPAIN routines.
            oDocument.GetElementById("ReportTitle").SetAttribute("value", "MOS Sleep Scale")
            If oSurveyReport.Is12ItemSurvey Then
                oDocument.GetElementById("ReportSubTitle").SetAttribute("value", "(12 Item - Revised 2010)")
            Else
                oDocument.GetElementById("ReportSubTitle").SetAttribute("value", "(6 Item - Revised 2010)")
            End If

            oDocument.GetElementById("MemberName").SetAttribute("value", oSurveyReport.FullName)
            oDocument.GetElementById("UserID").SetAttribute("value", oSurveyReport.UserID)
            oDocument.GetElementById("ReportDate").SetAttribute("value", oSurveyReport.ReportDate.ToShortDateString)
            oDocument.GetElementById("RecordID").SetAttribute("value", oSurveyReport.RecordID)

            ' SurveyDate is sent separately from ReportDate, and both are formatted with the
            ' current culture's short date pattern.
            oDocument.GetElementById("SurveyDate").SetAttribute("value", oSurveyReport.SurveyDate.ToShortDateString)

            oDocument.GetElementById("SleepProblemsScore").SetAttribute("value", oSurveyReport.CurrentSleepScore)
            oDocument.GetElementById("SleepProblemsScoreLabel").SetAttribute("value", oSurveyReport.SleepProblemsScoreLabel)
            oDocument.GetElementById("SleepProblemsScoreHistory").SetAttribute("value", oSurveyReport.SleepProblemsScoreHistory)
            oDocument.GetElementById("QInterpText").SetAttribute("value", oSurveyReport.QInterpText)
            oDocument.GetElementById("InterpText").SetAttribute("value", oSurveyReport.InterpText)

            ' Only the 12-item survey sets HasSecondPage to "true" and fills the extra scales; for
            ' the 6-item survey these elements keep whatever the template put in them.
            If oSurveyReport.Is12ItemSurvey Then
                oDocument.GetElementById("HasSecondPage").SetAttribute("value", "true")
                ' Each extra scale sends four values: current score, its text, the previous score
                ' and the change, in the same order for each scale.
                oDocument.GetElementById("SleepDisturbanceScore").SetAttribute("value", oSurveyReport.CurrentSleepDisturbanceScore)
                oDocument.GetElementById("SleepDisturbanceScoreText").SetAttribute("value", oSurveyReport.SleepDisturbanceScoreText)
                oDocument.GetElementById("SleepDisturbanceScorePrevious").SetAttribute("value", oSurveyReport.PreviousSleepDisturbanceScore)
                oDocument.GetElementById("SleepDisturbanceScoreChange").SetAttribute("value", oSurveyReport.SleepDisturbanceScoreChange)

                oDocument.GetElementById("SnoringScore").SetAttribute("value", oSurveyReport.CurrentSnoringScore)
                oDocument.GetElementById("SnoringScoreText").SetAttribute("value", oSurveyReport.SnoringScoreText)
                oDocument.GetElementById("SnoringScorePrevious").SetAttribute("value", oSurveyReport.PreviousSnoringScore)
                oDocument.GetElementById("SnoringScoreChange").SetAttribute("value", oSurveyReport.SnoringScoreChange)

                oDocument.GetElementById("ShortnessOfBreathScore").SetAttribute("value", oSurveyReport.CurrentShortnessOfBreathScore)
                oDocument.GetElementById("ShortnessOfBreathScoreText").SetAttribute("value", oSurveyReport.ShortnessOfBreathScoreText)
                oDocument.GetElementById("ShortnessOfBreathScorePrevious").SetAttribute("value", oSurveyReport.PreviousShortnessOfBreathScore)
                oDocument.GetElementById("ShortnessOfBreathScoreChange").SetAttribute("value", oSurveyReport.ShortnessOfBreathScoreChange)

                oDocument.GetElementById("SleepAdequacyScore").SetAttribute("value", oSurveyReport.CurrentSleepAdequacyScore)
                oDocument.GetElementById("SleepAdequacyScoreText").SetAttribute("value", oSurveyReport.SleepAdequacyScoreText)
                oDocument.GetElementById("SleepAdequacyScorePrevious").SetAttribute("value", oSurveyReport.PreviousSleepAdequacyScore)
                oDocument.GetElementById("SleepAdequacyScoreChange").SetAttribute("value", oSurveyReport.SleepAdequacyScoreChange)

                oDocument.GetElementById("SleepSomnolenceScore").SetAttribute("value", oSurveyReport.CurrentSleepSomnolenceScore)
                oDocument.GetElementById("SleepSomnolenceScoreText").SetAttribute("value", oSurveyReport.SleepSomnolenceScoreText)
                oDocument.GetElementById("SleepSomnolenceScorePrevious").SetAttribute("value", oSurveyReport.PreviousSleepSomnolenceScore)
                oDocument.GetElementById("SleepSomnolenceScoreChange").SetAttribute("value", oSurveyReport.SleepSomnolenceScoreChange)

                ' Sleep quantity sends current, text and previous values but has no change value,
                ' unlike the five scales above it.
                oDocument.GetElementById("SleepQuantityScore").SetAttribute("value", oSurveyReport.CurrentSleepQuantity)
                oDocument.GetElementById("SleepQuantityScoreText").SetAttribute("value", oSurveyReport.SleepQuantityText)
                oDocument.GetElementById("SleepQuantityScorePrevious").SetAttribute("value", oSurveyReport.PreviousSleepQuantity)
            End If

            ' Runs for both variants, after the optional second-page values have been written.
            oDocument.InvokeScript("RunReport")

        End If

    End Sub

	''' <summary>
	''' Dispatches the loaded page to the fill routine for the survey's ReportType and passes the
	''' model that loadDisplayReport just loaded. A provider report still goes through the routine
	''' for the survey's type; the SF routine tells the two apart through the model's ReportType.
	''' Types with no case leave the page unfilled.
	''' </summary>
	Private Sub loadReportElements(ByVal oDocument As HtmlDocument)
        Select Case oCurrentSurvey.ReportType
            Case "SF"
                ' The read-only properties return the fields replaced in loadDisplayReport, so
                ' this is the freshly loaded model, not the one built with the form.
                loadSFReportElements(SFSurveyReportObject, oDocument)
            Case "SF10"
                loadSF10ReportElements(SF10SurveyReportObject, oDocument)
            Case "ACT"
                loadACTReportElements(ACTSurveyReportObject, oDocument)
            Case "RIS6"
                loadRIS6ReportElements(RIS6SurveyReportObject, oDocument)
            Case "SFMH"
                loadSFMHReportElements(SFMHSurveyReportObject, oDocument)
            Case "SFPAIN"
                loadSFPAINReportElements(SFPAINSurveyReportObject, oDocument)
            Case "MOSSleep6Revised2010", "MOSSleep12Revised2010"
                loadMOSSleepReportElements(MOSSleepSurveyReportObject, oDocument)
        End Select

	End Sub

	''' <summary>
	''' Same pattern as the ACT routine, with one more interpretation value, SInterpText, written
	''' before RunReport is called.
	''' </summary>
	Private Sub loadRIS6ReportElements(ByVal oSurveyReport As RIS6SurveyReport, ByVal oDocument As HtmlDocument)

		If oSurveyReport.LoadErrorEncountered Then

			oDocument.GetElementById("ErrorSection").Style = "display: block;"
			oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

		Else

			oDocument.GetElementById("Score").SetAttribute("value", oSurveyReport.CurrentRIS6Score)
			' As in the ACT routine, the date label holds bold tags as plain text for the page
			' script to handle.
			oDocument.GetElementById("ReportDateText").SetAttribute("value", "<b>Today's Date</b>: " & Today.ToShortDateString)
			oDocument.GetElementById("MemberName").SetAttribute("value", oSurveyReport.FullName)
			oDocument.GetElementById("UserID").SetAttribute("value", oSurveyReport.UserID)
			oDocument.GetElementById("RecordID").SetAttribute("value", oSurveyReport.RecordID)
            oDocument.GetElementById("ReportDate").SetAttribute("value", oSurveyReport.ReportDate.ToShortDateString)
            oDocument.GetElementById("ScoreLabel").SetAttribute("value", oSurveyReport.ScoreLabel)
			oDocument.GetElementById("InterpText").SetAttribute("value", oSurveyReport.InterpText)
			oDocument.GetElementById("QInterpText").SetAttribute("value", oSurveyReport.QInterpText)
			oDocument.GetElementById("SInterpText").SetAttribute("value", oSurveyReport.SInterpText)
			oDocument.GetElementById("ColData").SetAttribute("value", oSurveyReport.ColData)
			oDocument.InvokeScript("RunReport")

		End If

	End Sub

	''' <summary>
	''' Fills the SF10 template directly through InnerText, inline styles and image attributes, with
	''' no page script call. On a load error the report section is hidden and the error section
	''' shown, so only the message is visible.
	''' </summary>
	Private Sub loadSF10ReportElements(ByVal oSurveyReport As SF10SurveyReport, ByVal oDocument As HtmlDocument)

		If oSurveyReport.LoadErrorEncountered Then

			' Unlike the value-based routines, this template shows the report section by default,
			' so it has to be hidden explicitly.
			oDocument.GetElementById("ReportSection").Style = "display: none;"
			oDocument.GetElementById("ErrorSection").Style = "display: block;"
			oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

		Else

			' Puts the survey name in front of the title set in loadDisplayReport, e.g. " X
			' Respondent Report".
			Me.Text = " " & oSurveyReport.SurveyName & " " & Me.Text

			'*** Header
			oDocument.GetElementById("CurrentDate").InnerText = Now.ToShortDateString
			oDocument.GetElementById("ProjectName").InnerText = oSurveyReport.ProjectName
			oDocument.GetElementById("SurveyName").InnerText = oSurveyReport.SurveyName

			oDocument.GetElementById("ReportDate").InnerText = oSurveyReport.ReportDate.ToShortDateString
			' "Unknown" is the model's marker for a missing field. Missing IDs hide their whole
			' paragraph, while missing name, age or gender only blank the label and leave the
			' value element as the template had it.
			If oSurveyReport.RecordID = "Unknown" Then
				oDocument.GetElementById("UserRecordIDPara").Style = "display: none;"
			Else
				oDocument.GetElementById("UserRecordID").InnerText = oSurveyReport.RecordID
			End If
			If oSurveyReport.UserID = "Unknown" Then
				oDocument.GetElementById("AuxiliaryIDPara").Style = "display: none;"
			Else
				oDocument.GetElementById("AuxiliaryID").InnerText = oSurveyReport.UserID
			End If
			If oSurveyReport.FullName = "Unknown" Then
				oDocument.GetElementById("FullNameLabel").InnerText = ""
			Else
				oDocument.GetElementById("FullName").InnerText = oSurveyReport.FullName
			End If
			If oSurveyReport.Age = "Unknown" Then
				oDocument.GetElementById("AgeLabel").InnerText = ""
			Else
				oDocument.GetElementById("Age").InnerText = oSurveyReport.Age
			End If
			If oSurveyReport.Gender = "Unknown" Then
				oDocument.GetElementById("GenderLabel").InnerText = ""
			Else
				oDocument.GetElementById("Gender").InnerText = oSurveyReport.Gender
			End If

			'*** Table A
			Dim oElement As HtmlElement

			' Alt and Src are appended to the template's own values, so the template's Src must
			' already hold the image folder prefix. A score of 45 adds "sf-10-45.gif"; 75 adds
			' "sf-10-more70.gif".
			oElement = oDocument.GetElementById("CurrentPhysicalHealthChartSummaryImage1")
			oElement.SetAttribute("Alt", oElement.GetAttribute("Alt") & oSurveyReport.CurrentPhysicalHealthSummary)
			oElement.SetAttribute("Src", oElement.GetAttribute("Src") & "sf-10-" & getSummaryScaleScoreImageSuffix(oSurveyReport.CurrentPhysicalHealthSummary))

			oElement = oDocument.GetElementById("CurrentPhysicalHealthChartSummaryImage2")
            oElement.SetAttribute("Alt", oElement.GetAttribute("Alt") & oSurveyReport.CurrentPhysicalHealthSummary)
            ' Spaces are removed from the age label to form the file name; a label "A B" produces
            ' "sf-10-PHSAgeAB.gif".
            oElement.SetAttribute("Src", oElement.GetAttribute("Src") & "sf-10-PHSAge" & oSurveyReport.AgeLabel.Replace(" ", "") & ".gif")

			oDocument.GetElementById("PhysicalHealthChartSummaryText").InnerText = oSurveyReport.PhysicalHealthChartSummaryText

			' The mental summary is written to several elements below, as text and inside image
			' alt text, and all of them must stay the same value.
			oDocument.GetElementById("CurrentMentalHealthSummary").InnerText = oSurveyReport.CurrentMentalHealthSummary.ToString

			oElement = oDocument.GetElementById("CurrentMentalHealthChartSummaryImage1")
			oElement.SetAttribute("Alt", oElement.GetAttribute("Alt") & oSurveyReport.CurrentMentalHealthSummary)
            oElement.SetAttribute("Src", oElement.GetAttribute("Src") & "sf-10-" & getSummaryScaleScoreImageSuffix(oSurveyReport.CurrentMentalHealthSummary))

            ' Same as the physical age-band image, but with the "PSSAge" prefix; here Src is set
            ' before Alt, and the order does not matter.
            oElement = oDocument.GetElementById("CurrentMentalHealthChartSummaryImage2")
            oElement.SetAttribute("Src", oElement.GetAttribute("Src") & "sf-10-PSSAge" & oSurveyReport.AgeLabel.Replace(" ", "") & ".gif")
            oElement.SetAttribute("Alt", oElement.GetAttribute("Alt") & oSurveyReport.CurrentMentalHealthSummary)

			oDocument.GetElementById("MentalHealthChartSummaryText").InnerText = oSurveyReport.MentalHealthChartSummaryText

			' Current and previous survey dates and scores feed the progress table; the change
			' texts come ready-made from the model.
			oDocument.GetElementById("CurrentSurveyDate").InnerText = oSurveyReport.CurrentSurveyDate.ToShortDateString
			oDocument.GetElementById("CurrentProgressPhysicalHealthSummary").InnerText = oSurveyReport.CurrentPhysicalHealthSummary.ToString
			oDocument.GetElementById("CurrentProgressMentalHealthSummary").InnerText = oSurveyReport.CurrentMentalHealthSummary.ToString

			oDocument.GetElementById("PreviousSurveyDate").InnerText = oSurveyReport.PreviousSurveyDate.ToShortDateString
			oDocument.GetElementById("PreviousProgressPhysicalHealthSummary").InnerText = oSurveyReport.PreviousPhysicalHealthSummary.ToString
			oDocument.GetElementById("PreviousProgressMentalHealthSummary").InnerText = oSurveyReport.PreviousMentalHealthSummary.ToString

			oDocument.GetElementById("PhysicalHealthSummaryProgressChangeText").InnerText = oSurveyReport.PhysicalHealthSummaryProgressChangeText
			oDocument.GetElementById("MentalHealthSummaryProgressChangeText").InnerText = oSurveyReport.MentalHealthSummaryProgressChangeText

			' Both WYSD bullets are written even when empty; the SF routine, in contrast, hides
			' empty ones in the respondent path.
			oDocument.GetElementById("SummaryScoresWYSDBullet1").InnerText = oSurveyReport.SummaryScoresWYSDBullet1
			oDocument.GetElementById("SummaryScoresWYSDBullet2").InnerText = oSurveyReport.SummaryScoresWYSDBullet2

            ' With a single session there is nothing to compare, so both progress and change
            ' sections are hidden.
            If oSurveyReport.HasMultipleSessions = False Then
                oDocument.GetElementById("SummaryScoresProgressMultipleSessionsSection").Style = "display: none;"
                oDocument.GetElementById("SummaryScoresPreviousChangeMultipleSessionsSection").Style = "display: none;"
            End If

            '*** Footer
            oDocument.GetElementById("Copyright").InnerText = "Copyright © 1999-" & Now.Year.ToString & " DraleTra Incorporated"

        End If

	End Sub

	''' <summary>
	''' Value-then-RunReport pattern for the SFMH template, with an error fallback that reveals only
	''' the error section. Besides the model's fields, the global project's NormSet is passed so the
	''' page script can state which norms were used.
	''' </summary>
	Private Sub loadSFMHReportElements(ByVal oSurveyReport As SFMHSurveyReport, ByVal oDocument As HtmlDocument)

		If oSurveyReport.LoadErrorEncountered Then

			oDocument.GetElementById("ErrorSection").Style = "display: block;"
			oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

		Else

			' The title is the model's survey name; for this template the form's title stays as
			' set in loadDisplayReport.
			oDocument.GetElementById("ReportTitle").SetAttribute("value", oSurveyReport.SurveyName)
			oDocument.GetElementById("ReportMemberName").SetAttribute("value", oSurveyReport.FullName)
			oDocument.GetElementById("ReportUserID").SetAttribute("value", oSurveyReport.UserID)
			oDocument.GetElementById("ReportDate").SetAttribute("value", oSurveyReport.ReportDate.ToShortDateString)
			oDocument.GetElementById("ReportRecordID").SetAttribute("value", oSurveyReport.RecordID)

			oDocument.GetElementById("ReportMemberGender").SetAttribute("value", oSurveyReport.Gender)
			oDocument.GetElementById("ReportMemberAge").SetAttribute("value", oSurveyReport.Age)

			' Each measure sends a score, a "your scores" text, an interpretation text and a
			' history value, in the same order for each measure.
			oDocument.GetElementById("PHSScore").SetAttribute("value", oSurveyReport.PHSScore)
			oDocument.GetElementById("PHSYourScores").SetAttribute("value", oSurveyReport.PhysicalHealthChartSummaryText)
			oDocument.GetElementById("PHSWhatMean").SetAttribute("value", oSurveyReport.PHSWhatMean)
			oDocument.GetElementById("PHSHistory").SetAttribute("value", oSurveyReport.PHSHistory)

			oDocument.GetElementById("MHSScore").SetAttribute("value", oSurveyReport.MHSScore)
			oDocument.GetElementById("MHSYourScores").SetAttribute("value", oSurveyReport.MentalHealthChartSummaryText)
			oDocument.GetElementById("MHSWhatMean").SetAttribute("value", oSurveyReport.MHSWhatMean)
			oDocument.GetElementById("MHSHistory").SetAttribute("value", oSurveyReport.MHSHistory)

			oDocument.GetElementById("MSScore").SetAttribute("value", oSurveyReport.MSScore)
			oDocument.GetElementById("MSYourScores").SetAttribute("value", oSurveyReport.MSYourScores)
			oDocument.GetElementById("MSWhatDo").SetAttribute("value", oSurveyReport.MSWhatDo)
			oDocument.GetElementById("MSHistory").SetAttribute("value", oSurveyReport.MSHistory)
			' NormSet comes from the global oCurrentProject, not from the model, so it reflects
			' whichever project is current when the page finishes loading.
			oDocument.GetElementById("Norms").SetAttribute("value", oCurrentProject.NormSet)

			oDocument.InvokeScript("RunReport")

		End If

	End Sub

    ''' <summary>
    ''' Value-then-RunReport pattern for the SFPAIN template. It differs from SFMH by adding
    ''' "WhatDo" values for the physical and mental summaries and by the PI and PS measures in place
    ''' of MS.
    ''' </summary>
    Private Sub loadSFPAINReportElements(ByVal oSurveyReport As SFPAINSurveyReport, ByVal oDocument As HtmlDocument)

        If oSurveyReport.LoadErrorEncountered Then

            oDocument.GetElementById("ErrorSection").Style = "display: block;"
            oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

        Else
            oDocument.GetElementById("ReportTitle").SetAttribute("value", oSurveyReport.SurveyName)
            oDocument.GetElementById("ReportMemberName").SetAttribute("value", oSurveyReport.FullName)
            oDocument.GetElementById("ReportUserID").SetAttribute("value", oSurveyReport.UserID)
            oDocument.GetElementById("ReportDate").SetAttribute("value", oSurveyReport.ReportDate.ToShortDateString)
            oDocument.GetElementById("ReportRecordID").SetAttribute("value", oSurveyReport.RecordID)

            oDocument.GetElementById("ReportMemberGender").SetAttribute("value", oSurveyReport.Gender)
            oDocument.GetElementById("ReportMemberAge").SetAttribute("value", oSurveyReport.Age)

            oDocument.GetElementById("PHSScore").SetAttribute("value", oSurveyReport.PHSScore)
            oDocument.GetElementById("PHSYourScores").SetAttribute("value", oSurveyReport.PhysicalHealthChartSummaryText)
            oDocument.GetElementById("PHSWhatMean").SetAttribute("value", oSurveyReport.PHSWhatMean)
            oDocument.GetElementById("PHSWhatDo").SetAttribute("value", oSurveyReport.PHSWhatDo)
            oDocument.GetElementById("PHSHistory").SetAttribute("value", oSurveyReport.PHSHistory)

            oDocument.GetElementById("MHSScore").SetAttribute("value", oSurveyReport.MHSScore)
            oDocument.GetElementById("MHSYourScores").SetAttribute("value", oSurveyReport.MentalHealthChartSummaryText)
            oDocument.GetElementById("MHSWhatMean").SetAttribute("value", oSurveyReport.MHSWhatMean)
            oDocument.GetElementById("MHSWhatDo").SetAttribute("value", oSurveyReport.MHSWhatDo)
            oDocument.GetElementById("MHSHistory").SetAttribute("value", oSurveyReport.MHSHistory)

            ' PI and PS send a "WhatDo" text in place of a "WhatMean" text, unlike the physical
            ' and mental summaries above.
            oDocument.GetElementById("PIScore").SetAttribute("value", oSurveyReport.PIScore)
            oDocument.GetElementById("PIYourScores").SetAttribute("value", oSurveyReport.PIYourScores)
            oDocument.GetElementById("PIWhatDo").SetAttribute("value", oSurveyReport.PIWhatDo)
            oDocument.GetElementById("PIHistory").SetAttribute("value", oSurveyReport.PIHistory)

            oDocument.GetElementById("PSScore").SetAttribute("value", oSurveyReport.PSScore)
            oDocument.GetElementById("PSYourScores").SetAttribute("value", oSurveyReport.PSYourScores)
            oDocument.GetElementById("PSWhatDo").SetAttribute("value", oSurveyReport.PSWhatDo)
            oDocument.GetElementById("PSHistory").SetAttribute("value", oSurveyReport.PSHistory)

            ' Written last before RunReport, like in the SFMH routine, and read from the global
            ' project.
            oDocument.GetElementById("Norms").SetAttribute("value", oCurrentProject.NormSet)
            oDocument.InvokeScript("RunReport")

        End If

    End Sub

	''' <summary>
	''' Fills the SF family template directly in the DOM. It branches three ways: on SurveyID (the
	''' bIsSF36Survey flag), on BenchmarkType (empty means general-population norm comparisons,
	''' non-empty means condition benchmarks), and on the model's ReportType ("respondent" versus
	''' the medical expenditure output). The Has...Data flags record whether any scale bullet was
	''' written, so empty headings can be hidden or the no-data section shown.
	''' </summary>
	Private Sub loadSFReportElements(ByVal oSurveyReport As SFSurveyReport, ByVal oDocument As HtmlDocument)

        ' Each flag becomes True only when at least one bullet of its group had non-blank text;
        ' all four are tested together further down.
        Dim bHasEmotionalHealthData As Boolean = False
        Dim bHasPhysicalHealthData As Boolean = False
        Dim bHasOverallHealthData As Boolean = False
        Dim bNormComparisonYouTextAdded As Boolean = False

        ' Nothing assigned to a Boolean is False; the Select below always sets it.
        Dim bIsSF36Survey As Boolean = Nothing
        Dim element As HtmlElement

        If oSurveyReport.LoadErrorEncountered Then

            oDocument.GetElementById("ReportSection").Style = "display: none;"
            oDocument.GetElementById("ErrorSection").Style = "display: block;"
            oDocument.GetElementById("ErrorMessage").InnerText = oSurveyReport.LoadErrorMessage

        Else

            '*** Set the report's report type flag (SF36, 12, or 8)
            Select Case oSurveyReport.SurveyID
                ' Only SurveyID 1 and 3 leave the flag False. 2 and every other ID, including 4
                ' and 5, set it True. The flag decides whether the scale bullets (Version2) or the
                ' Version1 section is shown, and whether the no-data section may appear.
                Case 1
                    bIsSF36Survey = False
                Case 2
                    bIsSF36Survey = True
                Case 3
                    bIsSF36Survey = False
                Case Else
                    bIsSF36Survey = True
            End Select

            '*** Set the form's title
            Me.Text = " " & oSurveyReport.SurveyName & " " & Me.Text

            '*** Set the report's survey image
            element = oDocument.GetElementById("SurveyImage")
            ' The survey image gets its name appended to Alt and a file suffix from
            ' getSurveyImageSuffix appended to the template's Src; an unmapped ID appends only
            ' ".gif".
            element.SetAttribute("Alt", element.GetAttribute("Alt") & oSurveyReport.SurveyName)
            element.SetAttribute("Src", element.GetAttribute("Src") & getSurveyImageSuffix(oSurveyReport.SurveyID))

            '*** Header
            oDocument.GetElementById("CurrentDate").InnerText = Now.ToShortDateString
            ' ProjectName and SurveyName are written as InnerText, so any markup in them shows as
            ' literal text.
            oDocument.GetElementById("ProjectName").InnerText = oSurveyReport.ProjectName
            oDocument.GetElementById("SurveyName").InnerText = oSurveyReport.SurveyName

            oDocument.GetElementById("ReportDate").InnerText = oSurveyReport.ReportDate.ToShortDateString

            ' "Unknown" marks a missing field. Here missing ID fields hide their paragraph, and
            ' missing name, age and gender both blank the label and hide the paragraph.
            If oSurveyReport.RecordID = "Unknown" Then

                oDocument.GetElementById("UserRecordIDPara").Style = "display: none;"

            Else

                oDocument.GetElementById("UserRecordID").InnerText = oSurveyReport.RecordID

            End If

            If oSurveyReport.UserID = "Unknown" Then

                oDocument.GetElementById("AuxiliaryIDPara").Style = "display: none;"

            Else

                oDocument.GetElementById("AuxiliaryID").InnerText = oSurveyReport.UserID

            End If

            'If the Full name is \Unknown, replace the Label with ""
            If oSurveyReport.FullName = "Unknown" Then

                ' Blanking the label as well as hiding the paragraph keeps the label empty even if
                ' the paragraph is shown again by other page code.
                oDocument.GetElementById("FullNameLabel").InnerText = ""
                oDocument.GetElementById("FullNamePara").Style = "display: none;"

            Else

                oDocument.GetElementById("FullName").InnerText = oSurveyReport.FullName

            End If

            'If the Age is \Unknown, replace the Label with ""
            If oSurveyReport.Age = "Unknown" Then

                oDocument.GetElementById("AgeLabel").InnerText = ""
                oDocument.GetElementById("AgePara").Style = "display: none;"

            Else

                oDocument.GetElementById("Age").InnerText = oSurveyReport.Age

            End If


            If oSurveyReport.Gender = "Unknown" Then

                oDocument.GetElementById("GenderLabel").InnerText = ""
                oDocument.GetElementById("GenderPara").Style = "display: none;"

            Else

                oDocument.GetElementById("Gender").InnerText = oSurveyReport.Gender

            End If

            '*** Table A & B
            oDocument.GetElementById("CurrentPhysicalHealthSummary").InnerText = oSurveyReport.CurrentPhysicalHealthSummary.ToString

            element = oDocument.GetElementById("CurrentPhysicalHealthChartSummaryImage1")
            element.SetAttribute("Alt", element.GetAttribute("Alt") & oSurveyReport.CurrentPhysicalHealthSummary)
            ' Image1 gets a score-band file such as "45.gif", or "more70.gif" above 70.
            element.SetAttribute("Src", element.GetAttribute("Src") & getSummaryScaleScoreImageSuffix(oSurveyReport.CurrentPhysicalHealthSummary))

            ' Image2 only gets alt text here; its Src stays as in the template unless the
            ' benchmark path below replaces it with the generic benchmark chart.
            element = oDocument.GetElementById("CurrentPhysicalHealthChartSummaryImage2")
            element.SetAttribute("Alt", element.GetAttribute("Alt") & oSurveyReport.CurrentPhysicalHealthSummary)

            oDocument.GetElementById("PhysicalHealthChartSummaryText").InnerText = oSurveyReport.PhysicalHealthChartSummaryText
            oDocument.GetElementById("CurrentMentalHealthSummary").InnerText = oSurveyReport.CurrentMentalHealthSummary.ToString

            element = oDocument.GetElementById("CurrentMentalHealthChartSummaryImage1")
            element.SetAttribute("Alt", element.GetAttribute("Alt") & oSurveyReport.CurrentMentalHealthSummary)
            element.SetAttribute("Src", element.GetAttribute("Src") & getSummaryScaleScoreImageSuffix(oSurveyReport.CurrentMentalHealthSummary))

            element = oDocument.GetElementById("CurrentMentalHealthChartSummaryImage2")
            element.SetAttribute("Alt", element.GetAttribute("Alt") & oSurveyReport.CurrentMentalHealthSummary)

            oDocument.GetElementById("MentalHealthChartSummaryText").InnerText = oSurveyReport.MentalHealthChartSummaryText
            ' Recall text is written for every SF report, whatever the version or benchmark mode.
            oDocument.GetElementById("SurveyRecallText").InnerText = oSurveyReport.SurveyRecallText

            oDocument.GetElementById("CurrentSurveyDate").InnerText = oSurveyReport.CurrentSurveyDate.ToShortDateString
            oDocument.GetElementById("CurrentProgressPhysicalHealthSummary").InnerText = oSurveyReport.CurrentPhysicalHealthSummary.ToString
            oDocument.GetElementById("CurrentProgressMentalHealthSummary").InnerText = oSurveyReport.CurrentMentalHealthSummary.ToString

            oDocument.GetElementById("PreviousSurveyDate").InnerText = oSurveyReport.PreviousSurveyDate.ToShortDateString
            oDocument.GetElementById("PreviousProgressPhysicalHealthSummary").InnerText = oSurveyReport.PreviousPhysicalHealthSummary.ToString
            oDocument.GetElementById("PreviousProgressMentalHealthSummary").InnerText = oSurveyReport.PreviousMentalHealthSummary.ToString

            oDocument.GetElementById("PhysicalHealthSummaryProgressChangeText").InnerText = oSurveyReport.PhysicalHealthSummaryProgressChangeText
            oDocument.GetElementById("MentalHealthSummaryProgressChangeText").InnerText = oSurveyReport.MentalHealthSummaryProgressChangeText

            '***********************************************************************************************
            If oSurveyReport.SummaryScoresProgressBullet1 = String.Empty Then
                ' An empty first progress bullet hides its section; the second bullet below is
                ' written even when empty.
                oDocument.GetElementById("SummaryScoresProgressBullet1Section").Style = "display: none;"
            Else
                oDocument.GetElementById("SummaryScoresProgressBullet1").InnerText = oSurveyReport.SummaryScoresProgressBullet1
            End If
            '***********************************************************************************************
            oDocument.GetElementById("SummaryScoresProgressBullet2").InnerText = oSurveyReport.SummaryScoresProgressBullet2

            ' With the flag False, the Version1 section is shown and the scale bullets and no-data
            ' section are hidden, so the scale bullet flags all stay False.
            If Not bIsSF36Survey Then
                oDocument.GetElementById("Version1OnlySection").Style = "display: block;"
                oDocument.GetElementById("Version2OnlySection").Style = "display: none;"
                oDocument.GetElementById("NoScaleDataSection").Style = "display: none;"
            Else
                ' Only the norm-comparison mode (no benchmark) fills scale bullets; in benchmark
                ' mode the three bullet groups are hidden further down.
                If oSurveyReport.BenchmarkType = "" Then
                    oDocument.GetElementById("Version1OnlySection").Style = "display: none;"
                    oDocument.GetElementById("Version2OnlySection").Style = "display: block;"
                    oDocument.GetElementById("NoScaleDataSection").Style = "display: none;"
                    '*** Physically
                    If oSurveyReport.Scale_PF_Bullet.Trim = String.Empty Then
                        ' Every scale bullet follows one rule: blank or whitespace-only text hides
                        ' both its separator and its section, otherwise the text is written and
                        ' its group's flag is set.
                        oDocument.GetElementById("Scale_PF_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_PF_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_PF_Bullet").InnerText = oSurveyReport.Scale_PF_Bullet
                        bHasPhysicalHealthData = True
                    End If

                    If oSurveyReport.Scale_BP_Bullet.Trim = String.Empty Then
                        oDocument.GetElementById("Scale_BP_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_BP_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_BP_Bullet").InnerText = oSurveyReport.Scale_BP_Bullet
                        bHasPhysicalHealthData = True
                    End If

                    If oSurveyReport.Scale_RP_Bullet.Trim = String.Empty Then
                        oDocument.GetElementById("Scale_RP_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_RP_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_RP_Bullet").InnerText = oSurveyReport.Scale_RP_Bullet
                        bHasPhysicalHealthData = True
                    End If

                    ' The physical heading is hidden when none of PF, BP or RP produced a bullet.
                    If bHasPhysicalHealthData = False Or oSurveyReport.BenchmarkType <> "" Then
                        oDocument.GetElementById("PhysicallyScales_Bullet_Section").Style = "display: none;"
                    End If

                    '*** Emotionally
                    If oSurveyReport.Scale_MH_Bullet.Trim = String.Empty Then
                        ' Emotional group: MH, SF and RE follow the same hide-or-write rule and
                        ' set the emotional flag.
                        oDocument.GetElementById("Scale_MH_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_MH_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_MH_Bullet").InnerText = oSurveyReport.Scale_MH_Bullet
                        bHasEmotionalHealthData = True
                    End If

                    If oSurveyReport.Scale_SF_Bullet.Trim = String.Empty Then
                        oDocument.GetElementById("Scale_SF_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_SF_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_SF_Bullet").InnerText = oSurveyReport.Scale_SF_Bullet
                        bHasEmotionalHealthData = True
                    End If

                    If oSurveyReport.Scale_RE_Bullet.Trim = String.Empty Then
                        oDocument.GetElementById("Scale_RE_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_RE_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_RE_Bullet").InnerText = oSurveyReport.Scale_RE_Bullet
                        bHasEmotionalHealthData = True
                    End If

                    ' The emotional heading is hidden when none of MH, SF or RE produced a bullet.
                    If bHasEmotionalHealthData = False Or oSurveyReport.BenchmarkType <> "" Then
                        oDocument.GetElementById("EmotionallyScales_Bullet_Section").Style = "display: none;"
                    End If

                    '*** Overall
                    If oSurveyReport.Scale_GH_Bullet.Trim = String.Empty Then
                        ' Overall group: GH and VT follow the same rule and set the overall flag.
                        oDocument.GetElementById("Scale_GH_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_GH_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_GH_Bullet").InnerText = oSurveyReport.Scale_GH_Bullet
                        bHasOverallHealthData = True
                    End If

                    If oSurveyReport.Scale_VT_Bullet.Trim = String.Empty Then
                        oDocument.GetElementById("Scale_VT_Bullet_Separator").Style = "display: none;"
                        oDocument.GetElementById("Scale_VT_Bullet_Section").Style = "display: none;"
                    Else
                        oDocument.GetElementById("Scale_VT_Bullet").InnerText = oSurveyReport.Scale_VT_Bullet
                        bHasOverallHealthData = True
                    End If

                    ' The overall heading is hidden when neither GH nor VT produced a bullet.
                    If bHasOverallHealthData = False Or oSurveyReport.BenchmarkType <> "" Then
                        oDocument.GetElementById("OverallScales_Bullet_Section").Style = "display: none;"
                    End If

                    ' The comparison gender element becomes "s", " men" or " women"; any other
                    ' Gender value leaves the template's text in place.
                    Select Case oSurveyReport.Gender
                        Case "Unknown"
                            oDocument.GetElementById("ComparisonGender").InnerText = "s"
                        Case "Male"
                            oDocument.GetElementById("ComparisonGender").InnerText = " men"
                        Case "Female"
                            oDocument.GetElementById("ComparisonGender").InnerText = " women"
                    End Select

                    ' The age part of the comparison sentence is hidden when age is missing, so
                    ' the sentence does not depend on an unknown value.
                    If oSurveyReport.Age = "Unknown" Then
                        oDocument.GetElementById("ComparisonAge").Style = "display: none;"
                    End If
                End If
            End If

            'bNormComparisonYouTextAdded tracks if this report section has output something.
            If oSurveyReport.BenchmarkType = "" Then
                ' The PCS norm comparison is written only without a benchmark; writing it sets
                ' bNormComparisonYouTextAdded, which keeps the comparison section visible.
                If oSurveyReport.Scale_PCS_SFNormComparison.Trim = String.Empty Then
                    oDocument.GetElementById("Scale_PCS_SFNormComparison_Separator").Style = "display: none;"
                    oDocument.GetElementById("Scale_PCS_SFNormComparison_Section").Style = "display: none;"
                Else
                    oDocument.GetElementById("Scale_PCS_SFNormComparison").InnerText = oSurveyReport.Scale_PCS_SFNormComparison
                    bNormComparisonYouTextAdded = True
                End If
            End If

            ' The MCS comparison is handled in both modes; in benchmark mode its text, like PCS,
            ' is later replaced by GetBenchmarkNormComparisonText.
            If oSurveyReport.Scale_MCS_SFNormComparison.Trim = String.Empty Then
                oDocument.GetElementById("Scale_MCS_SFNormComparison_Separator").Style = "display: none;"
                oDocument.GetElementById("Scale_MCS_SFNormComparison_Section").Style = "display: none;"
            Else
                oDocument.GetElementById("Scale_MCS_SFNormComparison").InnerText = oSurveyReport.Scale_MCS_SFNormComparison
                bNormComparisonYouTextAdded = True
            End If

            '***"What this means to you" - Area(s) affecting the summary scores
            If oSurveyReport.ReportType = "respondent" Then
                ' Each counter is passed ByRef and goes up by one for each area
                ' SetDisplayStyleForAffectedAreas makes visible. If PF and GH qualify, for
                ' example, the physical count is 2 and its container is revealed.
                Dim ScalesAreaAffectingCount_Physical As Integer = 0
                Dim ScalesAreaAffectingCount_Emotional As Integer = 0

                ' Each call returns "" (show) or "display:none;" (hide) for one area, chosen from
                ' the respondent's answers to that scale's items.
                oDocument.GetElementById("Scale_PCS_AreaAffecting_PhysicalFunctioning").Style = SetDisplayStyleForAffectedAreas("PF", oSurveyReport, ScalesAreaAffectingCount_Physical)
                oDocument.GetElementById("Scale_PCS_AreaAffecting_RoleLimitations").Style = SetDisplayStyleForAffectedAreas("RP", oSurveyReport, ScalesAreaAffectingCount_Physical)
                oDocument.GetElementById("Scale_PCS_AreaAffecting_BodilyPain").Style = SetDisplayStyleForAffectedAreas("BP", oSurveyReport, ScalesAreaAffectingCount_Physical)
                oDocument.GetElementById("Scale_PCS_AreaAffecting_GeneralHealth").Style = SetDisplayStyleForAffectedAreas("GH", oSurveyReport, ScalesAreaAffectingCount_Physical)
                If ScalesAreaAffectingCount_Physical > 0 Then
                    ' Clearing the inline style reveals the container; when no area qualifies it
                    ' stays as the template set it.
                    oDocument.GetElementById("Scale_PCS_AreaAffecting").Style = ""
                End If

                ' The emotional areas use their own counter, so the physical and emotional
                ' containers are revealed independently.
                oDocument.GetElementById("Scale_MCS_AreaAffecting_Vitality").Style = SetDisplayStyleForAffectedAreas("VT", oSurveyReport, ScalesAreaAffectingCount_Emotional)
                oDocument.GetElementById("Scale_MCS_AreaAffecting_SocialFunctioning").Style = SetDisplayStyleForAffectedAreas("SF", oSurveyReport, ScalesAreaAffectingCount_Emotional)
                oDocument.GetElementById("Scale_MCS_AreaAffecting_RoleLimitations").Style = SetDisplayStyleForAffectedAreas("RE", oSurveyReport, ScalesAreaAffectingCount_Emotional)
                oDocument.GetElementById("Scale_MCS_AreaAffecting_MentalHealth").Style = SetDisplayStyleForAffectedAreas("MH", oSurveyReport, ScalesAreaAffectingCount_Emotional)
                If ScalesAreaAffectingCount_Emotional > 0 Then
                    oDocument.GetElementById("Scale_MCS_AreaAffecting").Style = ""
                End If
            End If

            '*** Verbiage "Your Summary Scores compared to..."
            If bNormComparisonYouTextAdded = False Then
                ' Neither PCS nor MCS produced comparison text, so the heading over the
                ' comparisons is hidden.
                oDocument.GetElementById("SummaryScales_SFNormComparison_Section").Style = "display: none;"
            End If

            '*** Show only the available phase of the survey
            If oSurveyReport.BenchmarkType = "" Then
                ' Without a benchmark, if no comparison and no scale bullet was written, the
                ' Version2 section is hidden. The no-data message appears only for surveys with
                ' bIsSF36Survey True; the others already show the Version1 section.
                If bNormComparisonYouTextAdded = False And
                    bHasOverallHealthData = False And
                    bHasEmotionalHealthData = False And
                    bHasPhysicalHealthData = False Then
                    oDocument.GetElementById("Version2OnlySection").Style = "display: none;"
                    If bIsSF36Survey Then
                        oDocument.GetElementById("NoScaleDataSection").Style = "display: block;"
                    End If
                End If

            End If

            '*** Progress
            If oSurveyReport.ReportType = "respondent" Then
                ' Respondent reports show up to three "what you should do" bullets; the first two
                ' are hidden when empty, and the third is always written.
                If oSurveyReport.SummaryScoresWYSDBullet1 = String.Empty Then
                    oDocument.GetElementById("SummaryScoresWYSDBullet1Section").Style = "display: none;"
                Else
                    oDocument.GetElementById("SummaryScoresWYSDBullet1").InnerText = oSurveyReport.SummaryScoresWYSDBullet1
                End If

                If oSurveyReport.SummaryScoresWYSDBullet2 = String.Empty Then
                    oDocument.GetElementById("SummaryScoresWYSDBullet2Section").Style = "display: none;"
                Else
                    oDocument.GetElementById("SummaryScoresWYSDBullet2").InnerText = oSurveyReport.SummaryScoresWYSDBullet2
                End If

                oDocument.GetElementById("SummaryScoresWYSDBullet3").InnerText = oSurveyReport.SummaryScoresWYSDBullet3
            Else
                ' Double.MinValue is the model's marker for "no expenditure value", which swaps in
                ' the no-expenditure block.
                If oSurveyReport.MedicalExpenditure = Double.MinValue Then
                    oDocument.GetElementById("divMedicalExpenditure").Style = "display: none;"
                    oDocument.GetElementById("divNoMedicalExpenditure").Style = "display: block;"
                Else
                    oDocument.GetElementById("divMedicalExpenditure").Style = "display: block;"
                    oDocument.GetElementById("divNoMedicalExpenditure").Style = "display: none;"
                    ' Math.Round uses banker's rounding, so 1234.5 shows as 1234 and 1235.5 as
                    ' 1236; the Int32 result is then turned into text for InnerText.
                    oDocument.GetElementById("MedicalExpenditure").InnerText = CType(Math.Round(oSurveyReport.MedicalExpenditure), Int32)

                    ' The global aggregate report returns the percentile as a string; "-1" means
                    ' no rank is available and is shown as "N/A".
                    Dim medicalExpenditurePercentile As String = oAggReport.CalculateMedicalExpenditurePercentileRank(oSurveyReport.MedicalExpenditure)

                    If medicalExpenditurePercentile = "-1" Then
                        medicalExpenditurePercentile = "N/A"
                    Else
                        Try
                            ' The string is read as en-US and written back in the current culture,
                            ' so "42.5" becomes "42,5" where the comma is the decimal separator.
                            ' If parsing fails the exception is swallowed and the original string
                            ' is kept.
                            medicalExpenditurePercentile = Double.Parse(medicalExpenditurePercentile, enUS_NumberFormatInfo).ToString
                        Catch ex As Exception
                        End Try
                    End If

                    If medicalExpenditurePercentile = "N/A" Then
                        oDocument.GetElementById("MedicalExpenditurePercentile").InnerText = medicalExpenditurePercentile
                    Else
                        ' CType from String to Double uses the current culture, which is why the
                        ' value was rewritten in the current culture just above.
                        oDocument.GetElementById("MedicalExpenditurePercentile").InnerText = CType(medicalExpenditurePercentile, Double).ToString
                    End If
                    oDocument.GetElementById("MedicalExpenditureComparisonToNormBullet").InnerText = oSurveyReport.MedicalExpenditureComparisonToNormBullet
                    oDocument.GetElementById("MedicalExpenditureComparisonToHealthyBullet").InnerText = oSurveyReport.MedicalExpenditureComparisonToHealthyBullet
                    ' Both averages are rounded the same way as the respondent's own expenditure,
                    ' so the three figures are comparable.
                    oDocument.GetElementById("AvgMedicalExpenditureAgeGender").InnerText = CType(Math.Round(oSurveyReport.MedicalExpenditureAvgAgeGender), Int32)
                    oDocument.GetElementById("AvgMedicalExpenditureHealthy").InnerText = CType(Math.Round(oSurveyReport.MedicalExpenditureAvgHealthy), Int32)
                End If
            End If

            'Begin CR 1758
            '*** Begin CR 1507 & CR 1508
            Dim bench36PCS As Benchmark = Nothing
            ' Benchmark chart state: PCS and MCS benchmark records, their red-line pixel
            ' positions, and a 52 px left shift so the label sits left of its red line.
            Dim bench36MCS As Benchmark = Nothing
            Dim bench36PCSBenchmarkRedlinePixels As Int32 = 0
            Dim bench36MCSBenchmarkRedlinePixels As Int32 = 0
            Dim subtractionOffsetForPixelPlacement As Int32 = 52
            Dim bench36Gender As Nullable(Of Benchmarks.Gender)
            Dim bench36ConditionID As Int32

            '*** Benchmarks vs 1 Score
            If oSurveyReport.BenchmarkType <> "" Then

                ' Gender is mapped to the benchmark enum; any value other than Male or Female
                ' passes Nothing, so the lookup is not filtered by gender.
                Select Case oSurveyReport.Gender
                    Case "Male"
                        bench36Gender = Benchmarks.Gender.Men
                    Case "Female"
                        bench36Gender = Benchmarks.Gender.Women
                    Case Else
                        bench36Gender = Nothing
                End Select

                ' The benchmark condition ID is looked up from the BenchmarkType name and reused
                ' for both the PCS and MCS lookups and for the comparison texts.
                bench36ConditionID = colItemBenchmarks.GetConditionBenchmarkID(oSurveyReport.BenchmarkType)
                ' IIf returns an Object, either -1 or the Age string, and CType then turns it into
                ' an Integer; "47" becomes 47 and "Unknown" becomes -1, the "no age" value the
                ' lookup accepts.
                bench36PCS = colItemBenchmarks.GetConditionBenchmark(bench36ConditionID, "PCS", bench36Gender, CType(IIf(oSurveyReport.Age = "Unknown", -1, oSurveyReport.Age), Integer))
                If bench36PCS IsNot Nothing Then
                    ' When a PCS benchmark exists, Image2 shows the generic benchmark chart in
                    ' place of the template image, and the red line is drawn over it.
                    oDocument.GetElementById("CurrentPhysicalHealthChartSummaryImage2").SetAttribute("Src", "..\images\generalChartBenchmark.gif")
                    ' For a mean of 50, CalculateBenchmarkPixels gives (50-30)*7+27 = 167 px, and
                    ' the label is placed at 167-52 = 115 px.
                    bench36PCSBenchmarkRedlinePixels = CalculateBenchmarkPixels(bench36PCS.Mean)
                    ' A result of 0 means the mean is outside the chart's range, so the red line
                    ' and label keep their template position and text.
                    If bench36PCSBenchmarkRedlinePixels <> 0 Then
                        oDocument.GetElementById("PCSBenchmarkRedline").Style = "left: " & bench36PCSBenchmarkRedlinePixels.ToString & "px;"
                        oDocument.GetElementById("PCSBenchmarkRedline").SetAttribute("Alt", bench36PCS.Mean.ToString)

                        oDocument.GetElementById("PCSBenchmarkRedlineLabel").Style = "left: " & (bench36PCSBenchmarkRedlinePixels - subtractionOffsetForPixelPlacement).ToString & "px;"
                        oDocument.GetElementById("PCSBenchmarkRedlineLabel").InnerText = oSurveyReport.BenchmarkType.ToUpper & " AVG."
                        oDocument.GetElementById("PCSBenchmarkRedlineLabel").SetAttribute("Title", bench36PCS.Mean.ToString)
                    End If
                Else
                    ' No PCS benchmark for this condition, gender and age, so the red line is
                    ' hidden and Image2 keeps its template Src.
                    oDocument.GetElementById("PCSBenchmarkRedline").Style = "display:none;"
                End If

                ' The MCS lookup mirrors PCS with the same condition, gender and age, and drives
                ' the mental chart's red line and label.
                bench36MCS = colItemBenchmarks.GetConditionBenchmark(bench36ConditionID, "MCS", bench36Gender, CType(IIf(oSurveyReport.Age = "Unknown", -1, oSurveyReport.Age), Integer))
                If bench36MCS IsNot Nothing Then
                    oDocument.GetElementById("CurrentMentalHealthChartSummaryImage2").SetAttribute("Src", "..\images\generalChartBenchmark.gif")
                    bench36MCSBenchmarkRedlinePixels = CalculateBenchmarkPixels(bench36MCS.Mean)
                    If bench36MCSBenchmarkRedlinePixels <> 0 Then
                        oDocument.GetElementById("MCSBenchmarkRedline").Style = "left: " & bench36MCSBenchmarkRedlinePixels.ToString & "px;"
                        oDocument.GetElementById("MCSBenchmarkRedline").SetAttribute("Alt", bench36MCS.Mean.ToString)

                        oDocument.GetElementById("MCSBenchmarkRedlineLabel").Style = "left: " & (bench36MCSBenchmarkRedlinePixels - subtractionOffsetForPixelPlacement).ToString & "px;"
                        oDocument.GetElementById("MCSBenchmarkRedlineLabel").InnerText = oSurveyReport.BenchmarkType.ToUpper & " AVG."
                        oDocument.GetElementById("MCSBenchmarkRedlineLabel").SetAttribute("Title", bench36MCS.Mean.ToString)
                    End If
                Else
                    oDocument.GetElementById("MCSBenchmarkRedline").Style = "display:none;"
                End If

                '*** Exclude the No Benchmark Data Available text
                oDocument.GetElementById("Version2OnlySection").Style = "display: block;"

                '*** Turn off the SF12 & SF8's "how did you compare with the general population" text
                oDocument.GetElementById("Scale_AgeGenderComparison_Section").Style = "display: none;"

                '*** Turn off the SF12 & SF8 Scales Area Affecting Section
                oDocument.GetElementById("PhysicallyScales_Bullet_Section").Style = "display: none;"
                ' The emotional and overall groups are hidden along with the physical one;
                ' benchmark reports show none of the scale bullet groups.
                oDocument.GetElementById("EmotionallyScales_Bullet_Section").Style = "display: none;"
                oDocument.GetElementById("OverallScales_Bullet_Section").Style = "display: none;"

                '*** Add the Summary Scores Compared To benchmark text
                oDocument.GetElementById("SurveyComparedToText").InnerText = "Compared to other " & oSurveyReport.BenchmarkType.ToLower & " patients:"

                '*** Change the normative classification text to reflect the Benchmark status
                oDocument.GetElementById("Scale_PCS_SFNormComparison").InnerText = GetBenchmarkNormComparisonText(bench36ConditionID, "PCS", oSurveyReport.SurveyData.PCS, bench36Gender, CType(IIf(oSurveyReport.Age = "Unknown", -1, oSurveyReport.Age), Integer))
                ' Both comparison texts come from the benchmark interpretation of the respondent's
                ' own PCS and MCS scores. An interpretation with no matching case gives an empty
                ' string, which blanks the element.
                oDocument.GetElementById("Scale_MCS_SFNormComparison").InnerText = GetBenchmarkNormComparisonText(bench36ConditionID, "MCS", oSurveyReport.SurveyData.MCS, bench36Gender, CType(IIf(oSurveyReport.Age = "Unknown", -1, oSurveyReport.Age), Integer))

            End If

            ' A single session leaves nothing to compare, so the progress and change sections are
            ' hidden.
            If oSurveyReport.HasMultipleSessions = False Then
                oDocument.GetElementById("SummaryScoresProgressMultipleSessionsSection").Style = "display: none;"
                oDocument.GetElementById("SummaryScoresPreviousChangeMultipleSessionsSection").Style = "display: none;"
            End If
            'End CR 1758

            '*** Set the norm text
            If oCurrentProject.NormSet = "2009 US Norms" Then
                ' The two recognized NormSet values each get their own sentence as HTML; any other
                ' value hides the Norms element.
                oDocument.GetElementById("Norms").InnerHtml = "<p>This report utilizes normative data from the DraleTra 2009 General Population Sample.</p>"
            ElseIf oCurrentProject.NormSet = "1998 US Norms" Then
                oDocument.GetElementById("Norms").InnerHtml = "<p>This report utilizes normative data from the DraleTra 1998 General Population Sample.</p>"
            Else
                oDocument.GetElementById("Norms").Style = "display: none;"
            End If

            '*** Footer
            oDocument.GetElementById("Copyright").InnerText = "Copyright © 1999-" & Now.Year.ToString & " DraleTra Incorporated"

        End If

    End Sub


    ''' <summary>
    ''' Builds "Month D, YYYY" from a fixed English month table, so the output does not depend on
    ''' the current culture. The day has no leading zero.
    ''' </summary>
    Private Function getDateString(ByVal SourceDateTime As Date) As String

        Dim Day As Integer
        Dim Month As Integer
        Dim Year As Integer

        Dim sMonth As String = String.Empty
        Dim sDateString As String

        Day = SourceDateTime.Day
        Month = SourceDateTime.Month
        Year = SourceDateTime.Year

        ' DateTime.Month is always 1 to 12, so one case always sets the month name.
        Select Case Month
            Case 1
                sMonth = "January"
            Case 2
                sMonth = "February"
            Case 3
                sMonth = "March"
            Case 4
                sMonth = "April"
            Case 5
                sMonth = "May"
            Case 6
                sMonth = "June"
            Case 7
                sMonth = "July"
            Case 8
                sMonth = "August"
            Case 9
                sMonth = "September"
            Case 10
                sMonth = "October"
            Case 11
                sMonth = "November"
            Case 12
                sMonth = "December"
        End Select

        sDateString = sMonth & " " & Day.ToString & ", " & Year.ToString

        Return sDateString

    End Function

	''' <summary>
	''' Turns the benchmark interpretation for one score into the sentence shown under the summary
	''' chart. "PCS" gives "physical health", and any other scale name gives "emotional health".
	''' Interpretations other than the three handled give an empty string.
	''' </summary>
	Private Function GetBenchmarkNormComparisonText(ByVal benchmarkID As Int32, ByVal scale As String, ByVal score As Double, ByVal gender As Nullable(Of Benchmarks.Gender), Optional ByVal age As Int32 = -1) As String

		Dim compareText As String = ""
		Dim sHealth As String
		Dim interpretation As String

		If scale = "PCS" Then
			sHealth = "physical health"
		Else
			sHealth = "emotional health"
		End If

		' gender may be Nothing and age -1 to mean "not known"; both are passed through unchanged
		' to the benchmark collection.
		interpretation = colItemBenchmarks.GetConditionBenchmarkInterpretation(benchmarkID, score, scale, gender, age)

		' Option Compare Text makes these matches case-insensitive, so "far below" also selects
		' the last case.
		Select Case interpretation
			Case "At or above"
				compareText = "Your " & sHealth & " appears to be the same or better."
			Case "Below"
				compareText = "Your " & sHealth & " appears to be worse"
			Case "Far Below"
				compareText = "Your " & sHealth & " appears to be much worse"
        End Select

        Return compareText

    End Function

    ''' <summary>
    ''' Maps a summary score to a chart image file name, clamping the ends: 71 or more gives
    ''' "more70.gif", 29 or less gives "less30.gif", and 30 to 70 give their own number, e.g. 70
    ''' gives "70.gif". Callers append the result to the template's Src, optionally after a prefix
    ''' such as "sf-10-".
    ''' </summary>
    Private Function getSummaryScaleScoreImageSuffix(ByVal SummaryScaleScore As Integer) As String

        Dim sScoreImageSuffix As String

        If SummaryScaleScore > 70 Then
            sScoreImageSuffix = "more70"
        ElseIf SummaryScaleScore < 30 Then
            sScoreImageSuffix = "less30"
        Else
            sScoreImageSuffix = SummaryScaleScore.ToString
        End If
        sScoreImageSuffix = sScoreImageSuffix & ".gif"

        Return sScoreImageSuffix

    End Function

    ''' <summary>
    ''' Maps SurveyID to the survey logo file. IDs 2, 12 and 14 share one image, as do 4, 11 and 13.
    ''' Any unlisted ID yields just ".gif".
    ''' </summary>
    Private Function getSurveyImageSuffix(ByVal SurveyID As Integer) As String

        Dim sSurveyImageSuffix As String = String.Empty

        Select Case SurveyID
            Case 1
                sSurveyImageSuffix = "sf36white"
            Case 2, 12, 14
                sSurveyImageSuffix = "sf36v2white"
            Case 3
                sSurveyImageSuffix = "sf12white"
            Case 4, 11, 13
                sSurveyImageSuffix = "sf12v2white"
            Case 5
                sSurveyImageSuffix = "sf8white"
        End Select

        sSurveyImageSuffix = sSurveyImageSuffix & ".gif"
        Return sSurveyImageSuffix

    End Function

    ''' <summary>
    ''' Converts a benchmark mean into a left offset in pixels on the summary chart. The mean is
    ''' shifted by the 30-point floor, multiplied by 7 px per point and offset by 27 px. Example: a
    ''' mean of 45.3 gives 15.3*7+27 = 134.1, rounded to 134. A result of 0 tells the caller not to
    ''' place the red line.
    ''' </summary>
    Private Function CalculateBenchmarkPixels(mean As Double) As Int32

        '*** Begin CR 1507 & CR 1508
        Dim bench36ItemMinimumPoint As Double = 30.0
        Dim bench36ItemMaximumPoint As Double = 40.0
        Dim bench36ItemTenPoints As Int32 = 7
        Dim bench36ItemStartingPixelPoint As Int32 = 27
        Dim bench36MeanScore As Double

        ' Subtracting the 30-point floor makes a mean of 30 or below come out at 0 or less, which
        ' the next test rejects.
        bench36MeanScore = mean - bench36ItemMinimumPoint
        If bench36MeanScore <= 0 Then
            '*** Leave pixel value at 0
            CalculateBenchmarkPixels = 0
        Else
            ' The 40-point limit means a mean above 70 is also off the chart and returns 0. A mean
            ' of exactly 70 gives 40*7+27 = 307 px, the rightmost position.
            If bench36MeanScore > bench36ItemMaximumPoint Then
                '*** Leave pixel value at 0
                CalculateBenchmarkPixels = 0
            Else
                '*** Set shifted pixels based on score
                CalculateBenchmarkPixels = CType((bench36MeanScore * bench36ItemTenPoints) + bench36ItemStartingPixelPoint, Int32)
            End If
        End If
        '*** End CR 1507 & CR 1508

    End Function

    ''' <summary>
    ''' Added Normative Comparison for specific answers
    ''' </summary>
    Private Function SetDisplayStyleForAffectedAreas(ByVal scaleName As String, ByVal oSurveyReport As SFSurveyReport, ByRef visibleCount As Int32) As String
        ' Decides whether one scale's "area affecting" item is shown, from the text of the
        ' respondent's answers. It returns "display:none;" by default and "" when the answer text
        ' matches, in which case it also adds one to the caller's ByRef visibleCount. A scale name
        ' with no case leaves both unchanged.
        Dim display_none As String = "display:none;"
        oSurvey.SurveyID = 5 ' Assumed Short Version of SF was used
        ' Scale codes are PF, RP, BP, GH for the physical container and VT, SF, RE, MH for the
        ' emotional one, as passed by loadSFReportElements.
        Select Case scaleName
            Case "PF"
                ' SurveyID 5 reads a single SF8 item per scale; every other survey reads one or
                ' two of the longer form's items.
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim PF01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8PF", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8PF")), -1, oSurveyReport.SurveyData.RawData("SF8PF")), Int32))
                    If PF01Response IsNot Nothing Then
                        ' Contains compares case-sensitively, so the text is lower-cased first.
                        ' The second test first strips HTML tags with a non-greedy "<.*?>", so
                        ' "could <b>not</b> do physical activities" still matches.
                        If PF01Response.ResponseText.ToLower.Contains("quite a lot") Or System.Text.RegularExpressions.Regex.Replace(PF01Response.ResponseText, "<.*?>", String.Empty).ToLower.Contains("could not do physical activities") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim PF02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "PF02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("PF02")), -1, oSurveyReport.SurveyData.RawData("PF02")), Int32))
                    Dim PF04Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "PF04", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("PF04")), -1, oSurveyReport.SurveyData.RawData("PF04")), Int32))
                    ' Both items must have a response; if either lookup returns Nothing the area
                    ' stays hidden.
                    If PF02Response IsNot Nothing And PF04Response IsNot Nothing Then
                        ' Shown when both answers contain "little", or either contains "a lot".
                        ' The test looks for substrings, so "a little" counts as "little".
                        If (PF02Response.ResponseText.ToLower.Contains("little") And PF04Response.ResponseText.ToLower.Contains("little")) Or (PF02Response.ResponseText.ToLower.Contains("a lot") Or PF04Response.ResponseText.ToLower.Contains("a lot")) Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "RP"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim RP01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8RP", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8RP")), -1, oSurveyReport.SurveyData.RawData("SF8RP")), Int32))
                    ' Same pattern as the SF8 physical functioning test, with the daily work
                    ' wording.
                    If RP01Response IsNot Nothing Then
                        If RP01Response.ResponseText.ToLower.Contains("quite a lot") Or System.Text.RegularExpressions.Regex.Replace(RP01Response.ResponseText, "<.*?>", String.Empty).ToLower.Contains("could not do daily work") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim RP02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "RP02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("RP02")), -1, oSurveyReport.SurveyData.RawData("RP02")), Int32))
                    Dim RP03Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "RP03", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("RP03")), -1, oSurveyReport.SurveyData.RawData("RP03")), Int32))
                    If RP02Response IsNot Nothing And RP03Response IsNot Nothing Then
                        ' Shown when both answers contain "most", or either contains "all".
                        If (RP02Response.ResponseText.ToLower.Contains("most") And RP03Response.ResponseText.ToLower.Contains("most")) Or (RP02Response.ResponseText.ToLower.Contains("all") Or RP03Response.ResponseText.ToLower.Contains("all")) Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "BP"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim BP01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8BP", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8BP")), -1, oSurveyReport.SurveyData.RawData("SF8BP")), Int32))
                    If BP01Response IsNot Nothing Then
                        ' Any answer containing "severe" qualifies, which already includes "very
                        ' severe".
                        If BP01Response.ResponseText.ToLower.Contains("severe") Or System.Text.RegularExpressions.Regex.Replace(BP01Response.ResponseText, "<.*?>", String.Empty).ToLower.Contains("very severe") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim BP02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "BP02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("BP02")), -1, oSurveyReport.SurveyData.RawData("BP02")), Int32))
                    If BP02Response IsNot Nothing Then
                        ' On the longer form a single pain item decides it: "quite a bit" or
                        ' "extremely".
                        If BP02Response.ResponseText.ToLower.Contains("quite a bit") Or BP02Response.ResponseText.ToLower.Contains("extremely") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "GH"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim GH01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8GH", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8GH")), -1, oSurveyReport.SurveyData.RawData("SF8GH")), Int32))
                    If GH01Response IsNot Nothing Then
                        ' "fair" or any text containing "poor", including "very poor", shows the
                        ' general health area.
                        If GH01Response.ResponseText.ToLower.Contains("fair") Or GH01Response.ResponseText.ToLower.Contains("poor") Or GH01Response.ResponseText.ToLower.Contains("very poor") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim GH01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "GH01", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("GH01")), -1, oSurveyReport.SurveyData.RawData("GH01")), Int32))
                    If GH01Response IsNot Nothing Then
                        ' The longer form uses the same general health rule with its own item
                        ' code.
                        If GH01Response.ResponseText.ToLower.Contains("fair") Or GH01Response.ResponseText.ToLower.Contains("poor") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "VT"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim VT01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8VT", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8VT")), -1, oSurveyReport.SurveyData.RawData("SF8VT")), Int32))
                    If VT01Response IsNot Nothing Then
                        ' For vitality, low answers qualify: "a little" or "none".
                        If VT01Response.ResponseText.ToLower.Contains("a little") Or VT01Response.ResponseText.ToLower.Contains("none") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim VT02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "VT02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("VT02")), -1, oSurveyReport.SurveyData.RawData("VT02")), Int32))
                    If VT02Response IsNot Nothing Then
                        ' On the longer form "little" also catches "a little", and "none" is
                        ' matched as well.
                        If VT02Response.ResponseText.ToLower.Contains("little") Or VT02Response.ResponseText.ToLower.Contains("none") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "SF"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim SF01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8SF", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8SF")), -1, oSurveyReport.SurveyData.RawData("SF8SF")), Int32))
                    If SF01Response IsNot Nothing Then
                        ' Same SF8 pattern as PF and RP, with the social activities wording.
                        If SF01Response.ResponseText.ToLower.Contains("quite a lot") Or System.Text.RegularExpressions.Regex.Replace(SF01Response.ResponseText, "<.*?>", String.Empty).ToLower.Contains("could not do social activities") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim SF02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF02")), -1, oSurveyReport.SurveyData.RawData("SF02")), Int32))
                    If SF02Response IsNot Nothing Then
                        ' A single social functioning item: "all" or "most" qualifies.
                        If SF02Response.ResponseText.ToLower.Contains("all") Or SF02Response.ResponseText.ToLower.Contains("most") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "RE"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim RE01Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8RE", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8RE")), -1, oSurveyReport.SurveyData.RawData("SF8RE")), Int32))
                    If RE01Response IsNot Nothing Then
                        ' Same SF8 pattern, with the daily activities wording.
                        If RE01Response.ResponseText.ToLower.Contains("quite a lot") Or System.Text.RegularExpressions.Regex.Replace(RE01Response.ResponseText, "<.*?>", String.Empty).ToLower.Contains("could not do daily activities") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim RE02Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "RE02", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("RE02")), -1, oSurveyReport.SurveyData.RawData("RE02")), Int32))
                    Dim RE03Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "RE03", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("RE03")), -1, oSurveyReport.SurveyData.RawData("RE03")), Int32))
                    If RE02Response IsNot Nothing And RE03Response IsNot Nothing Then
                        ' The longer form uses the same two-item rule as RP, with its own RE item
                        ' codes.
                        If (RE02Response.ResponseText.ToLower.Contains("most") And RE03Response.ResponseText.ToLower.Contains("most")) Or (RE02Response.ResponseText.ToLower.Contains("all") Or RE03Response.ResponseText.ToLower.Contains("all")) Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
            Case "MH"
                If oCurrentSurvey.SurveyID = 5 Then
                    '**** NOTE: These short version response texts might not match any longer.  Affects SF 8 version only.
                    Dim SF8MHResponse As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "SF8MH", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("SF8MH")), -1, oSurveyReport.SurveyData.RawData("SF8MH")), Int32))
                    If SF8MHResponse IsNot Nothing Then
                        ' The SF8 mental health item qualifies on "quite a lot" or "extremely".
                        If SF8MHResponse.ResponseText.ToLower.Contains("quite a lot") Or SF8MHResponse.ResponseText.ToLower.Contains("extremely") Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                Else
                    Dim MH03Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "MH03", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("MH03")), -1, oSurveyReport.SurveyData.RawData("MH03")), Int32))
                    Dim MH04Response As Response = oCurrentSurvey.GetQuestionResponse(scaleName, "MH04", CType(IIf(IsDBNull(oSurveyReport.SurveyData.RawData("MH04")), -1, oSurveyReport.SurveyData.RawData("MH04")), Int32))
                    If MH03Response IsNot Nothing And MH04Response IsNot Nothing Then
                        ' Shown when the first item contains "little" or "none", or the second
                        ' contains "all" or "most"; both responses must exist.
                        If MH03Response.ResponseText.ToLower.Contains("little") Or MH03Response.ResponseText.ToLower.Contains("none") Or (MH04Response.ResponseText.ToLower.Contains("all") Or MH04Response.ResponseText.ToLower.Contains("most")) Then
                            display_none = ""
                            visibleCount += 1
                        End If
                    End If
                End If
        End Select
        ' The returned string is assigned straight to the element's Style, so "" clears any inline
        ' style and reveals the element.
        Return display_none
    End Function

    ''' <summary>
    ''' Each read-only property returns the model field that loadDisplayReport last replaced;
    ''' loadReportElements reads the models only through these.
    ''' </summary>
    Private ReadOnly Property SFSurveyReportObject() As SFSurveyReport
        Get
            Return _SFSurveyReport
        End Get
    End Property

    Private ReadOnly Property SF10SurveyReportObject() As SF10SurveyReport
        Get
            Return _SF10SurveyReport
        End Get
    End Property

    Private ReadOnly Property ACTSurveyReportObject() As ACTSurveyReport
        Get
            Return _ACTSurveyReport
        End Get
    End Property

    Private ReadOnly Property RIS6SurveyReportObject() As RIS6SurveyReport
        Get
            Return _RIS6SurveyReport
        End Get
    End Property

    Private ReadOnly Property SFMHSurveyReportObject() As SFMHSurveyReport
        Get
            Return _SFMHSurveyReport
        End Get
    End Property

    Private ReadOnly Property SFPAINSurveyReportObject() As SFPAINSurveyReport
        Get
            Return _SFPAINSurveyReport
        End Get
    End Property

    Private ReadOnly Property MOSSleepSurveyReportObject() As MOSSleepRevised2010SurveyReport
        Get
            Return _MOSSleepSurveyReport
        End Get
    End Property

End Class
