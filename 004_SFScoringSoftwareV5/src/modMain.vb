' Holds the shared constants, enumerations, global state and helper routines of a desktop
' application that scores health-survey data. At startup LoadSurveys reads the project database
' config and the survey list config, then each survey's own XML file. It fills
' colAvailableSurveys, colItemSurveys and colScaleSurveys with Survey objects that carry their
' norms, scoring and MDE methods, recalls, scales, items and responses. The license helpers turn a
' survey ID into a product ID by scanning colItemSurveys, so they give real answers only after
' LoadSurveys has run, and each call reads the license key afresh through LicenseKey. Settings
' live under ROOT_HIVE & SETTINGS_HIVE in the LocalMachine registry hive; LoadAppDefaults seeds
' them on first run and ReadSavedUserSetting reads them back. Option Compare Text makes every =
' and Select Case string comparison in this module ignore case, which matters for the HT checks,
' mask matching and the sort choice.
Option Compare Text

Imports System.Web
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports Microsoft.Win32
Imports QMScoring2009
Imports Scripting
Imports QMLicensingV2

Module modMain
    ''' <summary>
    ''' GetFormName has this same signature, so it can queue itself through Form.BeginInvoke onto
    ''' the thread that owns a form and read the name there.
    ''' </summary>
    Private Delegate Function GetFormTitleDelegate(ByVal f As Form) As String
#Region " Constants "
    Public Const EXCEPTION_SEPERATOR As String = "========================================================================================="
    ''' <summary>
    ''' These are file names only; the fields below prefix them with Application.StartupPath and the
    ''' config folder, so sXMLConfigPath, for example, ends in
    ''' \config\scoring_software_survey_config.xml.
    ''' </summary>
    Public Const SURVEY_XML_FILE As String = "scoring_software_survey_config.xml"
    Public Const PROJECT_DB_CONFIG_FILE As String = "ProjectDBConfig.xml"
    Public Const LOADING_SURVEYS As String = "Loading Settings..."
    Public Const SURVEYS_LOADED As String = "Settings Loaded."
    Public Const COPYRIGHT As String = "Copyright"
    Public Const COPYRIGHT_YEAR As Integer = 2011
    Public Const SELECT_SURVEY As String = "Select Survey..."
    Public Const RECORD_HEADER As String = "Data File Record Number"
    Public Const COMMA_DELIMITER As String = ","
    Public Const PIPE_DELIMITER As String = "|"
    Public Const SPACE_DELIMITER As String = " "
    Public Const TAB_DELIMITER As String = ControlChars.Tab
    Public Const PATH_DELIMITER As String = "/"
    Public Const FOLDER_DELIMITER As String = "\"
    Public Const COMPANY_NAME As String = "DraleTra Incorporated"
    Public Const PRODUCT_NAME As String = "Health Outcomes Scoring Software 5.0"
    ''' <summary>
    ''' String form of -1. LoadSurveys uses the same number as the SurveyID of the placeholder entry
    ''' and as the Value of a response whose attributes fail to parse.
    ''' </summary>
    Public Const QM_MISSING As String = "-1"
    Public Const SCORED As String = "_scored."

    Public Const HT_RECALL_TEXT_MASK As String = "[HT_RECALL_TEXT]"
    Public Const RECALL_TEXT_MASK As String = "[RECALL_TEXT]"
    Public Const EMPHASIZE_TEXT_MASK As String = "[EMPHASIZE]"
    Public Const END_EMPHASIZE_TEXT_MASK As String = "[ENDEMPHASIZE]"

    Public Const CONFIG_DIR As String = "config"
    Public Const REPORT_DIR As String = PRODUCT_NAME
    Public Const TEMPLATES_DIR As String = "templates"
    Public Const DEMO_DIR As String = "demo"
    ''' <summary>
    ''' LoadAppDefaults combines PERIOD, COMMA_DELIMITER, SPACE_DELIMITER and NINE into the
    ''' first-run missing-data mask list.
    ''' </summary>
    Public Const PERIOD As String = "."
    Public Const NINE As String = "9"
    Public Const NORMS_98_VALUE As Integer = 1
    Public Const NORMS_90_VALUE As Integer = 1
    Public Const QM_URL As String = "http://www.draletra.example"
    Public Const QM_PRODUCTS_URL As String = "http://www.draletra.example/products"
    Public Const FILE_PROTOCOL As String = "file:///"
    Public Const AGG_REPORT_MIN_RECORDS As Integer = 1
    ''' <summary>
    ''' Passed as the first argument to every LicenseKey call in this module, both GetLicenseKey and
    ''' DecrementCredits. It is private, so other modules reach licensing only through the helpers
    ''' below.
    ''' </summary>
    Private p_authToken As String = "YOUR-LICENSE-AUTH-TOKEN"
#End Region

#Region " Registry Constants "
    ''' <summary>
    ''' Visual Basic does not treat the backslash as an escape, so these literals hold doubled
    ''' backslashes exactly as typed. ROOT_HIVE &amp; SETTINGS_HIVE is the one subkey that
    ''' LoadAppDefaults writes and ReadSavedUserSetting reads, and both always use LocalMachine.
    ''' </summary>
    Public Const ROOT_HIVE As String = "Software\\DraleTra Incorporated\\" & PRODUCT_NAME
    Public Const SETTINGS_HIVE As String = "\\" & "Default Settings"
    ''' <summary>
    ''' Value names stored under the settings subkey. DEFAULT_SURVEYID is also the column name that
    ''' LoadRecentProjectsTreeview reads from the PROJECT table.
    ''' </summary>
    Public Const DEFAULT_SURVEYID As String = "SurveyID"
    Public Const DEFAULT_NORMID As String = "NormID"
    Public Const DEFAULT_DATA_DIR As String = "Data Directory"
    Public Const DEFAULT_SAVE_DIR As String = "Save Directory"
    Public Const DEFAULT_ITEM_SURVEY As String = "Default Item Survey"
    Public Const DEFAULT_SCALE_SURVEY As String = "Default Scale Survey"
    Public Const DEFAULT_RECALL As String = "Default Recall"
    Public Const DEFAULT_NORMS As String = "Default Norms"
    Public Const DEFAULT_MDE_METHOD As String = "Default MDE Method"
    Public Const DEFAULT_USE_UI As String = "Use UI"
    Public Const DEFAULT_USE_OBLIQUE As String = "Use Oblique"
    Public Const DEFAULT_SCALE_SCORING_METHOD As String = "Default Scale Scoring Method"
    Public Const ACTIVATION_KEY As String = "Activation Key"
    Public Const PURCHASE_DATE_KEY As String = "Purchase Date"
    Public Const ACTIVATION_DATE_KEY As String = "Activation Date"
    Public Const USER_NAME As String = "User Name"
    Public Const SILENT_MODE As String = "Use Silent Mode"
    Public Const VALIDATE_INPUT As String = "Validate Input Data"
    Public Const MISSING_DATA_MASKS As String = "Missing Data Masks"
    Public Const DEFAULT_MISSING_DATA_MASK As String = "Default Missing Data Mask"
    Public Const FIRST_RUN As String = "First Run"
    Public Const DEFAULT_SURVEY_FORM_PAGE_FORMAT As String = "Default Survey Form Page Format"
    Public Const DEFAULT_SURVEY_FORM_ACTION As String = "Default Survey Form Action"

#End Region

#Region " Help Id Constants "
    'Menu help file locations
    Public Const IDH_DATAFILE As Integer = 1030
    Public Const IDH_GETTING_STARTED As Integer = 1020
    Public Const IDH_SURVEYS As Integer = 1010
    Public Const IDH_WELCOME As Integer = 1000
#End Region

#Region " Survey Constants "
    ''' <summary>
    ''' Suffixes are added by plain concatenation, so PF_NBS holds 'PF_NBS' and PF_V1 holds 'PF_V1';
    ''' the empty string in the middle adds nothing.
    ''' </summary>
    Public Const NBS_SUFFIX As String = "_NBS"

    ' SF-36v1 and SF-36+
    Public Const PF As String = "PF"
    Public Const PF_NBS As String = PF & "" & NBS_SUFFIX
    Public Const PF_V1 As String = PF & "_V1"
    Public Const RP As String = "RP"
    Public Const RP_NBS As String = RP & "" & NBS_SUFFIX
    Public Const RP_V1 As String = RP & "_V1"
    Public Const BP As String = "BP"
    Public Const BP_NBS As String = BP & "" & NBS_SUFFIX
    Public Const BP_V1 As String = BP & "_V1"
    Public Const GH As String = "GH"
    Public Const GH_NBS As String = GH & "" & NBS_SUFFIX
    Public Const GH_V1 As String = GH & "_V1"
    Public Const VT As String = "VT"
    Public Const VT_NBS As String = VT & "" & NBS_SUFFIX
    Public Const VT_V1 As String = VT & "_V1"
    Public Const SF As String = "SF"
    Public Const SF_NBS As String = SF & "" & NBS_SUFFIX
    Public Const SF_V1 As String = SF & "_V1"
    Public Const RE As String = "RE"
    Public Const RE_NBS As String = RE & "" & NBS_SUFFIX
    Public Const RE_V1 As String = RE & "_V1"
    Public Const MH As String = "MH"
    Public Const MH_NBS As String = MH & "" & NBS_SUFFIX
    Public Const MH_V1 As String = MH & "_V1"
    Public Const PCS As String = "PCS"
    Public Const MCS As String = "MCS"

    Public Const PCS8 As String = "PCS8"
    Public Const MCS8 As String = "MCS8"

    Public Const RCI As String = "RCI"

    'SF-12v1 and SF-12v2
    Public Const UTIL As String = "SF6D"
    Public Const UTIL_R2 As String = "SF6D_R2"

    'SF-36v1 Log Linear Conversion
    Public Const PCS_OBL As String = "PCS_OBL"
    Public Const MCS_OBL As String = "MCS_OBL"

    Public Const MEDICAL_EXPENDITURE As String = "MedicalExpenditure"


    ''' <summary>
    ''' A literal text marker, not a null reference; comparing against it means comparing against
    ''' the six characters (null).
    ''' </summary>
    Public Const NULL_VALUE As String = "(null)"

    'Specific surveys considered cannonically special in Health Outcomes Scoring Software

    Public Const SF36v2_TEMPLATES As String = "SF-36v2"
    Public Const SF36_TEMPLATES As String = "SF-36"
    Public Const SF12v2_TEMPLATES As String = "SF-12v2"
    Public Const SF12_TEMPLATES As String = "SF-12"
    Public Const SF8_TEMPLATES As String = "SF-8"

    Public Const REPORT_PLACEHOLDER_DIR As String = "common"
    Public Const REPORT_PLACEHOLDER_INDEX As String = "index.html"
    Public Const REPORT_PLACEHOLDER_MDE As String = "mde.html"
    Public Const REPORT_PLACEHOLDER_SUMMARY As String = "summary.html"
    Public Const NO_REPORTS As String = "No Reports Available"

#End Region

#Region " Enumerations "
    ''' <summary>
    ''' Both form enums start at 1. LoadAppDefaults stores them through CStr, which yields the
    ''' number as text, so the registry holds 1 for OnePage and 1 for ProjectMain rather than the
    ''' member names.
    ''' </summary>
    Public Enum SURVEY_FORM_PAGE_FORMAT
        OnePage = 1
        MultiPage = 2
    End Enum

    Public Enum SURVEY_FORM_ACTION
        ProjectMain = 1
        DisplayReport = 2
        TakeSurvey = 3
    End Enum

    Public Enum QM_NORM_YEARS
        NINETY = 0
        NINETY_EIGHT = 1
        OUGHT_NINE = 2
    End Enum

    Public Enum QM_NORM_ELEMENTS
        mean = 0
        stddev = 1
    End Enum

    Public Enum QM_WEIGHT_ELEMENTS
        PCS = 0
        MCS = 1
    End Enum

    Public Enum QM_MDE_RULES
        NO_ESTIM = 0
        one_item = 1
        half_scale = 2
    End Enum

    Public Enum QM_RECALL_PERIODS
        FOUR_WEEKS = 0
        ONE_WEEK = 1
        ONE_DAY = 2
    End Enum

    ''' <summary>
    ''' LoadRecentProjectsTreeview adds 1 to a stored DQE status to pick a tree icon: UNKNOWN 0
    ''' gives image 1 (yellow), PASSED 1 gives 2 (green) and FAILED 2 gives 3 (red). Image 4 (grey)
    ''' is used when the survey has no DQE at all.
    ''' </summary>
    Public Enum DQE_STATUS
        UNKNOWN = 0
        PASSED = 1
        FAILED = 2
        NA = 3
    End Enum

    ''' <summary>
    ''' Values start at 1; iFileFormat below begins at Unknown, which is 4.
    ''' </summary>
    Public Enum FileFormats
        Comma = 1
        Tab = 2
        Space = 3
        Unknown = 4
    End Enum

    Public Enum ActivationKeyStates
        ApplicationKeyActive = 1
        ApplicationKeyInActive = 2
        ApplicationKeyInvalid = 3
        ApplicationKeyExpired = 4
    End Enum


#End Region

#Region " Declarations "
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    '' Saved Survey Instruments
    Public oXMLDoc As New XmlDocument
    ''' <summary>
    ''' LoadSurveys fills this from sProjectDBConfigFile. A failed or empty load ends the process
    ''' there, so later code can expect a loaded document.
    ''' </summary>
    Public xmlProjectConfigDoc As New XmlDocument
    Public xmlRecentProjectsDoc As New XmlDocument
    ''' <summary>
    ''' After LoadSurveys, colAvailableSurveys holds each parsed survey and colItemSurveys holds the
    ''' Select Survey placeholder followed by each survey. colScaleSurveys holds the placeholder
    ''' plus only those surveys with at least one scale scoring method. GetProductID scans
    ''' colItemSurveys.
    ''' </summary>
    Public colAvailableSurveys As New Surveys
    Public colItemSurveys As New Surveys
    Public colScaleSurveys As New Surveys
    '' Scoring Objects
    Public oSF36Scoring As SF36Class
    Public oSF36v2Scoring As SF36V2Class
    Public oSF12Scoring As SF12Class
    Public oSF12v2Scoring As SF12v2Class
    Public oSF8Scoring As SF8Class

    Public oItemDictionary As DictionaryClass

    '' Application License Info
    Public bProductActivated As Boolean
    Public iActivationKeyStatus As Integer
    Public sCSSContents As String

    '' Report Constants
    Public sReportTitle As String

    '' Data Formatting
    Public sMissingDataMasks() As String
    ''' <summary>
    ''' LoadAppDefaults sets the mask array and the default mask, from built-in values on first run
    ''' and from the registry afterwards. IsInMissingDataMasks compares input values against the
    ''' array.
    ''' </summary>
    Public sDefaultMissingDataMask As String
    Public sDefaultSurveyFormPageFormat As String
    Public sDefaultSurveyFormAction As String

    '' Project-Wide Customizations
    Public colItemBenchmarks As New Benchmarks

    ''SF10 Scoring
    Public colSFNorms As New SFNorms


    ''' <summary>
    ''' Holds the one project window. ShowProjectMainForm reuses it while it is not disposed and
    ''' builds a new frmProjectMain otherwise.
    ''' </summary>
    Public frmProjectMain As Form
    Public sXSDConfigPath As String

    Public iFileFormat As Integer = FileFormats.Unknown
    Public bAppStarted As Boolean = False
    ''' <summary>
    ''' Starting values only. LoadAppDefaults overwrites both and falls back to True for either when
    ''' its registry value is missing or is not a Boolean.
    ''' </summary>
    Public bSilentMode As Boolean = False
    Public bValidateInput As Boolean = True
    Public oSurvey As Survey
    Public oCurrentSurvey As Survey

    ''' <summary>
    ''' Module fields initialise in declaration order on first use of the module, so sMyDocuments
    ''' must stay above the paths built from it. If it were moved below them it would still be
    ''' Nothing there, and those paths would begin with a bare backslash.
    ''' </summary>
    Public sMyDocuments As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
    Public sProgramFiles As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & FOLDER_DELIMITER & COMPANY_NAME & FOLDER_DELIMITER & PRODUCT_NAME
    ''' <summary>
    ''' Per-user data sits under My Documents, then COMPANY_NAME, then PRODUCT_NAME. Config files
    ''' sit in the config subfolder of the startup folder. sXMLConfigBasePath ends with a backslash,
    ''' which GetXMLSurveyDocFromConfig relies on when it appends a bare file name.
    ''' </summary>
    Public sDefaultDatabasePath As String = sMyDocuments & FOLDER_DELIMITER & COMPANY_NAME & FOLDER_DELIMITER & PRODUCT_NAME
    Public sProjectDBConfigFile As String = Application.StartupPath & FOLDER_DELIMITER & CONFIG_DIR & FOLDER_DELIMITER & PROJECT_DB_CONFIG_FILE
    Public sXMLConfigBasePath As String = Application.StartupPath & FOLDER_DELIMITER & CONFIG_DIR & FOLDER_DELIMITER
    Public sXMLConfigPath As String = Application.StartupPath & FOLDER_DELIMITER & CONFIG_DIR & FOLDER_DELIMITER & SURVEY_XML_FILE
    Public sRecentProjectsDoc As String = sMyDocuments & FOLDER_DELIMITER & COMPANY_NAME & FOLDER_DELIMITER & PRODUCT_NAME & FOLDER_DELIMITER & "recent_projects.xml"
    Public sSurveyXSLTFile As String = Application.StartupPath & FOLDER_DELIMITER & PATH_DELIMITER & "xslt" & PATH_DELIMITER & "surveyForm.xslt"
    Public sImagePath As String = Application.StartupPath & FOLDER_DELIMITER & "images"
    Public sAppStartup As String = Application.StartupPath
    ''' <summary>
    ''' Created as soon as the module initialises. ShowMainForm replaces it with a fresh instance
    ''' each time, and LoadRecentProjectsTreeview reads its cboSort and tvRecentProjects controls.
    ''' </summary>
    Public frmMain As New frmMain
    Public oProduct As New ProductModule
    Public oCurrentProject As New Project
    Public oCurrentMember As New Member
    Public oAggReport As New AggregateReport
    Public sHelpPath As String = "file://" & sAppStartup & "\help\UsersGuide.pdf"

    ''' <summary>
    ''' The False argument ignores user overrides of the en-US settings, so this format always uses
    ''' a period as the decimal separator, whatever the machine locale.
    ''' </summary>
    Public enUS_NumberFormatInfo As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat
#End Region

#Region " Functions "
#Region " Survey Functions "
    ''' <summary>
    ''' Runs once at startup and must finish before any survey-ID license helper or the
    ''' recent-projects tree is used. It resets the survey collections and loads the two config
    ''' documents, ending the process if either fails. Then, for each SURVEY entry, it loads the
    ''' survey's own XML file, builds one Survey with its norms, scale scoring methods, MDE methods,
    ''' recalls, scales, items and responses, and adds it to the collections.
    ''' </summary>
    Public Sub LoadSurveys()

        ' A single placeholder instance, with ID -1 and the Select Survey... text, heads both the
        ' item and the scale collections.
        Dim oNewSurvey As New Survey

        '' Clear out the collections just to be extra safe
        With oNewSurvey
            .SurveyID = -1
            .SurveyName = SELECT_SURVEY
        End With
        ' After these clears colAvailableSurveys is empty and the item and scale collections each
        ' hold only the placeholder, so calling LoadSurveys again rebuilds them instead of
        ' appending duplicates.
        colAvailableSurveys.Clear()
        colItemSurveys.Clear()
        colItemSurveys.Add(oNewSurvey)
        colScaleSurveys.Clear()
        colScaleSurveys.Add(oNewSurvey)
        colItemSurveys.Clear()
        colItemSurveys.Add(oNewSurvey)

        ' DoEvents lets pending window messages run during the long parse so the UI repaints. It
        ' also means other handlers can run while the shared collections are only partly filled.
        Application.DoEvents()
        Dim iSurvey, iItem, iScale, iResponse, i, j, k, l, m, n As Integer
        n = 0

        '' ----
        '' Read the list of available surveys from the configuration file
        '' ----
        Dim sXMLConfigFile As String = String.Empty

        'Open the database config file
        Try
            ' A load exception and a document that loads but is empty are both fatal: the user
            ' sees the message and End stops the process at once, without raising form closing
            ' events.
            xmlProjectConfigDoc.Load(sProjectDBConfigFile)

            If xmlProjectConfigDoc.InnerXml = String.Empty Then
                MsgBox("Unable to open the project  configuration file: """ & sXMLConfigPath & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
                End
            End If
        Catch ex As Exception
            '' there is a problem with the XML file
            MsgBox("Unable to open the project  configuration file: """ & sXMLConfigPath & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
            End
        End Try
        'Open the survey configuration file
        Try
            ' The survey list config gets the same fatal handling. oXMLDoc keeps this document,
            ' although GetXMLConfigFileFromSurveyId reloads it from disk later.
            oXMLDoc.Load(sXMLConfigPath)
            If oXMLDoc.InnerXml = String.Empty Then
                MsgBox("Unable to open the project survey configuration file: """ & sXMLConfigPath & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
                End
            End If
        Catch ex As Exception
            '' there is a problem with the XML file
            MsgBox("Unable to open the project survey configuration file: """ & sXMLConfigPath & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", MsgBoxStyle.OkOnly, "Cannot Load Configuration File")
            End
        End Try

        Dim rSurveysDoc As XmlElement = oXMLDoc.DocumentElement

        ' The path is relative to the root element, so entries must sit at root/SURVEYS/SURVEY,
        ' and each needs xml_config and id attributes. GetXMLConfigFileFromSurveyId finds the same
        ' nodes only when the root element is named QM_DESKTOP_SETTINGS.
        Dim rSurveyNodes As XmlNodeList = rSurveysDoc.SelectNodes("SURVEYS/SURVEY")

        '' Add all surveys to the survey collections
        For iSurvey = 0 To rSurveyNodes.Count - 1

            Application.DoEvents()
            ' oSurvey is the module-wide field, reassigned for each entry; after the loop it still
            ' refers to the last survey loaded.
            oSurvey = New Survey
            Dim rSurveyNode As XmlNode = rSurveyNodes.Item(iSurvey)
            ' This read is outside any Try. For an entry without xml_config, GetNamedItem returns
            ' Nothing and the Value access throws, which ends LoadSurveys with the collections
            ' only partly built.
            sXMLConfigFile = rSurveyNode.Attributes.GetNamedItem("xml_config").Value

            Application.DoEvents()
            ' The per-survey file is the config folder plus the xml_config value, and its first
            ' SURVEYS/SURVEY node supplies everything below. A missing or malformed file throws
            ' out of LoadSurveys.
            Dim rSurvey As XmlNode = GetXMLSurveyNodeFromConfig(sXMLConfigFile)

            With oSurvey
                ' Required attributes are read in order inside one Try. The first missing or
                ' unconvertible one throws and skips every later assignment, optional flags
                ' included, yet the survey is still added. For example, a missing product_id
                ' leaves SurveyType, ReportType, the introduction and all the Has flags at their
                ' initial values.
                Try
                    .XMLConfig = rSurveyNode.Attributes.GetNamedItem("xml_config").Value
                    .SurveyID = CInt(rSurveyNode.Attributes.GetNamedItem("id").Value)
                    .SurveyName = rSurvey.Attributes.GetNamedItem("name").Value
                    .ScoringModule = rSurvey.Attributes.GetNamedItem("scoring_module").Value
                    .ProductID = CInt(rSurvey.Attributes.GetNamedItem("product_id").Value)
                    .SurveyType = rSurvey.Attributes.GetNamedItem("survey_type").Value
                    .ReportType = rSurvey.Attributes.GetNamedItem("report_type").Value
                    .SurveyIntroduction = rSurvey.Attributes.GetNamedItem("introduction").Value
                    ' Optional text attributes: when one is absent, the property keeps whatever
                    ' value it already had.
                    Try
                        .SurveyCopyright = rSurvey.Attributes.GetNamedItem("copyright").Value
                    Catch ex As Exception
                        '' do nothing, wasn't required
                    End Try
                    Try
                        .SurveyTrademark = rSurvey.Attributes.GetNamedItem("trademark").Value
                    Catch ex As Exception
                        '' do nothing, wasn't required
                    End Try
                    Try
                        .MDELabelText = rSurvey.Attributes.GetNamedItem("mde_label_text").Value
                    Catch ex As Exception
                        '' do nothing, wasn't required
                    End Try

                    ' Each capability flag accepts any text CBool can convert; an absent or
                    ' unconvertible value becomes False.
                    Try
                        .HasDQE = CBool(rSurvey.Attributes.GetNamedItem("has_dqe").Value)
                    Catch ex As Exception
                        .HasDQE = False
                    End Try
                    Try
                        .HasUtilityIndex = CBool(rSurvey.Attributes.GetNamedItem("has_utility_index").Value)
                    Catch ex As Exception
                        .HasUtilityIndex = False
                    End Try

                    Try
                        .HasUtilityIndex_R2 = CBool(rSurvey.Attributes.GetNamedItem("has_utility_index_r2").Value)
                    Catch ex As Exception
                        .HasUtilityIndex_R2 = False
                    End Try

                    Try
                        .HasOblique = CBool(rSurvey.Attributes.GetNamedItem("has_oblique").Value)
                    Catch ex As Exception
                        .HasOblique = False
                    End Try

                    Try
                        .HasMedicalExpenditure = CBool(rSurvey.Attributes.GetNamedItem("has_medical_expenditure").Value)
                    Catch ex As Exception
                        .HasMedicalExpenditure = False
                    End Try

                    Try
                        .HasRCI = CBool(rSurvey.Attributes.GetNamedItem("has_rci").Value)
                    Catch ex As Exception
                        .HasRCI = False
                    End Try

                    Try
                        .HasMHEnhanced = CBool(rSurvey.Attributes.GetNamedItem("has_MHEnhanced").Value)
                    Catch ex As Exception
                        .HasMHEnhanced = False
                    End Try

                    Try
                        .HasPainEnhanced = CBool(rSurvey.Attributes.GetNamedItem("has_pain_enhanced").Value)
                    Catch ex As Exception
                        .HasPainEnhanced = False
                    End Try

                    Try
                        .HasSET = CBool(rSurvey.Attributes.GetNamedItem("has_set").Value)
                    Catch ex As Exception
                        .HasSET = False
                    End Try
                    ' Unlike the other flags, a survey form is assumed present when
                    ' has_survey_form is absent or unconvertible.
                    Try
                        .HasSurveyForm = CBool(rSurvey.Attributes.GetNamedItem("has_survey_form").Value)
                    Catch ex As Exception
                        .HasSurveyForm = True
                    End Try
                Catch ex As Exception

                End Try
            End With

            ' Norm attributes are read in the order default, visible, name, value, tool_tip. A
            ' Norm is added even when a missing attribute stopped the assignments part way, so the
            ' collection can hold partly filled entries.
            Dim colNorms As Norms = New Norms
            Dim rNormNodes As XmlNodeList = rSurvey.SelectNodes("NORMS/NORM")
            For iNorm As Integer = 0 To rNormNodes.Count - 1
                Dim oNorm As Norm = New Norm

                Dim rNormNode As XmlNode = rNormNodes.Item(iNorm)
                With oNorm

                    Try
                        .IsDefault = CBool(rNormNode.Attributes.GetNamedItem("default").Value)
                        .IsVisible = CBool(rNormNode.Attributes.GetNamedItem("visible").Value)
                        .Name = rNormNode.Attributes.GetNamedItem("name").Value
                        .NormID = CInt(rNormNode.Attributes.GetNamedItem("value").Value)
                        .ToolTip = rNormNode.Attributes.GetNamedItem("tool_tip").Value
                    Catch ex As Exception
                        '' If an exception occured, then, there was no Default_Years attribute. Ignore it.
                    End Try

                End With
                Try
                    colNorms.Add(oNorm)
                Catch ex As Exception
                End Try
            Next
            Try
                oSurvey.Norms = colNorms
            Catch ex As Exception
            End Try

            ' The number of methods collected here decides, at the end of the loop, whether the
            ' survey also joins colScaleSurveys. A survey with no SCALE_SCORING_METHOD nodes stays
            ' out of that list.
            Dim colScaleScoringMethods As New ScaleScoringMethods
            Dim rScaleScoringMethodNodes As XmlNodeList = rSurvey.SelectNodes("SCALE_SCORING_METHODS/SCALE_SCORING_METHOD")
            For iScaleScoringMethod As Integer = 0 To rScaleScoringMethodNodes.Count - 1
                Dim oScaleScoringMethod As New ScaleScoringMethod

                Dim rScaleScoringMethodNode As XmlNode = rScaleScoringMethodNodes.Item(iScaleScoringMethod)
                With oScaleScoringMethod
                    Try
                        .MethodID = CInt(rScaleScoringMethodNode.Attributes.GetNamedItem("value").Value)
                        .IsVisible = CBool(rScaleScoringMethodNode.Attributes.GetNamedItem("visible").Value)
                        .MethodName = rScaleScoringMethodNode.Attributes.GetNamedItem("name").Value
                        .ToolTip = rScaleScoringMethodNode.Attributes.GetNamedItem("tool_tip").Value
                    Catch ex As Exception
                        ''No Scale Score Methods defined - Not an issue since an Item Survey.
                    End Try

                End With
                Try
                    colScaleScoringMethods.Add(oScaleScoringMethod)
                Catch ex As Exception
                End Try
            Next
            Try
                oSurvey.ScaleScoringMethods = colScaleScoringMethods
            Catch ex As Exception
            End Try

            ' Same pattern as the norms. is_advanced is read last, so an MDE method missing only
            ' that attribute keeps every other field.
            Dim colMDEMethods As New MDEMethods
            Dim rMDEMethodNodes As XmlNodeList = rSurvey.SelectNodes("MDE_METHODS/MDE_METHOD")
            For iMDEMethod As Integer = 0 To rMDEMethodNodes.Count - 1
                Dim oMDEMethod As New MDEMethod

                Dim rMDEMethodNode As XmlNode = rMDEMethodNodes.Item(iMDEMethod)
                With oMDEMethod
                    Try
                        .Value = CInt(rMDEMethodNode.Attributes.GetNamedItem("value").Value)
                        .IsDefault = CBool(rMDEMethodNode.Attributes.GetNamedItem("default").Value)
                        .IsVisible = CBool(rMDEMethodNode.Attributes.GetNamedItem("visible").Value)
                        .Name = rMDEMethodNode.Attributes.GetNamedItem("name").Value
                        .ToolTip = rMDEMethodNode.Attributes.GetNamedItem("tool_tip").Value
                        .IsAdvanced = CBool(rMDEMethodNode.Attributes.GetNamedItem("is_advanced").Value)
                    Catch ex As Exception
                        '' no mde for this survey
                    End Try

                End With
                Try
                    colMDEMethods.Add(oMDEMethod)
                Catch ex As Exception
                End Try
            Next
            Try
                oSurvey.MDEMethods = colMDEMethods
            Catch ex As Exception
            End Try

            ' The recall text attribute is spelled recal_text in the XML and must stay that way.
            ' ht_recall_text comes last, so a recall without it still gets its ID, name, text,
            ' flags and tool tip.
            Dim rRecallNodes As XmlNodeList = rSurvey.SelectNodes("RECALLS/RECALL")
            For i = 0 To rRecallNodes.Count - 1
                Dim rRecallNode As XmlNode = rRecallNodes.Item(i)

                Dim oNewRecall As New Recall
                With oNewRecall
                    Try
                        .RecallID = CInt(rRecallNode.Attributes.GetNamedItem("value").Value)
                        .RecallName = rRecallNode.Attributes.GetNamedItem("name").Value
                        .RecallText = rRecallNode.Attributes.GetNamedItem("recal_text").Value
                        .IsDefault = CBool(rRecallNode.Attributes.GetNamedItem("default").Value)
                        .IsVisible = CBool(rRecallNode.Attributes.GetNamedItem("visible").Value)
                        .ToolTip = rRecallNode.Attributes.GetNamedItem("tool_tip").Value
                        .HT_RecallText = rRecallNode.Attributes.GetNamedItem("ht_recall_text").Value
                    Catch ex As Exception
                        '' No Recall for this survey
                    End Try

                End With
                Try
                    oSurvey.Recalls.Add(oNewRecall)
                Catch ex As Exception
                    MsgBox("An error occurred loading the available surveys.", MsgBoxStyle.Exclamation, "Error!")
                End Try
            Next

            ' NumRequiredScales counts each scale whose name and description both read and whose
            ' name is not HT, ignoring case under Option Compare Text. For example, scales PF, RP
            ' and ht give a count of 2.
            Dim rScaleNodes As XmlNodeList = rSurvey.SelectNodes("SCALES/SCALE")
            For iScale = 0 To rScaleNodes.Count - 1
                Dim oNewScale As New Scale
                Dim rScaleNode As XmlNode = rScaleNodes.Item(iScale)

                With oNewScale
                    Try
                        .ScaleName = rScaleNode.Attributes.GetNamedItem("name").Value
                        .ScaleDescription = rScaleNode.Attributes.GetNamedItem("description").Value
                        If Not (oNewScale.ScaleName = "HT") Then
                            oSurvey.NumRequiredScales += 1
                        End If
                    Catch ex As Exception
                        '' do nothing, its the HT scale
                    End Try

                End With

                ' Items attach to a scale only through their scale attribute, matched by exact
                ' XPath string equality. An item that names no SCALE is never loaded, and two
                ' SCALE nodes with the same name each load and count the same items.
                Dim rItemNodes As XmlNodeList = rSurvey.SelectNodes("ITEMS/ITEM[@scale='" & oNewScale.ScaleName & "']")

                For iItem = 0 To rItemNodes.Count - 1
                    Dim oNewItem As New Item
                    Dim rItemNode As XmlNode = rItemNodes.Item(iItem)

                    '' first read the stem
                    Dim rItemStem = rSurvey.SelectSingleNode("ITEM_STEMS/ITEM_STEM[@number='" & rItemNode.Attributes.GetNamedItem("item_stem").Value & "']")
                    Dim oItemStem As New ItemStem
                    If Not rItemStem Is Nothing Then
                        With oItemStem
                            Try
                                .Number = CInt(rItemStem.Attributes.GetNamedItem("number").Value)
                                .StemText = rItemStem.Attributes.GetNamedItem("stem_text").Value
                            Catch ex As Exception
                                '' do nothing
                            End Try

                        End With
                    Else
                        '' no item stem here - use empty stem
                        With oItemStem
                            .Number = 0
                            .StemText = String.Empty
                        End With
                    End If

                    ' ItemStem is assigned last, so if name, number, question or item_text is
                    ' missing, the item keeps no stem even when one was found.
                    With oNewItem
                        Try
                            .ItemName = rItemNode.Attributes.GetNamedItem("name").Value
                            .ItemNumber = rItemNode.Attributes.GetNamedItem("number").Value
                            .QuestionNumber = rItemNode.Attributes.GetNamedItem("question").Value
                            .ItemText = rItemNode.Attributes.GetNamedItem("item_text").Value
                            .ItemStem = oItemStem
                        Catch ex As Exception
                            '' do nothing
                        End Try
                    End With

                    Dim colResponses As New Responses
                    Dim rResponseNodes As XmlNodeList = rItemNode.SelectNodes("RESPONSES/RESPONSE")
                    For iResponse = 0 To rResponseNodes.Count - 1
                        Dim oNewResponse As New Response
                        Dim rResponseNode As XmlNode = rResponseNodes.Item(iResponse)

                        With oNewResponse
                            ' A response missing either attribute is still added, with empty text
                            ' and value -1, even if its text had already been read.
                            Try
                                .ResponseText = rResponseNode.Attributes.GetNamedItem("response_text").Value
                                .Value = CInt(rResponseNode.Attributes.GetNamedItem("value").Value)
                            Catch ex As Exception
                                .ResponseText = String.Empty
                                .Value = -1
                            End Try
                        End With

                        Try
                            colResponses.Add(oNewResponse)
                        Catch ex As Exception
                        End Try
                    Next

                    'handle a dropdown hours case
                    Dim rHoursDropdown As XmlNodeList = rItemNode.SelectNodes("DROPDOWN[@type='hours']")
                    If rHoursDropdown.Count > 0 Then
                        For j = 1 To 23
                            Dim oNewResponse As New Response
                            Dim rResponseNode As XmlNode = rResponseNodes.Item(iResponse)

                            With oNewResponse
                                Try
                                    .ResponseText = j.ToString()
                                    .Value = j
                                Catch ex As Exception
                                    .ResponseText = String.Empty
                                    .Value = -1
                                End Try
                            End With

                            Try
                                colResponses.Add(oNewResponse)
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    Try
                        oNewItem.Responses = colResponses
                    Catch ex As Exception
                    End Try

                    ' NumRequiredItems counts each added item whose name is not HT, ignoring case,
                    ' so HT items are loaded but are not counted as required.
                    Try
                        oNewScale.Items.Add(oNewItem)
                        If Not (oNewItem.ItemName = "HT") Then
                            oSurvey.NumRequiredItems += 1
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    oSurvey.Scales.Add(oNewScale)
                Catch ex As Exception
                End Try
            Next
            Try
                ' Add failures are reported but do not stop the loop; the next survey entry is
                ' still processed.
                colAvailableSurveys.Add(oSurvey)
            Catch ex As Exception
                MsgBox("An error occurred loading the available surveys.", MsgBoxStyle.Exclamation, "Error!")
            End Try

            Try
                colItemSurveys.Add(oSurvey)
                ' Every survey joins the item list, while the scale list takes only surveys with
                ' at least one scale scoring method.
                If oSurvey.ScaleScoringMethods.Count > 0 Then colScaleSurveys.Add(oSurvey)
            Catch ex As Exception
                MsgBox("An error occurred loading the available surveys.", MsgBoxStyle.Exclamation, "Error!")
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Both loaders only pass the call on to the shared collection's Load method.
    ''' </summary>
    Public Sub LoadBenchmarks()
        colItemBenchmarks.Load()
    End Sub

    Public Sub LoadSFNorms()
        colSFNorms.Load()
    End Sub

    ''' <summary>
    ''' A linear scan of colItemSurveys that returns the first matching survey's ProductID. A result
    ''' of -1 means no match, including any call made before LoadSurveys fills the collection. The
    ''' ForSurveyID helpers below treat -1 as having no license.
    ''' </summary>
    Public Function GetProductID(ByVal surveyID As Integer) As Integer

        Dim productID As Integer = -1

        For Each s As Survey In colItemSurveys
            If s.SurveyID = surveyID Then
                productID = s.ProductID
                Exit For
            End If
        Next

        Return productID

    End Function

    ''' <summary>
    ''' Reads the license key and the credit count on each call, with no caching. The result is True
    ''' only when the credits reach the requested amount and, if checkMDE is set, the product's MDE
    ''' flag is on. Example: 5 credits with 5 requested and checkMDE True gives False when the MDE
    ''' flag is off, while 3 credits with 5 requested gives False whatever the flag.
    ''' </summary>
    Public Function HasCreditsForProductID(ByVal productID As Integer, ByVal amountOfCreditsToCheck As Integer, Optional ByVal checkMDE As Boolean = False) As Boolean

        Dim bHasCredits As Boolean = False

        Dim RegKey As LicenseKey = New LicenseKey
        Dim iCredits As Integer = 0
        Dim bHasMDE As Boolean = False

        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        iCredits = NumberCreditsForProductID(productID)

        ' Only these product IDs have an MDE flag, so with checkMDE set any other ID yields False.
        ' HasMDEForProductID repeats this mapping, so adding a product means updating both.
        Select Case productID
            Case 1
                bHasMDE = RegKey.SF8MDE
            Case 3
                bHasMDE = RegKey.SF12v1MDE
            Case 4
                bHasMDE = RegKey.SF12v2MDE
            Case 5
                bHasMDE = RegKey.SF36v1MDE
            Case 6
                bHasMDE = RegKey.SF36v2MDE
            Case 13
                bHasMDE = RegKey.MOSSleep6MDE
            Case 14
                bHasMDE = RegKey.MOSSleep12MDE
            Case 15
                bHasMDE = RegKey.MOSSleep6Revised2010MDE
            Case 16
                bHasMDE = RegKey.MOSSleep12Revised2010MDE
        End Select


        If iCredits >= amountOfCreditsToCheck Then
            If checkMDE Then
                If bHasMDE Then
                    bHasCredits = True
                Else
                    bHasCredits = False
                End If
            Else
                bHasCredits = True
            End If
        Else
            bHasCredits = False
        End If


        Return bHasCredits

    End Function

    ''' <summary>
    ''' An unknown survey ID gives False without touching the license.
    ''' </summary>
    Public Function HasCreditsForSurveyID(ByVal surveyID As Integer, ByVal amountOfCreditsToCheck As Integer, Optional ByVal checkMDE As Boolean = False) As Boolean

        Dim bHasCredits As Boolean = False

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            bHasCredits = HasCreditsForProductID(productID, amountOfCreditsToCheck, checkMDE)
        End If

        Return bHasCredits

    End Function

    ''' <summary>
    ''' Starts at True, so product IDs outside 1, 3, 4, 5 and 6 report the DQE report as available.
    ''' HasDQEReportForSurveyID still returns False for a survey ID that maps to no product.
    ''' </summary>
    Public Function HasDQEReportForProductID(ByVal productID As Integer) As Boolean

        Dim bHasDQE As Boolean = True

        Dim RegKey As LicenseKey = New LicenseKey

        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        Select Case productID
            Case 1
                bHasDQE = RegKey.SF8DQEReport
            Case 3
                bHasDQE = RegKey.SF12v1DQEReport
            Case 4
                bHasDQE = RegKey.SF12v2DQEReport
            Case 5
                bHasDQE = RegKey.SF36v1DQEReport
            Case 6
                bHasDQE = RegKey.SF36v2DQEReport
        End Select

        Return bHasDQE

    End Function

    Public Function HasDQEReportForSurveyID(ByVal surveyID As Integer) As Boolean

        Dim bHasDQE As Boolean = False

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            bHasDQE = HasDQEReportForProductID(productID)
        End If

        Return bHasDQE

    End Function

    ''' <summary>
    ''' Uses the same product-to-flag mapping as HasCreditsForProductID; unmapped IDs give False.
    ''' </summary>
    Public Function HasMDEForProductID(ByVal productID As Integer) As Boolean

        Dim bHasMDE As Boolean = False

        Dim RegKey As LicenseKey = New LicenseKey

        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        Select Case productID
            Case 1
                bHasMDE = RegKey.SF8MDE
            Case 3
                bHasMDE = RegKey.SF12v1MDE
            Case 4
                bHasMDE = RegKey.SF12v2MDE
            Case 5
                bHasMDE = RegKey.SF36v1MDE
            Case 6
                bHasMDE = RegKey.SF36v2MDE
            Case 13
                bHasMDE = RegKey.MOSSleep6MDE
            Case 14
                bHasMDE = RegKey.MOSSleep12MDE
            Case 15
                bHasMDE = RegKey.MOSSleep6Revised2010MDE
            Case 16
                bHasMDE = RegKey.MOSSleep12Revised2010MDE
        End Select

        Return bHasMDE

    End Function

    Public Function HasMDEForSurveyID(ByVal surveyID As Integer) As Boolean

        Dim bHasMDE As Boolean = False

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            bHasMDE = HasMDEForProductID(productID)
        End If

        Return bHasMDE

    End Function

    Public Function HasRCIForSurveyID(ByVal surveyID As Integer) As Boolean

        Dim bHasRCI As Boolean = False

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            bHasRCI = HasRCIForProductID(productID)
        End If

        Return bHasRCI

    End Function

    ''' <summary>
    ''' Only products 5 and 6 carry an RCI flag, and the local bHasMDE holds that RCI flag here.
    ''' Every other product gives False.
    ''' </summary>
    Public Function HasRCIForProductID(ByVal productID As Integer) As Boolean

        Dim bHasMDE As Boolean = False

        Dim RegKey As LicenseKey = New LicenseKey

        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        Select Case productID
            Case 5
                bHasMDE = RegKey.SF36v1RCI
            Case 6
                bHasMDE = RegKey.SF36v2RCI
        End Select

        Return bHasMDE

    End Function

    Public Function HasUtilityIndexForSurveyID(ByVal surveyID As Integer) As Boolean

        Dim bHasUtilIndex As Boolean = False

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            bHasUtilIndex = HasUtilityIndexForProductID(productID)
        End If

        Return bHasUtilIndex

    End Function

    ''' <summary>
    ''' Only products 3 to 6 carry a utility index flag; other IDs give False.
    ''' </summary>
    Public Function HasUtilityIndexForProductID(ByVal productID As Integer) As Boolean

        Dim bHasUtilIndex As Boolean = False

        Dim RegKey As LicenseKey = New LicenseKey

        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        Select Case productID
            Case 3
                bHasUtilIndex = RegKey.SF12v1UtilityIndex
            Case 4
                bHasUtilIndex = RegKey.SF12v2UtilityIndex
            Case 5
                bHasUtilIndex = RegKey.SF36v1UtilityIndex
            Case 6
                bHasUtilIndex = RegKey.SF36v2UtilityIndex
        End Select


        Return bHasUtilIndex

    End Function

    ''' <summary>
    ''' An unknown survey ID gives 0 credits.
    ''' </summary>
    Public Function NumberCreditsForSurveyID(ByVal surveyID As Integer) As Integer

        Dim iNoCredits As Integer = 0
        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        If productID > -1 Then
            iNoCredits = NumberCreditsForProductID(productID)
        End If

        Return iNoCredits

    End Function

    ''' <summary>
    ''' Each known product ID, 1 through 16, maps to one credit property of the freshly read license
    ''' key; any other ID returns 0.
    ''' </summary>
    Public Function NumberCreditsForProductID(ByVal productID As Integer) As Integer

        Dim iNoCredits As Integer = 0

        Dim RegKey As LicenseKey = New LicenseKey
        RegKey.GetLicenseKey(p_authToken, QMLicenseTypes.dp)

        Select Case productID
            Case 1
                iNoCredits = RegKey.SF8Credits
            Case 2
                iNoCredits = RegKey.SF10R1Credits
            Case 3
                iNoCredits = RegKey.SF12v1Credits
            Case 4
                iNoCredits = RegKey.SF12v2Credits
            Case 5
                iNoCredits = RegKey.SF36v1Credits
            Case 6
                iNoCredits = RegKey.SF36v2Credits
            Case 7
                iNoCredits = RegKey.MedicalExpenditureCredits
            Case 8
                iNoCredits = RegKey.MHEnhancedCredits
            Case 9
                iNoCredits = RegKey.PIQ6Credits
            Case 10
                iNoCredits = RegKey.ACTCredits
            Case 11
                iNoCredits = RegKey.HIT6Credits
            Case 12
                iNoCredits = RegKey.RIS6Credits
            Case 13
                iNoCredits = RegKey.MOSSleep6Credits
            Case 14
                iNoCredits = RegKey.MOSSleep12Credits
            Case 15
                iNoCredits = RegKey.MOSSleep6Revised2010Credits
            Case 16
                iNoCredits = RegKey.MOSSleep12Revised2010Credits
        End Select

        Return iNoCredits

    End Function

    ''' <summary>
    ''' Decrements only when the current count is positive, and then passes the full requested
    ''' amount to the license library. For example, 2 credits with 5 requested still makes the call,
    ''' while 0 credits makes none. Failures show a message and are not rethrown, so callers cannot
    ''' tell whether credits were taken.
    ''' </summary>
    Public Sub DecrementCreditsForProductID(ByVal productID As Integer, ByVal amountOfCreditsToDecrement As Integer)

        Dim RegKey As LicenseKey = New LicenseKey
        Dim iCredits As Integer = 0

        iCredits = NumberCreditsForProductID(productID)

        'Allow to Decrement Even if negative for current run.
        If iCredits > 0 Then

            Try
                RegKey.DecrementCredits(p_authToken, productID, QMLicenseTypes.dp, amountOfCreditsToDecrement)
            Catch ex As Exception
                MsgBox("Unable to Process Survey Credits. Original error:" & ex.Message, MsgBoxStyle.Exclamation, "Error Processing Credits")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' An unknown survey ID passes -1 on; that ID has 0 credits, so nothing is decremented.
    ''' </summary>
    Public Sub DecrementCreditsForSurveyID(ByVal surveyID As Integer, ByVal amountOfCreditsToDecrement As Integer)

        Dim productID As Integer = -1

        productID = GetProductID(surveyID)

        DecrementCreditsForProductID(productID, amountOfCreditsToDecrement)

    End Sub

    ''' <summary>
    ''' Warns only at exactly 1, 5, 10, 15, 20, 50 or 100 remaining credits, so 7 remaining shows
    ''' nothing. The message names oCurrentSurvey, not the survey looked up by ID, so oCurrentSurvey
    ''' must be set whenever a reminder can fire.
    ''' </summary>
    Public Sub CheckRemainingSurveys(ByVal surveyID As Integer)
        Dim numberOfCredits As Integer = NumberCreditsForSurveyID(surveyID)
        Select Case numberOfCredits
            Case 1
                MessageBox.Show("This is your last remaining survey administration for the " & oCurrentSurvey.SurveyName & "." & vbCrLf & "To purchase additional survey administrations, please contact DraleTra Customer Service.", "Survey Administration Reminder")
            Case 5, 10, 15, 20, 50, 100
                MessageBox.Show("You have " & numberOfCredits.ToString & "  survey administrations remaining for the " & oCurrentSurvey.SurveyName & "." & vbCrLf & "To purchase additional survey administrations, please contact DraleTra Customer Service.", "Survey Administration Reminder")
            Case Else ' do nothing
        End Select
    End Sub


#End Region

#Region " Form Management Functions "
    Public Sub ShowMainForm()
        Dim f As New Form

        '' ---- close all forms
        Try
            ' MdiChildren returns an array, so closing each child inside the loop does not disturb
            ' the enumeration. Any error is ignored and the new main form opens anyway.
            For Each f In frmMDIMain.MdiChildren
                f.Close()
            Next
        Catch ex As Exception

        End Try

        '' open blank data form
        frmMain = New frmMain
        ' A new frmMain replaces the module field each time; it becomes an MDI child of frmMDIMain
        ' and is shown maximised and topmost.
        frmMain.MdiParent = frmMDIMain
        frmMain.Show()

        frmMain.WindowState = FormWindowState.Maximized
        frmMain.TopMost = True
        frmMain.Focus()
    End Sub

    Public Sub ReloadProjectMain()
        ' CloseForm closes the open project window, which disposes it, so ShowProjectMainForm then
        ' builds a fresh one instead of restoring the old instance.
        CloseForm("frmProjectMain")
        ShowProjectMainForm()
    End Sub

    Public Sub ShowProjectMainForm()
        Try
            ' Three cases: a live window is restored to normal size and brought to the front,
            ' while a disposed window, or none at all, is replaced by a new MDI child. Any error
            ' is swallowed.
            If Not IsNothing(frmProjectMain) Then
                If Not frmProjectMain.IsDisposed Then
                    frmProjectMain.WindowState = FormWindowState.Normal
                    frmProjectMain.BringToFront()
                Else
                    frmProjectMain = New frmProjectMain
                    frmProjectMain.MdiParent = frmMDIMain
                    frmProjectMain.Show()
                End If
            Else
                frmProjectMain = New frmProjectMain
                frmProjectMain.MdiParent = frmMDIMain
                frmProjectMain.Show()
            End If
        Catch ex As Exception
            ''do nothing
        End Try

    End Sub

    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will close a Form.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              sFormName - Name of Form to be closed(OPTIONAL).
    ''* Parameters that are returned:
    ''*              None.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Close the form based upon the sFormName parameter(OPTIONAL). If no sFormName parameter is passed
    ''*              close all forms.
    ''*End Prologue************************************************************************************************************
    ''**
    Public Sub CloseForm(ByVal sFormName As String)
        ' Matches by the form's Name, ignoring case, and closes only the first match. Exit For is
        ' needed because closing a form changes OpenForms, which would break the enumeration. With
        ' no match nothing is closed, and errors are ignored.
        Try
            For Each AppForm As Form In My.Application.OpenForms
                If GetFormName(AppForm).ToLower = sFormName.ToLower Then
                    AppForm.Close()
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Public Function IsFormOpen(ByVal frmName As String) As Boolean
        Try
            For Each AppForm As Form In My.Application.OpenForms
                ' Forms owned by another thread report a prefixed name from GetFormName, so they
                ' never equal a plain form name and count as not open; errors also give False.
                If GetFormName(AppForm).ToLower = frmName.ToLower Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region " Directory/File Functions "
    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will create a Directory if it does not exist.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              sDirectory - Directory to be created(REQUIRED)
    ''* Parameters that are returned:
    ''*              None.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Check to see if the Directory exists. If it does not, then create it.(REQUIRED)
    ''*End Prologue************************************************************************************************************
    ''**
    Public Sub CreateDirectory(ByVal sDirectory As String)
        Dim bDirExists As Boolean

        ' The existence check runs outside the Try. Creation also makes any missing parent
        ' folders, and its errors are swallowed, so callers cannot tell whether the folder exists
        ' afterwards.
        bDirExists = My.Computer.FileSystem.DirectoryExists(sDirectory)

        Try
            If Not bDirExists Then
                My.Computer.FileSystem.CreateDirectory(sDirectory)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " Registry Functions "
    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will read the Windows Registry.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              psKey - Registry key(REQUIRED)
    ''*              RootKey - Root key(REQUIRED)
    ''*              psName - Name of the key(REQUIRED)     
    ''* Parameters that are returned:
    ''*              Function returns a value.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Based upon the information passed in, read the Windows registry.(REQUIRED)
    ''*End Prologue************************************************************************************************************
    ''**
    Public Function ReadRegistryKey(ByVal psKey As String, ByVal RootKey As RegistryHive, ByVal psName As String) As String
        ' Opens the key writable even for a read, so a caller without write rights on the key gets
        ' an exception rather than a value; ReadSavedUserSetting catches that and returns an empty
        ' string. A missing key or missing value also gives an empty string, and non-string values
        ' come back through CStr.
        Dim xReg As RegistryKey = Nothing
        Dim sRegValue As String = String.Empty

        '' read the registry value
        Select Case RootKey
            Case RegistryHive.ClassesRoot
                xReg = Registry.ClassesRoot.OpenSubKey(psKey, True)
            Case RegistryHive.CurrentConfig
                xReg = Registry.CurrentConfig.OpenSubKey(psKey, True)
            Case RegistryHive.CurrentUser
                xReg = Registry.CurrentUser.OpenSubKey(psKey, True)
            Case RegistryHive.DynData
                xReg = Registry.DynData.OpenSubKey(psKey, True)
            Case RegistryHive.LocalMachine
                xReg = Registry.LocalMachine.OpenSubKey(psKey, True)
            Case RegistryHive.PerformanceData
                xReg = Registry.PerformanceData.OpenSubKey(psKey, True)
            Case RegistryHive.Users
                xReg = Registry.Users.OpenSubKey(psKey, True)
        End Select

        '' if the registry key was not found, use blank string....
        If xReg Is Nothing Then
            sRegValue = String.Empty
        Else
            '' read the saved path from the registry         
            sRegValue = CStr(xReg.GetValue(psName, String.Empty))
        End If
        Return sRegValue
    End Function

    ''' <summary>
    ''' CreateSubKey opens the key when it already exists and builds any missing levels otherwise.
    ''' The handle is discarded, since SetRegistryKeyValue opens the key again itself.
    ''' </summary>
    Public Sub CreateRegistryKey(ByVal psKey As String, ByVal RootKey As RegistryHive)
        Dim xReg As RegistryKey

        '' read the registry value
        Select Case RootKey
            Case RegistryHive.ClassesRoot
                xReg = Registry.ClassesRoot.CreateSubKey(psKey)
            Case RegistryHive.CurrentConfig
                xReg = Registry.CurrentConfig.CreateSubKey(psKey)
            Case RegistryHive.CurrentUser
                xReg = Registry.CurrentUser.CreateSubKey(psKey)
            Case RegistryHive.DynData
                xReg = Registry.DynData.CreateSubKey(psKey)
            Case RegistryHive.LocalMachine
                xReg = Registry.LocalMachine.CreateSubKey(psKey)
            Case RegistryHive.PerformanceData
                xReg = Registry.PerformanceData.CreateSubKey(psKey)
            Case RegistryHive.Users
                xReg = Registry.Users.CreateSubKey(psKey)
        End Select
    End Sub

    ''' <summary>
    ''' Opens the key read-only, so only the key's existence is tested; the named value is not
    ''' checked.
    ''' </summary>
    Private Function RegistryKeyExists(ByVal psKey As String, ByVal RootKey As RegistryHive) As Boolean
        Dim xReg As RegistryKey = Nothing

        '' read the registry value
        Select Case RootKey
            Case RegistryHive.ClassesRoot
                xReg = Registry.ClassesRoot.OpenSubKey(psKey)
            Case RegistryHive.CurrentConfig
                xReg = Registry.CurrentConfig.OpenSubKey(psKey)
            Case RegistryHive.CurrentUser
                xReg = Registry.CurrentUser.OpenSubKey(psKey)
            Case RegistryHive.DynData
                xReg = Registry.DynData.OpenSubKey(psKey)
            Case RegistryHive.LocalMachine
                xReg = Registry.LocalMachine.OpenSubKey(psKey)
            Case RegistryHive.PerformanceData
                xReg = Registry.PerformanceData.OpenSubKey(psKey)
            Case RegistryHive.Users
                xReg = Registry.Users.OpenSubKey(psKey)
        End Select

        '' if the registry key was not found, use blank string....
        If xReg Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Opens the key writable and stores the value as a string. If the key is absent, OpenSubKey
    ''' gives Nothing and SetValue throws, which is why SetRegistryKey calls this only after
    ''' checking for or creating the key.
    ''' </summary>
    Private Sub SetRegistryKeyValue(ByVal psKey As String, ByVal psName As String, ByVal psValue As String, ByVal RootKey As RegistryHive)
        Dim xReg As RegistryKey

        '' save the registry value
        Select Case RootKey
            Case RegistryHive.ClassesRoot
                xReg = Registry.ClassesRoot.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.CurrentConfig
                xReg = Registry.CurrentConfig.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.CurrentUser
                xReg = Registry.CurrentUser.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.DynData
                xReg = Registry.DynData.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.LocalMachine
                xReg = Registry.LocalMachine.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.PerformanceData
                xReg = Registry.PerformanceData.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
            Case RegistryHive.Users
                xReg = Registry.Users.OpenSubKey(psKey, True)
                xReg.SetValue(psName, psValue)
        End Select
    End Sub

    Public Function SetRegistryKey(ByVal psKey As String, ByVal psName As String, ByVal psValue As String, ByVal RootKey As RegistryHive, ByVal pbCreateIfMissing As Boolean) As String
        ' Returns the value read back after writing, so the caller sees what the registry now
        ' holds. With pbCreateIfMissing False and no key, nothing is written and an empty string
        ' comes back.
        If RegistryKeyExists(psKey, RootKey) Then
            ' set the value
            SetRegistryKeyValue(psKey, psName, psValue, RootKey)
            ' read the value
            Return ReadRegistryKey(psKey, RootKey, psName)
        Else
            If pbCreateIfMissing Then
                ' create the key
                CreateRegistryKey(psKey, RootKey)
                ' set the value
                SetRegistryKeyValue(psKey, psName, psValue, RootKey)
                ' read the value
                Return ReadRegistryKey(psKey, RootKey, psName)
            Else
                ' otherwise, simply return blank
                Return String.Empty
            End If
        End If
    End Function

    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will load the Defaults from the Windows Registry.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              None.
    ''* Parameters that are returned:
    ''*              None.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Read the registry and load the defaults in the appropriate variables.(REQUIRED)
    ''*End Prologue************************************************************************************************************
    ''**
    Public Sub LoadAppDefaults()
        Dim sTemp As String

        ' An empty FIRST_RUN value, whether missing or unreadable, selects the first-run branch.
        ' That branch sets built-in defaults in memory and tries to save each in its own Try, so
        ' one failed write does not stop the rest. Any non-empty FIRST_RUN counts as already run;
        ' if the LocalMachine writes keep failing, every start takes this branch again.
        If ReadSavedUserSetting(FIRST_RUN) = String.Empty Then
            '' Defaults to be used programmatically
            sTemp = PERIOD & COMMA_DELIMITER & SPACE_DELIMITER & COMMA_DELIMITER & NINE
            sMissingDataMasks = sTemp.Split(COMMA_DELIMITER.ToCharArray())
            Try
                SetRegistryKey(ROOT_HIVE & SETTINGS_HIVE, MISSING_DATA_MASKS, sTemp, RegistryHive.LocalMachine, True)
            Catch ex As Exception

            End Try

            '' Defaults to be used programmatically
            sDefaultMissingDataMask = PERIOD
            Try
                SetRegistryKey(ROOT_HIVE & SETTINGS_HIVE, DEFAULT_MISSING_DATA_MASK, sDefaultMissingDataMask, RegistryHive.LocalMachine, True)
            Catch ex As Exception

            End Try

            '' First run defaults
            Try
                SetRegistryKey(ROOT_HIVE & SETTINGS_HIVE, FIRST_RUN, "False", RegistryHive.LocalMachine, True)
            Catch ex As Exception

            End Try
            ' CStr on an enum gives its number, so the stored page format and the stored form
            ' action are both the text 1.
            sDefaultSurveyFormPageFormat = CStr(SURVEY_FORM_PAGE_FORMAT.OnePage)
            Try
                SetRegistryKey(ROOT_HIVE & SETTINGS_HIVE, DEFAULT_SURVEY_FORM_PAGE_FORMAT, sDefaultSurveyFormPageFormat, RegistryHive.LocalMachine, True)
            Catch ex As Exception

            End Try
            sDefaultSurveyFormAction = CStr(SURVEY_FORM_ACTION.ProjectMain)
            Try
                SetRegistryKey(ROOT_HIVE & SETTINGS_HIVE, DEFAULT_SURVEY_FORM_ACTION, sDefaultSurveyFormAction, RegistryHive.LocalMachine, True)
            Catch ex As Exception

            End Try
        Else
            ' Later runs read each setting back. A value that was never written comes back empty,
            ' and the mask array then holds one empty string.
            Try
                sTemp = ReadSavedUserSetting(MISSING_DATA_MASKS)
                sMissingDataMasks = sTemp.Split(COMMA_DELIMITER.ToCharArray())
            Catch ex As Exception

            End Try

            Try
                sDefaultMissingDataMask = ReadSavedUserSetting(DEFAULT_MISSING_DATA_MASK)
            Catch ex As Exception

            End Try

            Try
                sDefaultSurveyFormPageFormat = ReadSavedUserSetting(DEFAULT_SURVEY_FORM_PAGE_FORMAT)
            Catch ex As Exception

            End Try
            Try
                sDefaultSurveyFormAction = ReadSavedUserSetting(DEFAULT_SURVEY_FORM_ACTION)
            Catch ex As Exception

            End Try
        End If

        Try
            ' An empty or non-Boolean registry value makes CBool throw, and the fallback is True,
            ' so silent mode is on unless the registry explicitly says False.
            bSilentMode = CBool(ReadSavedUserSetting(SILENT_MODE))
        Catch ex As Exception
            bSilentMode = True
        End Try

        Try
            ' Same fallback: input validation stays on unless the stored value converts to False.
            bValidateInput = CBool(ReadSavedUserSetting(VALIDATE_INPUT))
        Catch ex As Exception
            bValidateInput = True
        End Try
    End Sub

    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will return a value from the Windows Registry.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              SettingToRead - Setting to be read from the Windows Registry.
    ''* Parameters that are returned:
    ''*              Function returns the value read from the Windows Registry.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Read the requested value from the Windows Registry and return it to the user.
    ''*End Prologue************************************************************************************************************
    ''**
    Public Function ReadSavedUserSetting(ByVal SettingToRead As String) As String
        ' Reads from the LocalMachine settings key and trims the result. Any failure, including
        ' lack of access, yields an empty string, which LoadAppDefaults treats as a first run when
        ' it reads FIRST_RUN.
        Try
            '' Get the saved user setting and trim any spaces
            Return ReadRegistryKey(ROOT_HIVE & SETTINGS_HIVE, Microsoft.Win32.RegistryHive.LocalMachine, SettingToRead).Trim
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region

#Region " Status Bar-related Functions "
    Public Sub ActionCancelled()
        MsgBox("The last action was cancelled by the user.", MsgBoxStyle.Information, "Action Cancelled")
    End Sub
#End Region

#Region " Encode/Decode Functions "
    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will EncodeString
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              str - String to be encoded(REQUIRED)
    ''* Parameters that are returned:
    ''*              String encoded.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Replace the single quote with two single quotes to encode a string.
    ''*End Prologue************************************************************************************************************
    ''**
    Public Function EncodeString(ByVal str As String) As String
        ' Doubles each single quote, working character by character with 1-based Mid, which is the
        ' way SQL string literals escape quotes. For example, it's becomes it''s, and an empty
        ' input returns an empty string.
        Dim Index As Long
        Dim StrLen As Long

        Dim ReturnString As String = String.Empty

        StrLen = Len(str)

        For Index = 1 To StrLen
            If Mid(str, CInt(Index), 1) = Chr(39) Then
                ReturnString = ReturnString & Chr(39) & Chr(39)
            Else
                ReturnString = ReturnString & Mid(str, CInt(Index), 1)
            End If
        Next

        Return ReturnString
    End Function
#End Region


    ''**
    ''************************************************************************************************************************
    ''* Purpose: This function will replace special expressions in a String with the sReplacementChar.
    ''************************************************************************************************************************
    ''* Parameters that are passed:
    ''*              sStringToReplace - String to replace special characters in(REQUIRED)
    ''*              sReplacementChar - Replacement Character(REQUIRED)
    ''* Parameters that are returned:
    ''*              The String with special characters replaced.
    ''************************************************************************************************************************
    ''* Processing:
    ''*              Replace the special characters in the sStringToReplace with the sReplacementChar.
    ''*End Prologue************************************************************************************************************
    ''**
    Public Function ReplaceSpecialCharacters(ByVal sStringToReplace As String, ByVal sReplacementChar As String) As String
        '' this function will search for certain special characters and replace them with the
        '' values supplied by the list of missing data masks. 

        '' the idea here is that certain special characters, such as percent or ampersand might
        '' not be in the list of missing data masks, and, since they are breaking characters
        '' in the survey data file, these special characters must be parsed out and replaced
        '' with a valid character for the sake of this processing. But these characters should
        '' probably not be stored in the database as scored responses.

        sStringToReplace = Replace(sStringToReplace, "'", sReplacementChar)
        ' The single quote, question mark, brackets, both slashes, equals sign, angle brackets,
        ' colon, semicolon, double quote (Chr 34) and comma all become sReplacementChar. With a
        ' single-character replacement the order of the calls does not change the result; for
        ' example, a/b;c with a dot gives a.b.c.
        sStringToReplace = Replace(sStringToReplace, "?", sReplacementChar)

        sStringToReplace = Replace(sStringToReplace, "[", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, "]", sReplacementChar)

        sStringToReplace = Replace(sStringToReplace, "/", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, "\", sReplacementChar)

        sStringToReplace = Replace(sStringToReplace, "=", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, "<", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, ">", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, ":", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, ";", sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, Chr(34), sReplacementChar)
        sStringToReplace = Replace(sStringToReplace, ",", sReplacementChar)
        Return sStringToReplace
    End Function

    Friend Function IsInMissingDataMasks(ByVal sValue As String) As Boolean
        ' For survey ID 10, any value that parses as the number 9, such as 9 or 9.0, returns
        ' Nothing, which a Boolean function turns into False, so that value is never a
        ' missing-data mask there. AndAlso keeps CDbl from running on non-numeric text.
        ' oCurrentSurvey must be set before this is called.
        If oCurrentSurvey.SurveyID = 10 AndAlso IsNumeric(sValue) AndAlso CDbl(sValue) = 9 Then
            Return Nothing
        End If

        ' Each mask is trimmed but the value is not, and the comparison ignores case. With masks
        ' dot, space and 9, an empty string matches the trimmed space mask, while a value of one
        ' space matches nothing.
        If Not sMissingDataMasks Is Nothing Then
            For Each s As String In sMissingDataMasks
                If s.Trim = sValue Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    Sub LoadRecentProjectsTreeview()
        Dim sSortValue As String
        Dim pathNode As New Windows.Forms.TreeNode
        Dim projectNode As New Windows.Forms.TreeNode
        Dim rows As Integer = 0

        ' Works only against an open main form; with frmMain closed it returns before touching any
        ' control.
        If Not IsFormOpen("frmMain") Then
            Exit Sub
        End If

        ' The sort key is the selected combo text, which defaults to project name when nothing is
        ' selected.
        If frmMain.cboSort.SelectedIndex <> -1 Then
            sSortValue = frmMain.cboSort.Items.Item(frmMain.cboSort.SelectedIndex).ToString
        Else
            sSortValue = "project name"
        End If

        '' Create the ImageList object
        Dim tvImageList As New ImageList
        ' Images are added in a fixed order that the DQE icons rely on: 0 transparent, 1 yellow, 2
        ' green, 3 red, 4 grey. These file reads sit outside the Try, so a missing image file
        ' throws to the caller.
        Dim objImage As Drawing.Image

        '' Add the images to the TreeView. They are read as file bytes, which takes the backslash
        '' paths under Mono as other file access does.
        objImage = Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(My.Application.Info.DirectoryPath & _
            My.Settings.ImagePath & "\transparent.gif")))
        tvImageList.Images.Add(objImage)

        objImage = Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(My.Application.Info.DirectoryPath & _
            My.Settings.ImagePath & "\YellowLightSmall.gif")))
        tvImageList.Images.Add(objImage)

        objImage = Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(My.Application.Info.DirectoryPath & _
            My.Settings.ImagePath & "\GreenLightSmall.gif")))
        tvImageList.Images.Add(objImage)

        objImage = Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(My.Application.Info.DirectoryPath & _
            My.Settings.ImagePath & "\RedLightSmall.gif")))
        tvImageList.Images.Add(objImage)

        objImage = Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(My.Application.Info.DirectoryPath & _
           My.Settings.ImagePath & "\GreyLightSmall.gif")))
        tvImageList.Images.Add(objImage)

        frmMain.tvRecentProjects.ImageList = tvImageList

        Try
            frmMain.tvRecentProjects.Nodes.Clear()
            ' Clearing first means each call rebuilds the tree from scratch. A document that was
            ' never loaded has no PROJECT nodes, which leaves only the PROJECTS root.
            If xmlRecentProjectsDoc Is Nothing Then Exit Sub

            frmMain.tvRecentProjects.Nodes.Add("project", "PROJECTS")
            pathNode = frmMain.tvRecentProjects.Nodes.Item(0)

            Dim navi As XPathNavigator = xmlRecentProjectsDoc.CreateNavigator()

            ' //PROJECT matches PROJECT elements at any depth, and the results are sorted
            ' ascending as text. For creation date, the createddatesort attribute must be written
            ' so that its text order equals date order.
            Dim moa As XPathExpression = navi.Compile("//PROJECT")
            Dim sSortOn As String

            '' need to whip up the appropriate sort attribute
            Select Case sSortValue.ToLower
                Case "project name"
                    sSortOn = "@name"
                Case "survey"
                    sSortOn = "@survey"
                Case "creation date"
                    sSortOn = "@createddatesort"
                Case Else
                    '' default sort
                    sSortOn = "@name"
            End Select

            moa.AddSort(sSortOn, XmlSortOrder.Ascending, XmlCaseOrder.None, String.Empty, XmlDataType.Text)

            Dim nodes As XPathNodeIterator = navi.Select(moa)

            Do While nodes.MoveNext()
                Dim sProject As String = modXmlUtil.GetXmlAttribute(nodes.Current, "path")
                '' Only add the project to the list if it exists
                Try
                    ' Projects whose database file no longer exists are skipped without notice.
                    ' For the rest, the first row of the PROJECT table supplies the name, survey,
                    ' creation date and DQE status.
                    If My.Computer.FileSystem.FileExists(sProject) Then
                        '' surveys that have DQE applicable
                        modDBAccess.OpenConnection(sProject)
                        Dim drData As Data.SqlServerCe.SqlCeDataReader = modDBAccess.ExecuteSQLReturnDataReader("SELECT * FROM PROJECT")
                        If drData.Read Then
                            Dim dqe As Boolean = False
                            ' Whether DQE applies comes from the loaded survey list, so a project
                            ' whose survey ID is not in colItemSurveys shows the grey N/A icon.
                            For Each s As Survey In colItemSurveys
                                If s.SurveyID = CInt(drData(DEFAULT_SURVEYID)) Then
                                    dqe = s.HasDQE
                                    Exit For
                                End If
                            Next

                            projectNode = New TreeNode
                            With projectNode
                                .Text = drData("ProjectName").ToString & " (" & drData("SurveyName").ToString & ")"
                                If dqe Then
                                    ' Example: a stored DQEStatus of 2 gives image 3, red,
                                    ' matching the image list order above.
                                    .ImageIndex = CInt(drData("DQEStatus")) + 1
                                Else
                                    .ImageIndex = 4
                                End If
                                .SelectedImageIndex = .ImageIndex
                            End With
                            pathNode.Nodes.Add(projectNode)
                            projectNode.Nodes.Add("createddate", "Created: " & drData("CreateDate").ToString, 0, 0)
                            projectNode.Nodes.Add("path", modXmlUtil.GetXmlAttribute(nodes.Current, "path"), 0, 0)
                            If dqe Then
                                projectNode.Nodes.Add("dqe", "Data Quality: " & GetDQEStatusName(CInt(drData("DQEStatus"))), 0, 0)
                            Else
                                projectNode.Nodes.Add("dqe", "Data Quality: " & DQE_STATUS.NA.ToString(), 0, 0)
                            End If
                            ' The record count node carries only its label; this routine fills in
                            ' no count.
                            projectNode.Nodes.Add("rec", "Record Count:")
                        End If
                    Else
                    End If
                Catch ex As Exception
                End Try
                ' CloseConnection runs after every project, including skipped ones and those whose
                ' read threw. An exception for one project only drops that project, or leaves it
                ' partly built, and the loop moves on.
                modDBAccess.CloseConnection()
            Loop
            pathNode.Expand()
        Catch ex As XmlException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#Region " Data Manipulation Functions "
    ''' <summary>
    ''' Splits a fixed-width line into fields, using the first wide gap to fix the field width. The
    ''' scan starts at the first space and moves right to the first non-space character more than
    ''' two positions past it, and that position becomes the width. The line is then cut into chunks
    ''' of that width, each trimmed. Example: AB, three spaces, CD, three spaces, EF (12 characters)
    ''' has its first space at 2 and C at 5, so a width of 5 gives AB, CD and EF. Returns Nothing
    ''' when the line has no space or no such gap.
    ''' </summary>
    Public Function SplitOnSpace(ByVal psInString As String, Optional ByVal psAdditionalData As String = "") As String()
        Dim bGotSplit As Boolean = False
        Dim iContinuousCount As Integer = 0
        Dim bFirstCharIsSpace As Boolean
        Dim iIndex As Integer
        Dim iOffset As Integer
        Dim iLen As Integer = psInString.Length
        Dim sReturnString As String = String.Empty

        iIndex = psInString.IndexOf(" "c)
        iOffset = iIndex

        ' bFirstCharIsSpace is True when the first space is not at position 0. Only in that case
        ' is the width the scan position itself; otherwise it is the position of the next space
        ' after the scan position.
        If iOffset = 0 Then
            bFirstCharIsSpace = False
        Else
            bFirstCharIsSpace = True
        End If

        If Not iIndex = -1 Then
            Dim sChar As String
            ' A non-space character must appear more than two positions past the first space;
            ' otherwise the search stops at the end of the line and Nothing is returned.
            While (Not bGotSplit) AndAlso iOffset < iLen - 1
                iOffset = iOffset + 1
                sChar = psInString.Substring(iOffset, 1)

                If Not sChar = " " Then
                    ' not a space: then count last space until non-space is encountered
                    Dim iSpaceWidth As Integer = iOffset - iIndex
                    If iSpaceWidth > 2 Then ' a space width of 2 or less is treated as a short space
                        If bFirstCharIsSpace Then
                            iContinuousCount = iOffset
                        Else
                            iContinuousCount = psInString.IndexOf(" ", iOffset)
                        End If
                        bGotSplit = True
                    End If
                End If
            End While

            ' Extra data is prepended with a comma, so it joins the first field rather than
            ' forming its own. With 7 and the example above, the fields are 7,AB then CD then EF.
            If Not psAdditionalData = String.Empty Then
                sReturnString = psAdditionalData & COMMA_DELIMITER
            End If

            If bGotSplit Then
                Dim i As Integer
                ' The loop steps by the width up to and including iLen, and a chunk that would run
                ' past the end takes only what remains. That remainder is empty when the length is
                ' an exact multiple of the width: length 10 with width 5 ends with an empty chunk
                ' and a trailing pipe.
                For i = 0 To iLen Step iContinuousCount
                    If i + iContinuousCount > iLen Then
                        sReturnString = sReturnString & psInString.Substring(i, iLen - i).Trim
                    Else
                        sReturnString = sReturnString & psInString.Substring(i, iContinuousCount).Trim & "|"
                    End If
                Next

                If Not sReturnString Is Nothing Then
                    ' Drops that trailing pipe so the split does not yield an empty last field.
                    If sReturnString.LastIndexOf(PIPE_DELIMITER) = sReturnString.Length - 1 Then
                        '       ends with the pipe delimiter - trim the pipe
                        sReturnString = sReturnString.Substring(0, sReturnString.Length - 1)
                    End If
                Else
                    sReturnString = String.Empty
                End If
                SplitOnSpace = sReturnString.Split(PIPE_DELIMITER.ToCharArray)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Sub PurchaseModules()
        Try
            ' Process.Start on a URL opens it in the default browser through the shell; any
            ' failure falls back to a message giving the site address.
            Process.Start(QM_PRODUCTS_URL)
        Catch ex As Exception
            MsgBox("The application was unable to start your default Web Browser.  You may purchase/renew Activation Key at any time by going to the DraleTra Incorporated website at " & QM_URL & ".", MsgBoxStyle.OkOnly, "Unable to start default Web Browser")
        End Try
    End Sub

    Private Function GetFormName(ByVal f As Form) As String
        ' On the owning thread the name is returned directly. Otherwise the same function is
        ' queued onto the form's thread and given 10 ms: a finished call returns the name prefixed
        ' with Different thread:, and an unfinished or failed call returns Unresponsive thread.
        ' Callers comparing names therefore never match such forms.
        If Not f.InvokeRequired Then
            Return f.Name
        End If
        Try
            Dim caller As New GetFormTitleDelegate(AddressOf GetFormName)
            Dim args() As Object
            args = New Object() {f}
            Dim iar As IAsyncResult = f.BeginInvoke(caller, args)
            System.Threading.Thread.Sleep(10)
            If iar.IsCompleted Then
                Return "Different thread: " & f.EndInvoke(iar).ToString()
            Else
                Return "Unresponsive thread"
            End If
        Catch ex As Exception
            Return "Unresponsive thread"
        End Try
    End Function

    ''' <summary>
    ''' Both strings must pass IsDate and are parsed with the current culture; otherwise the result
    ''' is 0. DateDiff in years counts calendar-year boundaries, so one is subtracted while the
    ''' birthday is still ahead in the compare year. Example: birth on day 15 of a month and a
    ''' compare date on day 14 of the same month ten years on gives DateDiff 10 and an age of 9; on
    ''' day 15 or later the age stays 10.
    ''' </summary>
    Public Function Age(ByVal sBirthdate As String, ByVal sCompareDate As String) As Long
        '' returns the number of years between the date of birth 
        '' and the compare date
        If IsProperDateFormat(sBirthdate) And IsProperDateFormat(sCompareDate) Then
            Dim dBirthDate As Date = CDate(sBirthdate)
            Dim dCompareDate As Date = CDate(sCompareDate)

            Try
                Dim iBornMonth As Integer = dBirthDate.Month
                If iBornMonth < dCompareDate.Month Then
                    ' if birthday is in a past month, and age will be +1
                    Return DateDiff(DateInterval.Year, dBirthDate, dCompareDate)
                ElseIf iBornMonth = dCompareDate.Month Then
                    '' if birthday is in this month
                    Dim iBornDay As Integer = dBirthDate.Day
                    If iBornDay < dCompareDate.Day Then
                        ' if the day is in the past, then the age is +1
                        Return DateDiff(DateInterval.Year, dBirthDate, dCompareDate)
                    ElseIf iBornDay = dCompareDate.Day Then
                        '' if the day is today, then the age is today
                        Return DateDiff(DateInterval.Year, dBirthDate, dCompareDate)
                    ElseIf iBornDay > dCompareDate.Day Then
                        Return DateDiff(DateInterval.Year, dBirthDate, dCompareDate) - 1
                    End If
                ElseIf iBornMonth > dCompareDate.Month Then
                    '' if the birthday month is still ahead, the age is one less
                    Return DateDiff(DateInterval.Year, dBirthDate, dCompareDate) - 1
                End If
            Catch ex As Exception
                Return 0
            End Try
        Else
            Return 0
        End If
    End Function



#End Region

#End Region


    ''' <summary>
    ''' Sets the two alert texts on the shared oProduct; the expiry text includes the products URL
    ''' constant.
    ''' </summary>
    Public Sub LoadProductInfo()
        With oProduct
            .ExpiryAlert = "Your Product License has expired.  " & vbCrLf & _
                        "You may continue to use the product to report on existing SF Outcomes data, however " & vbCrLf & _
                        "new data will not be able to be scored. " & vbCrLf & _
                        "To purchase an updated Activation Key, go to: " & vbCrLf & _
                        QM_PRODUCTS_URL & "."
            .LicenseRequiredAlert = "This feature requires credits for this survey.  Please contact DraleTra Customer Service"
        End With
    End Sub
#Region " Utility Function "
    Public Function IsProperDateFormat(ByVal Val As Object) As Boolean
        Dim bRetVal As Boolean = False
        Try
            ' Nothing makes ToString throw, which is caught and gives False; IsDate judges the
            ' text by the current culture.
            bRetVal = IsDate(Val.ToString)
        Catch ex As Exception
            bRetVal = False
        End Try
        Return bRetVal
    End Function
#End Region

#Region "XML Config File Helpers"

    Public Function GetXMLSurveyDocFromConfig(ByVal XMLConfigFile As String) As XmlDocument
        'Return the xmlDoc for the main survey data element from the Config file
        Dim xmlDoc As XmlDocument = New XmlDocument
        ' The file name is appended to sXMLConfigBasePath as given, with no check; a missing or
        ' malformed file throws to the caller.
        xmlDoc.Load(sXMLConfigBasePath & XMLConfigFile)
        Return xmlDoc
    End Function

    Public Function GetXMLSurveyNodeFromConfig(ByVal XMLConfigFile As String) As XmlNode

        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc = GetXMLSurveyDocFromConfig(XMLConfigFile)

        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        Dim xmlNodeList As XmlNodeList = xmlRoot.SelectNodes("SURVEYS/SURVEY")
        ' XmlNodeList.Item returns Nothing when the file has no root/SURVEYS/SURVEY node, so
        ' callers get Nothing rather than an exception.
        Return xmlNodeList.Item(0)
    End Function

    Public Function GetXMLConfigFileFromSurveyId(ByVal SurveyID As Integer) As String
        Dim xmlNode As XmlNode
        Dim xmlDoc As XmlDocument = New XmlDocument
        Dim xmlConfigFile As String = String.Empty

        ' Reloads the shared oXMLDoc from disk on each call, replacing the document LoadSurveys
        ' read. The XPath is absolute and compares the id attribute as a number. An unknown ID
        ' leaves xmlNode as Nothing, and the attribute read then throws.
        oXMLDoc.Load(sXMLConfigPath)
        '  We need to get the config file from the config file
        xmlNode = oXMLDoc.SelectSingleNode("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY[@id=" & SurveyID & "]")
        xmlConfigFile = xmlNode.Attributes.GetNamedItem("xml_config").Value

        Return xmlConfigFile
    End Function

    Public Function GetXMLSurveyDocFromSurveyId(ByVal SurveyID As Integer) As XmlDocument

        Dim xmlDoc As XmlDocument = New XmlDocument
        Dim xmlConfig As String = String.Empty

        ' Chains survey ID to file name to loaded document, so it inherits the reload and
        ' exception behaviour of both helpers.
        xmlConfig = GetXMLConfigFileFromSurveyId(SurveyID)
        xmlDoc = GetXMLSurveyDocFromConfig(xmlConfig)

        Return xmlDoc
    End Function

    Public Function GetXMLSurveyNodeFromSurveyId(ByVal SurveyID As Integer) As XmlNode

        Dim xmlNode As XmlNode
        Dim xmlConfig As String = String.Empty

        ' Returns the first SURVEY node of the survey's own file, or Nothing when that file has
        ' none.
        xmlConfig = GetXMLConfigFileFromSurveyId(SurveyID)
        xmlNode = GetXMLSurveyNodeFromConfig(xmlConfig)

        Return xmlNode
    End Function

#End Region

End Module
