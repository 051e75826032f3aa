' Manages the open project database and its entry in the recent-projects XML file, and exports
' scored survey data to CSV. LoadProject reads the PROJECT row into oCurrentProject, reloads its
' benchmarks, selects the matching survey with its scoring method and recall period, then upgrades
' the database schema. OpenProjectByPath and OpenProjectDialog call it and, on success, record the
' project in the recent list and reload the main view. Most routines depend on shared module-level
' state held elsewhere: oCurrentProject, oCurrentSurvey, oCurrentMember and the connection managed
' by modDBAccess. So a project and survey must be loaded before the export, report, member and
' attribute routines run. Option Compare Text makes = and Select Case comparisons on strings in
' this module ignore letter case.
Option Compare Text

Imports System.Xml

Module modProject

    ''' <summary>
    ''' Brings an older project database up to the current layout. It adds the Timepoint column to
    ''' SurveyData when the schema lacks it, and creates the ProjectBenchmarks table from its
    ''' definition in xmlProjectConfigDoc when the database has no table of that name. It runs at
    ''' the end of LoadProject, after LoadProject has closed its own connection.
    ''' </summary>
    Private Sub UpgradeProject(ByVal sDataSourceName As String)
        Dim sTempText, sSurveyName As String
        Dim xmlDoc As XmlDocument
        Dim bAddTimepointColumn, bAddPCSMCSColumns, bCreateSurveyReportsXMLFile, bMissingProjectBenchmarksTable As Boolean
        Dim drDataReader As SqlServerCe.SqlCeDataReader
        Dim iKeepAliveIncrement As Integer = -1
        Dim sbSQLDataStmt As New System.Text.StringBuilder()
        Dim oDT As DataTable
        Dim SQLCmd As String

        Dim iColumnNum As Integer = 0

        'Check for the Timepoint column
        'Use this column to check for some recently added database enhancements
        sSurveyName = oCurrentSurvey.SurveyType
        bMissingProjectBenchmarksTable = False
        bAddTimepointColumn = False
        bAddPCSMCSColumns = False
        'Get Table Schema
        oDT = modDBAccess.GetDataTableSchema("SurveyData", sDataSourceName)

        'Dynamically create Alter Table script
        sbSQLDataStmt.Append("ALTER TABLE SurveyData ADD ")

        ' The ALTER statement is run only when this column was appended; otherwise the builder
        ' holds just the "ALTER TABLE SurveyData ADD " prefix and is never executed.
        If oDT.Columns.Contains("Timepoint") = False Then '**** Add Timepoint to SurveyData ****
            sbSQLDataStmt.Append("Timepoint nvarchar(50) NULL ")
            bAddTimepointColumn = True
        End If

        'Check for ProjectBenchmarks table
        modDBAccess.OpenConnection(sDataSourceName)
        ' The schema is read before this connection opens, and the ALTER runs on the new
        ' connection before the table list is queried.
        If bAddTimepointColumn Then modDBAccess.ExecuteSQLReturnNothing(sbSQLDataStmt.ToString)
        drDataReader = modDBAccess.ExecuteSQLReturnDataReader("SELECT * FROM INFORMATION_SCHEMA.TABLES")
        ' The flag becomes True once a ProjectBenchmarks row is found, so the CREATE below runs
        ' only when the scan ends without a match. The name comparison ignores case because of
        ' Option Compare Text.
        Do While drDataReader.Read
            If drDataReader.Item("TABLE_NAME") = "ProjectBenchmarks" Then
                bMissingProjectBenchmarksTable = True
                Exit Do
            End If
        Loop
        'Create the ProjectBenchmarks Table
        If bMissingProjectBenchmarksTable = False Then
            Dim xmlTableNode As XmlNode
            Dim asTableDefinitions() As String
            ' Each TABLE node named ProjectBenchmarks yields one CREATE TABLE. Columns ID int and
            ' Benchmark nvarchar(50) give "CREATE TABLE ProjectBenchmarks( ID int, Benchmark
            ' nvarchar(50) )".
            For Each xmlTableNode In xmlProjectConfigDoc.SelectNodes("QMProjectDatabase/TABLE[@name='ProjectBenchmarks']")
                asTableDefinitions = {"CREATE TABLE ", modXmlUtil.GetXmlAttribute(xmlTableNode, "name"), "(", GenerateTableColumnList(xmlTableNode), " )"}
                SQLCmd = String.Concat(asTableDefinitions)
                modDBAccess.ExecuteSQLReturnNothing(SQLCmd)
            Next
        End If
        modDBAccess.CloseConnection()

    End Sub


    ''' <summary>
    ''' Columns are matched by lower-cased name, so column order does not matter and unknown columns
    ''' are ignored. The steps after reading are ordered: benchmarks load from the same file, the
    ''' survey lookup needs SurveyID, ScoringMethodID and RecallPeriodID already set, and
    ''' UpgradeProject reads oCurrentSurvey. Any exception shows a message and returns False. Fields
    ''' assigned before the failure stay in oCurrentProject.
    ''' </summary>
    Public Function LoadProject(ByVal sDataSourceName As String) As Boolean
        ''' <name>modProject.LoadProject</name>
        ''' <summary> load the currentProject object with data from dataSourceName</summary>
        ''' <param name="sDataSourceName">string - the path to the project file</param>
        ''' <returns></returns>
        ''' <remarks></remarks>

        Dim iColumnNum As Integer
        Dim sColumnName As String
        Dim sError As String = ""
        Dim bOut As Boolean 'ignore return values in favor of structured error handling
        Dim drDR As SqlServerCe.SqlCeDataReader

        Dim gEmptyGuid As Guid
        bOut = False

        Try
            modDBAccess.OpenConnection(sDataSourceName)
            drDR = modDBAccess.ExecuteSQLReturnDataReader("SELECT * FROM PROJECT")
            ' Only the first row is used; any further PROJECT rows are ignored.
            drDR.Read()
            For iColumnNum = 0 To drDR.FieldCount - 1
                sColumnName = drDR.GetName(iColumnNum).ToLower()

                Select Case sColumnName
                    Case "projectid" : oCurrentProject.ProjectID = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Guid)
                    Case "projectname" : oCurrentProject.ProjectName = CType(modDBAccess.GetColumnData(drDR, iColumnNum), String)
                    Case "projectdescription" : oCurrentProject.ProjectDescription = CType(modDBAccess.GetColumnData(drDR, iColumnNum), String)
                    Case "surveyid" : oCurrentProject.SurveyID = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Integer)
                    Case "surveyname" : oCurrentProject.SurveyName = CType(modDBAccess.GetColumnData(drDR, iColumnNum), String)
                    Case "recallperiodid" : oCurrentProject.RecallPeriodID = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Integer)
                    Case "normset" : oCurrentProject.NormSet = CType(modDBAccess.GetColumnData(drDR, iColumnNum), String)
                    Case "collectmemberinfoflag" : oCurrentProject.CollectMemberInfoFlag = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Boolean)
                    Case "scoringmethodid" : oCurrentProject.ScoringMethodID = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Integer)
                    Case "medicalexpenditureflag" : oCurrentProject.MedicalExpenditureFlag = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Boolean)
                    Case "includeobliqueflag" : oCurrentProject.IncludeObliqueFlag = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Boolean)
                    ' The numeric status is stored and its display name derived from it, so an ID
                    ' outside 0 to 3 gives an empty name.
                    Case "dqestatus" : oCurrentProject.DQEStatusID = CType(modDBAccess.GetColumnData(drDR, iColumnNum), Integer)
                        oCurrentProject.DQEStatus = GetDQEStatusName(oCurrentProject.DQEStatusID)
                    ' A null LastUpdated is skipped, leaving LastUpdate with whatever it held
                    ' before, possibly from another project. The other columns are converted
                    ' without a null check.
                    Case "lastupdated" : If Not drDR.IsDBNull(iColumnNum) Then oCurrentProject.LastUpdate = CType(modDBAccess.GetColumnData(drDR, iColumnNum), DateTime)
                    Case "createdate" : oCurrentProject.CreateDate = CType(modDBAccess.GetColumnData(drDR, iColumnNum), DateTime)
                End Select
            Next

            ' The connection is closed before the benchmark load, which is given the file path
            ' itself.
            modDBAccess.CloseConnection()
            'Clear the ProjectBenchmarks collection before loading it with new data,
            'so values of a previously opened project are not carried over
            oCurrentProject.ProjectBenchmarks.Clear()
            oCurrentProject.ProjectBenchmarks.Load(oCurrentProject.ProjectID, sDataSourceName)
            oCurrentProject.ProjectPath = sDataSourceName
            ' Must follow the read above: it finds the survey by SurveyID and names the scoring
            ' method and recall period from the IDs just loaded.
            Call modProject.SetCurrentProjectSurvey(oCurrentProject.SurveyID)
            ' Runs after SetCurrentProjectSurvey because UpgradeProject reads oCurrentSurvey.
            Call UpgradeProject(sDataSourceName)
            ' The status strip shows the new name only after every earlier step has succeeded.
            frmMDIMain.tsProjectName.Text = oCurrentProject.ProjectName
            bOut = True

        Catch ex As Exception
            MsgBox("Error opening Project. The specific error message is: " & ex.Message, 0, "Cannot Load Project Data")
            bOut = False
        End Try
        Return bOut
    End Function

    ''' <summary>
    ''' Deletes the recent-projects entry whose path attribute equals sProjectPath and rewrites the
    ''' file. Nothing happens when the document has no PROJECTS root or no entry matches. Any
    ''' exception is swallowed, so callers get no sign of failure.
    ''' </summary>
    Public Sub RemoveProjectFromXML(ByVal sProjectPath As String)

        Dim xmlProjectsNode As XmlNode
        Dim xmlProjectNode As XmlNode
        Try

            ' Selecting "PROJECTS" from the document matches only a root element of that name.
            xmlProjectsNode = xmlRecentProjectsDoc.SelectSingleNode("PROJECTS")
            If xmlProjectsNode Is Nothing Then Exit Sub
            xmlProjectNode = xmlRecentProjectsDoc.DocumentElement.SelectSingleNode("PROJECT[@path='" & sProjectPath & "']")
            If xmlProjectNode Is Nothing = False Then

                xmlProjectsNode.RemoveChild(xmlProjectNode)
                modXmlUtil.WriteXmlToFile(sRecentProjectsDoc, xmlRecentProjectsDoc)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adds or refreshes the recent-projects entry for a project file, keyed by its path attribute.
    ''' A new entry gets name, survey, created date, a sortable created date and path. An existing
    ''' one only has name and survey overwritten, so its dates are kept. The file is rewritten in
    ''' both cases, and errors are swallowed.
    ''' </summary>
    Public Sub UpdateRecentProjectXML(ByVal sProjectName As String, ByVal sProjectFile As String, ByVal sSurveyName As String, ByVal sCreateDate As String)
        Dim xmlProjectsNode As XmlNode
        Dim xmlProjectNode As XmlNode = Nothing
        Dim xmlNewProjectNode As XmlElement
        Dim sSortableDateTimePattern As String
        Try

            xmlProjectsNode = xmlRecentProjectsDoc.SelectSingleNode("PROJECTS")
            If xmlProjectsNode Is Nothing Then Exit Sub
            xmlProjectNode = xmlRecentProjectsDoc.DocumentElement.SelectSingleNode("PROJECT[@path='" & sProjectFile & "']")

            If xmlProjectNode Is Nothing Then
                xmlNewProjectNode = xmlRecentProjectsDoc.CreateElement("PROJECT")
                xmlProjectsNode.AppendChild(xmlNewProjectNode)
                ' The culture's sortable pattern puts year, month, day, then time, so
                ' createddatesort strings sort in date order, unlike createddate in its local
                ' format.
                sSortableDateTimePattern = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.SortableDateTimePattern.ToString
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlNewProjectNode, "name", sProjectName)
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlNewProjectNode, "survey", sSurveyName)
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlNewProjectNode, "createddate", sCreateDate)
                ' CDate parses sCreateDate using the current culture. Text it cannot parse raises
                ' an exception that skips the path attribute and the file write.
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlNewProjectNode, "createddatesort", Format(CDate(sCreateDate), sSortableDateTimePattern))

                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlNewProjectNode, "path", sProjectFile)
            Else
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlProjectNode, "name", sProjectName)
                modXmlUtil.xmlAddAttribute(xmlRecentProjectsDoc, xmlProjectNode, "survey", sSurveyName)
            End If
            modXmlUtil.WriteXmlToFile(sRecentProjectsDoc, xmlRecentProjectsDoc)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates the default database folder and writes a recent-projects file holding only an empty
    ''' PROJECTS root. It then reloads that file into xmlRecentProjectsDoc, so
    ''' UpdateRecentProjectXML and RemoveProjectFromXML find the root they require. Failures are
    ''' swallowed.
    ''' </summary>
    Public Sub CreateRecentProjectsXMLFile()

        Dim sOut As String = String.Empty  'execution default
        Dim newRecentProjectsDoc As New XmlDocument

        Try
            modMain.CreateDirectory(sDefaultDatabasePath)
            'write a blank config file to allow future manipulation
            newRecentProjectsDoc.LoadXml("<PROJECTS/>")
            modXmlUtil.WriteXmlToFile(sRecentProjectsDoc, newRecentProjectsDoc)
            xmlRecentProjectsDoc = modXmlUtil.LoadXMLFile(sRecentProjectsDoc)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts SurveyData rows in the given database, opening and closing its own connection. Any
    ''' failure, such as a missing file or table, returns 0, so callers cannot tell an error from an
    ''' empty project.
    ''' </summary>
    Public Function GetSurveyCount(ByVal sDataSourceName As String) As Integer
        ''' <name>modProject.GetSurveyCount</name>
        ''' <summary>count the records in the SurveyData table of the project database</summary>
        ''' <param name="sDataSourceName">string - the name of the project database to query</param>
        ''' <returns>survey count integer</returns>
        ''' <remarks></remarks>
        Try
            OpenConnection(sDataSourceName)
            GetSurveyCount = CInt(ExecuteSQLReturnScalar("SELECT COUNT(*) FROM SurveyData"))
            CloseConnection()
        Catch ex As Exception
            GetSurveyCount = 0
        End Try

    End Function

    ''' <summary>
    ''' sXPath is taken relative to the SURVEY node, with a leading slash added when absent, so
    ''' "REPORTS" becomes "QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/REPORTS". Returns an empty string when
    ''' the node is missing. oCurrentSurvey must already be set, since the config document is chosen
    ''' by its SurveyID.
    ''' </summary>
    Public Function GetSurveyAttribute(ByVal sAttributeName As String, Optional ByVal sXPath As String = "") As String
        ''' <name>modProject.GetSurveyAttribute</name>
        ''' <summary> selects the survey or sub-node and returns the attribute requested as a string</summary>
        ''' <param name="sAttributeName">string - the name of the attribute to retrieve. (case sensitive)</param>
        ''' <param name="sXPath">OPTIONAL string - the XPath to the object to retrieve the attribute of. If omitted, the QM_DESKTOP_SETTINGS/SURVEYS/SURVEY node is used.</param>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Dim xmlOutNode As XmlNode = Nothing
        Dim sOut As String = String.Empty  'execution default
        Dim xmlDoc As XmlDocument

        xmlDoc = GetXMLSurveyDocFromSurveyId(oCurrentSurvey.SurveyID)

        If sXPath = String.Empty Then
            xmlOutNode = xmlDoc.SelectSingleNode("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY")
        Else
            If sXPath.StartsWith("/") = False Then
                sXPath = "/" & sXPath
            End If
            xmlOutNode = xmlDoc.SelectSingleNode("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY" & sXPath)
        End If

        If xmlOutNode Is Nothing = False Then

            sOut = modXmlUtil.GetXmlAttribute(xmlOutNode, sAttributeName)

        End If

        Return sOut
    End Function

    ''' <summary>
    ''' Only after a successful load does it record the project in the recent-projects file and
    ''' reload the main view. Unlike OpenProjectDialog, it does not refresh the recent-projects
    ''' tree.
    ''' </summary>
    Public Sub OpenProjectByPath(ByVal sPath As String)
        ''' <name>modProject.OpenProjectByPath</name>
        ''' <summary>switch the document active in the UI</summary>
        ''' <param name="sPath">String - The path to the project to be opened</param>
        ''' <remarks>NA</remarks>

        If LoadProject(sPath) Then
            UpdateRecentProjectXML(oCurrentProject.ProjectName, oCurrentProject.ProjectPath, oCurrentProject.SurveyName, oCurrentProject.CreateDate)
            ReloadProjectMain()
        End If

    End Sub

    ''' <summary>
    ''' Writes the status to PROJECT and mirrors it into oCurrentProject. The UPDATE has no WHERE
    ''' clause, so it sets every PROJECT row, matching the single row LoadProject reads. No
    ''' connection is opened here. Returns the result of ExecuteSQLReturnNothing, or -1 when the
    ''' statement throws; in that case the in-memory status is left unchanged.
    ''' </summary>
    Public Function UpdateProjectDQEStatus(ByVal iDQEStatus As Integer) As Integer

        Dim iOut As Integer = -1
        Try

            Dim sSQLCmd As String
            sSQLCmd = "UPDATE PROJECT SET DQEStatus = " & iDQEStatus.ToString()
            iOut = modDBAccess.ExecuteSQLReturnNothing(sSQLCmd)

            oCurrentProject.DQEStatusID = iDQEStatus
            oCurrentProject.DQEStatus = GetDQEStatusName(iDQEStatus)

        Catch ex As Exception

        End Try

        Return iOut

    End Function

    ''' <summary>
    ''' After a successful load, it updates the recent-projects file, reloads the main view and
    ''' refreshes the recent-projects tree. Cancelling skips all of this. A failed LoadProject also
    ''' skips it, but may already have changed some oCurrentProject fields.
    ''' </summary>
    Public Sub OpenProjectDialog(ByVal dlgOpenFile As OpenFileDialog)
        ''' <name>modProject.OpenProjectDialog</name>
        ''' <summary>Display OpenFileDialog to locate Project and open the project in the current MDI form</summary>
        ''' <param name="dlgOpenFile">OpenFileDialog - the FileOpenDialog object to use for file selection</param>
        ''' <remarks>It is necessary to pass in this parameter to run the modal FileOpenDialog in the context of the calling object.</remarks>

        With dlgOpenFile
            .InitialDirectory = sDefaultDatabasePath
            .Title = "Open Project"
            .Filter = "System Data Files|*.sdf"
            .FileName = "*.sdf"
        End With
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            If LoadProject(dlgOpenFile.FileName) Then
                UpdateRecentProjectXML(oCurrentProject.ProjectName, oCurrentProject.ProjectPath, oCurrentProject.SurveyName, oCurrentProject.CreateDate)
                ReloadProjectMain()
                LoadRecentProjectsTreeview()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the survey in colItemSurveys whose SurveyID matches, then names the scoring method and
    ''' recall period from the IDs in oCurrentProject. When no survey matches, oCurrentSurvey keeps
    ''' its previous value and the names are looked up in that survey.
    ''' </summary>
    Public Sub SetCurrentProjectSurvey(ByVal iCurrSurveyID As Integer)
        ''' <name>modProject.SetCurrentProjectSurvey</name>
        ''' <summary>Given a SurveyID, set the current survey and the project's scoring method and recall period</summary>
        ''' <remarks></remarks>
        Dim objSurvey As Survey
        Dim sScoringMethodText, sRecallPeriodText As String

        For Each objSurvey In colItemSurveys
            If objSurvey.SurveyID = iCurrSurveyID Then
                oCurrentSurvey = objSurvey
                Exit For
            End If
        Next

        ' GetScoringMethodName searches oCurrentSurvey, so this must follow the survey selection
        ' above.
        sScoringMethodText = GetScoringMethodName(oCurrentProject.ScoringMethodID)
        oCurrentProject.ScoringMethodName = sScoringMethodText
        oCurrentSurvey.MDELabelText = sScoringMethodText

        Call SetRecallPeriod(oCurrentProject.RecallPeriodID)
        objSurvey = Nothing
    End Sub

    ''' <summary>
    ''' Copies the name, text and HT text of the recall whose ID matches into oCurrentSurvey. With
    ''' no match, the three fields keep whatever they held before.
    ''' </summary>
    Public Sub SetRecallPeriod(ByVal iRecallPeriodID As Integer)
        Dim objRecall As Recall
        Dim sRecallPeriodText As String = String.Empty

        For Each objRecall In oCurrentSurvey.Recalls
            If objRecall.RecallID = iRecallPeriodID Then
                oCurrentSurvey.RecallPeriodName = objRecall.RecallName
                oCurrentSurvey.RecallPeriodText = objRecall.RecallText
                oCurrentSurvey.HT_RecallPeriodText = objRecall.HT_RecallText
                Exit For
            End If
        Next

        objRecall = Nothing
    End Sub

    ''' <summary>
    ''' Returns the Name of the first MDE method in the current survey whose Value equals the ID.
    ''' Returns an empty string when no survey is set yet or no method matches.
    ''' </summary>
    Public Function GetScoringMethodName(ByVal iScoringMethodID As Integer) As String

        Dim objMDEMethod As MDEMethod
        Dim sOut As String = String.Empty

        If oCurrentSurvey Is Nothing Then
            'Not valid yet, just use default
            Return sOut

        Else

            For Each objMDEMethod In oCurrentSurvey.MDEMethods
                If objMDEMethod.Value = iScoringMethodID Then
                    sOut = objMDEMethod.Name
                    Exit For
                End If
            Next

            Return sOut
        End If
    End Function

    ''' <summary>
    ''' Any ID other than 0 to 3 yields an empty string.
    ''' </summary>
    Public Function GetDQEStatusName(ByVal iDQEStatusID As Integer) As String

        Dim sDQEStatus As String = String.Empty

        Select Case iDQEStatusID
            Case 0 : sDQEStatus = "Unknown"
            Case 1 : sDQEStatus = "Passed"
            Case 2 : sDQEStatus = "Poor"
            Case 3 : sDQEStatus = "Not Available"
        End Select

        Return sDQEStatus

    End Function


    ''' <summary>
    ''' Reports whether a Member row already uses sUserID. A blank or whitespace-only sUserID
    ''' returns False without querying. When sSystemUserID is given, that member's own row is
    ''' excluded, so editing a member does not collide with itself. On any error it shows a message
    ''' and returns True, so callers treat the ID as taken.
    ''' </summary>
    Public Function IsExistingMember(ByVal sUserID As String, ByVal sSystemUserID As String) As Boolean

        Dim bOut As Boolean = False
        Dim iRecordCount As Integer = 0

        If sUserID.Trim().Length > 0 Then
            Try
                Dim sSQLCmd As String

                OpenConnection(oCurrentProject.ProjectPath)
                sSQLCmd = "SELECT count(*) FROM Member WHERE UserID = '" & EncodeString(sUserID) & "'"
                If sSystemUserID.Length > 0 Then
                    ' Single quotes are doubled so the value stays inside the SQL string literal;
                    ' O'Neil becomes O''Neil.
                    sSQLCmd = sSQLCmd & " AND SystemUserID <> '" & sSystemUserID.Replace("'", "''") & "'"
                End If

                iRecordCount = CInt(ExecuteSQLReturnScalar(sSQLCmd))
                If iRecordCount > 0 Then
                    bOut = True
                End If
            Catch ex As Exception
                MessageBox.Show("Unable to determine if Respondent Exists", "Respondent Error")
                bOut = True
            End Try

        End If

        Return bOut

    End Function

    ''' <summary>
    ''' An entry that is empty once slashes and spaces are removed, such as a masked "  /  /", is
    ''' accepted as no DOB. A future date or unparseable text shows a message and returns False.
    ''' </summary>
    Public Function CheckMemberDOBField(ByVal sDOB As String, ByVal bSetCurrentMemberInfo As Boolean) As Boolean
        ''' <name>modProject.CheckMemberDOBField</name>
        ''' <summary>Check the frmMember textbox value to see if it can be converted to a Date datatype</summary>
        ''' <param name="bSetCurrentMemberInfo">boolean - set the current member object with the DOB data</param>
        ''' <returns>boolean - true if DOB field is valid; false otherwise</returns>
        ''' <remarks></remarks>

        Dim bOut As Boolean = False
        Dim dtDOB As Date

        ' Clearing first means a blank or rejected entry leaves the member with no DOB and an age
        ' of -1 rather than a stale value.
        If bSetCurrentMemberInfo Then
            oCurrentMember.DOB = String.Empty
            oCurrentMember.Age = -1
        End If
        If sDOB.Replace("/", "").Trim() = "" Then
            bOut = True
        Else
            Try
                dtDOB = CDate(sDOB)
                ' A negative day difference means the date lies after now; today itself passes.
                If DateDiff(DateInterval.Day, dtDOB, Date.Now) < 0 Then
                    MessageBox.Show("Date of Birth cannot be a future date", "Date of Birth Invalid")
                Else
                    bOut = True
                    If bSetCurrentMemberInfo Then
                        oCurrentMember.DOB = dtDOB
                        ' Age here is measured to the survey date, whereas the export routines
                        ' measure to today.
                        oCurrentMember.Age = Age(oCurrentMember.DOB, oCurrentSurvey.SurveyDate)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("Please enter a valid Date of Birth", "Date of Birth Invalid")
            End Try

        End If
        Return bOut

    End Function


    ''' <summary>
    ''' Joins the names of all ITEM nodes in the current survey's config, in config order. Items Q1
    ''' and Q2 give "Q1,Q2," or, with data types, "Q1 INTEGER ,Q2 INTEGER ,". With
    ''' bIncludeTrailingComma False, the text is cut at the last comma and CRLF appended, giving
    ''' "Q1,Q2" plus a line break.
    ''' </summary>
    Public Function GetItemDataColumnNames(ByVal bIncludeDataType As Boolean, ByVal bIncludeTrailingComma As Boolean) As String
        ''' <name>modProject.GetItemDataColumnNames</name>
        ''' <summary>Retrieve the column names from the XML config as a comma-delimited list corresponding to how data is stored in the SurveyData table row.</summary>
        ''' <param name="bIncludeDataType">boolean - when true will append " integer" after column name</param>
        ''' <param name="bIncludeTrailingComma">boolean - when false the trailing comma will be removed</param>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Dim xmlItemNode As XmlNode
        Dim xmlDoc As XmlDocument
        Dim sOut As String = ""

        xmlDoc = GetXMLSurveyDocFromSurveyId(oCurrentSurvey.SurveyID)
        'get the item data column names and column data types from the config file:
        For Each xmlItemNode In xmlDoc.SelectNodes("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/ITEMS/ITEM")
            sOut &= modXmlUtil.GetXmlAttribute(xmlItemNode, "name")
            If bIncludeDataType Then
                sOut &= " INTEGER ,"
            Else
                sOut &= ","
            End If

        Next
        If bIncludeTrailingComma = False Then
            ' The cut relies on a comma being present, so this branch needs one or more ITEM nodes
            ' in the config.
            sOut = sOut.Substring(0, sOut.LastIndexOf(",")) & vbCrLf
        End If
        Return sOut
    End Function
    ''' <summary>
    ''' The header is built once, on the first data row, and split on commas into grow2. Each row is
    ''' then read by those header names, so every header field except the trailing computed columns
    ''' must exist in the query result. iItemCount counts the computed columns, which the two
    ''' Calculate routines append afterwards in header order. With no rows, no header is written and
    ''' an empty file is saved.
    ''' </summary>
    Public Sub WriteDataToCSVFile()
        'saves survey data, both raw item responses and scored responses to a .CSV file.
        'create the file save dialog
        '.sdf file project data is the source
        '.xml file provides a list of columns to display. 

        Dim dReader As SqlServerCe.SqlCeDataReader
        Dim bIsFirstRow As Boolean = False
        Dim oStream As System.IO.Stream = Nothing
        Dim oEncoding As New System.Text.ASCIIEncoding()
        Dim abBytes() As Byte
        Dim sSurveyDataDelimitedString As String = String.Empty
        Dim sCSVFieldValue As String = String.Empty
        Dim sCSVOutLine As String = String.Empty
        Dim sReportPath As String = String.Empty
        Dim grow2() As String = Nothing
        Dim xmlCSVOutColumnsDoc As New XmlDocument
        Dim iItemCount As Integer = 0
        Dim bIsNbsSurveyType As Boolean = False
        Dim bisSfsurvey As Boolean = False
        Dim xmlSurveyNode As System.Xml.XmlNode
        ' These ID sets decide the computed columns: the first set gets eight scale columns plus
        ' PCS and MCS, the second only PCS and MCS.
        If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then
            bIsNbsSurveyType = True
        End If
        If oCurrentProject.SurveyID = 4 Or oCurrentProject.SurveyID = 11 Or oCurrentProject.SurveyID = 13 Then 'holds subset of sfsurvey
            bisSfsurvey = True
        End If
        sReportTitle = ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_")
        ' The folder is named from the project name with special characters replaced, and is
        ' created before the dialog opens so it can be the initial directory.
        sReportPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sReportTitle & "\"
        CreateDirectory(sReportPath)
        With frmMain.SaveFileDialog1
            .Filter = "Comma seperated files (*.csv)|*.csv"
            .FilterIndex = 1
            .DefaultExt = ".csv"
            .AddExtension = True
            .FileName = sReportTitle & "_SCORED.csv"
            .InitialDirectory = sReportPath
        End With
        If frmMain.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' If OpenFile throws, oStream stays Nothing and the error message in the Else
                ' branch below is shown.
                oStream = frmMain.SaveFileDialog1.OpenFile()
                sReportPath = frmMain.SaveFileDialog1.FileName
                ' Cutting at the last backslash reduces the chosen file name to its folder.
                sReportPath = sReportPath.Substring(0, sReportPath.LastIndexOf("\")).Trim()
            Catch ex As Exception

            End Try

            If Not (oStream Is Nothing) Then

                Try
                    OpenConnection(oCurrentProject.ProjectPath)
                    ' The inner join keeps only survey rows whose SystemUserID has a matching
                    ' Member row.
                    dReader = ExecuteSQLReturnDataReader("SELECT  * ,Member.UserID FROM SurveyData, Member WHERE Member.SystemUserID = SurveyData.SystemUserID ")
                    Do While dReader.Read
                        If bIsFirstRow = False Then
                            sCSVOutLine &= "RecordID" & ","
                            ' The item list keeps its trailing comma so the DATAEXPORT col_list
                            ' can follow directly.
                            sCSVOutLine &= GetItemDataColumnNames(False, True)
                            xmlCSVOutColumnsDoc = modMain.GetXMLSurveyDocFromConfig(oCurrentSurvey.XMLConfig)
                            xmlSurveyNode = xmlCSVOutColumnsDoc.SelectSingleNode("QM_DESKTOP_SETTINGS/SURVEYS/SURVEY/DATAEXPORT")
                            ' Without a DATAEXPORT node the routine ends here, before any line is
                            ' written and without a message.
                            If xmlSurveyNode Is Nothing Then Exit Sub
                            sCSVOutLine &= xmlSurveyNode.Attributes.GetNamedItem("col_list").Value.ToString
                            If oCurrentProject.IncludeObliqueFlag = True Then
                                sCSVOutLine &= ", PCS_OBL, MCS_OBL"
                            End If
                            If oCurrentSurvey.HasUtilityIndex Then
                                sCSVOutLine &= ",SF6D"
                            End If
                            If oCurrentSurvey.HasUtilityIndex_R2 Then
                                sCSVOutLine &= ",SF6D_R2"
                            End If

                            If oCurrentProject.MedicalExpenditureFlag = True Then
                                sCSVOutLine &= ",MedicalExpenditure"
                            End If
                            ' These fixed names and the member fields are used to read each row,
                            ' so they must be columns of the join.
                            sCSVOutLine &= ",SurveyDate,Timepoint,StartDateTime,EndDateTime,InputMethod"

                            If oCurrentProject.CollectMemberInfoFlag = True Then
                                sCSVOutLine &= ",UserID,FirstName,MiddleName,LastName,DateOfBirth,Gender"
                            End If

                            If bIsNbsSurveyType = True Then
                                sCSVOutLine &= ",Agegender_PF,Agegender_RP,Agegender_BP,Agegender_GH,Agegender_VT,Agegender_SF,Agegender_RE,Agegender_MH"
                                ' iItemCount grows for every column that is computed rather than
                                ' read, so the read loop below stops before them.
                                iItemCount += 8
                            End If
                            If bisSfsurvey = True Or bIsNbsSurveyType = True Then
                                sCSVOutLine &= ",Agegender_PCS,Agegender_MCS"
                                iItemCount += 2
                            End If
                            Dim projBenchmark As ProjectBenchmark
                            ' This order must match the appends in
                            ' CalculateConditionBenchmarkValues: per benchmark, the eight scales
                            ' when present, then PCS and MCS.
                            For Each projBenchmark In modMain.oCurrentProject.ProjectBenchmarks
                                If bIsNbsSurveyType = True Then
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_PF"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_RP"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_BP"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_GH"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_VT"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_SF"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_RE"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_MH"
                                    iItemCount += 8
                                End If

                                If bisSfsurvey = True Or bIsNbsSurveyType = True Then
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_PCS"
                                    sCSVOutLine &= "," & projBenchmark.Benchmark & "_MCS"
                                    iItemCount += 2
                                End If
                            Next
                            sCSVOutLine &= vbCrLf
                            ' ASCIIEncoding writes any non-ASCII character as '?'.
                            abBytes = oEncoding.GetBytes(sCSVOutLine)
                            oStream.Write(abBytes, 0, abBytes.Length)
                            bIsFirstRow = True

                            Dim sgrow As String = sCSVOutLine
                            Dim delimiters() As Char = New Char() {","c}
                            ' The header still ends in CRLF, which stays on the last element and
                            ' is removed by Trim when that name is used.
                            grow2 = sgrow.Split(delimiters)

                        End If
                        sSurveyDataDelimitedString = String.Empty
                        Dim iIndex As Integer

                        Dim OnecellValue As Object

                        ' Example: 40 header names with 10 computed columns give a last index of
                        ' 40 - 1 - 10 = 29, so names 0 to 29 are read from the row.
                        Dim iTotalItemCount As Integer = grow2.Length - 1 - iItemCount

                        For iIndex = 0 To iTotalItemCount
                            ' Each trimmed header name, such as "PCS_OBL" from " PCS_OBL", is used
                            ' as a column name. A name with no matching column raises an
                            ' exception, which ends the export with the general error message.
                            OnecellValue = dReader((grow2(iIndex).Trim())).ToString

                            'This function is for replacing second occurance of childgender x value into 'Girl' or 'Boy' 
                            If grow2(iIndex).ToString.ToLower = "childgender" Then
                                If OnecellValue = "1" Then
                                    OnecellValue = "Boy"
                                ElseIf OnecellValue = "2" Then
                                    OnecellValue = "Girl"
                                End If
                            End If

                            If OnecellValue Is DBNull.Value Then
                                sSurveyDataDelimitedString = sSurveyDataDelimitedString & String.Empty & ","
                            Else
                                sCSVFieldValue = OnecellValue.ToString
                                ' Quotes are doubled first, and the field is then quoted if it
                                ' holds a comma or quote. He said "hi" becomes "He said ""hi""",
                                ' and a,b becomes "a,b".
                                If sCSVFieldValue.IndexOf("""") <> -1 Then
                                    sCSVFieldValue = sCSVFieldValue.Replace("""", """""")
                                End If
                                If sCSVFieldValue.IndexOf(",") <> -1 Or sCSVFieldValue.IndexOf("""") <> -1 Then
                                    sCSVFieldValue = """" & sCSVFieldValue & """"
                                End If
                                sSurveyDataDelimitedString = sSurveyDataDelimitedString & sCSVFieldValue & ","
                            End If
                        Next
                        ' Age/gender cells are appended before benchmark cells, matching the
                        ' header order.
                        If bIsNbsSurveyType = True Or bisSfsurvey = True Then
                            CalculateAgeGenderInterpretationValues(dReader, sSurveyDataDelimitedString)
                        End If
                        If bIsNbsSurveyType = True Or bisSfsurvey = True Then
                            Dim oBenchmark As ProjectBenchmark
                            For Each oBenchmark In modMain.oCurrentProject.ProjectBenchmarks
                                CalculateConditionBenchmarkValues(dReader, oBenchmark, sSurveyDataDelimitedString)
                            Next
                        End If
                        ' Every appended value ends with a comma, so the last comma is dropped and
                        ' CRLF ends the row.
                        sSurveyDataDelimitedString = sSurveyDataDelimitedString.Substring(0, sSurveyDataDelimitedString.LastIndexOf(",")) & vbCrLf
                        abBytes = oEncoding.GetBytes(sSurveyDataDelimitedString)
                        oStream.Write(abBytes, 0, abBytes.Length)
                        sSurveyDataDelimitedString = String.Empty
                    Loop
                    oStream.Close()
                Catch ex As UnauthorizedAccessException
                    MsgBox("An error has occured saving your data file.  Please check that the file you are trying to save to is not marked as ""Read Only"" and that you have permission to write to the file and try again.", , "Error Saving Data File")
                    Exit Sub
                Catch ex As Exception
                    MsgBox("An error has occured saving your data file.  Please check the filename and assure that you have permission to save to the directory indicated.", , "Error Saving Data File")
                    Exit Sub
                End Try
                MsgBox("Your data file has successfully been saved to """ & frmMain.SaveFileDialog1.FileName & """.", , "Data File Saved")
            Else
                MsgBox("An error has occured saving your data file.  Please check the filename and assure that you have permission to save to the directory indicated and that the file is not open by another application.", , "Error Saving Data File")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Case is ignored; codes 1 and 2 and the words boy and girl are accepted too, and unrecognised
    ''' text returns an empty string, as Unknown does.
    ''' </summary>
    Public Function GetGender(ByVal sGenderText As String) As String
        ''' <name>modProject.GetGender</name>
        ''' <summary>Return M for Male; Return F for Female: Return empty string for Unknown or NA</summary>
        ''' <param name="sGenderText">string</param>
        ''' <returns>string</returns>
        ''' <remarks></remarks>

        Select Case sGenderText.ToLower()
            Case "male", "m", "1", "boy"
                Return "M"

            Case "female", "f", "2", "girl"
                Return "F"

            Case "", "unknown", "n/a", "u"
                Return ""

            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Scores the project and shows the web browser form inside the MDI main form. It stops if the
    ''' project has no survey rows, or if the survey's REPORTS node has dqe equal to "no", compared
    ''' without case. Because GetSurveyCount returns 0 on error, an unreadable project also gets the
    ''' no-records message.
    ''' </summary>
    Public Sub GenerateMDEDQEReport()

        Dim sReportPath As String = String.Empty
        Dim iSurveyRecordCount As Integer = GetSurveyCount(oCurrentProject.ProjectPath)


        ' The count's text is compared with the number 0, which VB converts for a numeric
        ' comparison, so this is a zero test.
        If iSurveyRecordCount.ToString() = 0 Then
            MessageBox.Show("There are no records in the current project. Reports cannot be generated.", "No Project Data")
        Else
            If GetSurveyAttribute("dqe", "REPORTS") = "no" Then
                MsgBox("DQE/MDE Reports do not apply to the " & oCurrentProject.SurveyName, , "Reports Unavailable")
            Else
                oCurrentProject.ProjectAction = "DQE"
                sReportTitle = ReplaceSpecialCharacters(oCurrentProject.ProjectName, "_")
                sReportPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\" & sReportTitle & "\index.html"
                Call ScoreSurvey(True, False, False)
                frmWebBrowser.MdiParent = frmMDIMain
                frmWebBrowser.Show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Appends one interpretation cell per scale for the given benchmark, each followed by a comma.
    ''' Survey IDs 2, 12 and 14 get eight NBS scales first; every survey gets PCS and MCS. Gender
    ''' and age are read only when the project collects member info; otherwise gender stays Nothing
    ''' and age -1. The cell count must match the header columns written per benchmark in
    ''' WriteDataToCSVFile.
    ''' </summary>
    Private Sub CalculateConditionBenchmarkValues(ByVal dReader As SqlServerCe.SqlCeDataReader, ByVal projBenchmark As ProjectBenchmark, ByRef delimitedString As String)
        '' <name>modProject.CalculateConditionBenchmarkValues</name>
        '' <summary>Appends the condition benchmark interpretations onto the delimited output string</summary>
        '' <param name="dReader">SqlCeDataReader - the data reader for the Survey file record being exported</param>
        '' <remarks></remarks>
        Dim sGender As String = String.Empty
        Dim gender As Nullable(Of Benchmarks.Gender) = Nothing
        Dim sDOB As Date = Nothing
        Dim iAge As Integer = -1
        Dim dblPF As Double = 0.0#
        Dim dblRP As Double = 0.0#
        Dim dblBP As Double = 0.0#
        Dim dblGH As Double = 0.0#
        Dim dblVT As Double = 0.0#
        Dim dblSF As Double = 0.0#
        Dim dblRE As Double = 0.0#
        Dim dblMH As Double = 0.0#
        Dim dblPCS As Double = 0.0#
        Dim dblMCS As Double = 0.0#
        If oCurrentProject.CollectMemberInfoFlag = True Then
            If Not IsDBNull(dReader.Item("Gender")) Then
                sGender = dReader.Item("Gender")
            End If
            ' IsDate guards the assignment, so non-date text leaves sDOB at Nothing, which is
            ' Date.MinValue, and age stays -1.
            If Not (IsDBNull(dReader.Item("DateOfBirth"))) AndAlso IsDate((dReader.Item("DateOfBirth"))) Then
                sDOB = dReader.Item("DateOfBirth")
            End If
            If Not sDOB = Nothing Then
                ' Whole years to today, not to the survey date. An age of -1 is passed on when
                ' member info is not collected or the DOB is missing or not a date.
                iAge = CInt(Age(sDOB, Today))
            End If
        End If

        ' Option Compare Text makes these cases ignore letter case, so MALE also maps to Men. Any
        ' other text, including empty, leaves gender Nothing.
        Select Case sGender
            Case "M", "m", "Male", "male"
                gender = Benchmarks.Gender.Men
            Case "F", "f", "Female", "female"
                gender = Benchmarks.Gender.Women
            Case Else
                gender = Nothing
        End Select

        If IsDBNull(dReader.Item("PCS")) = False Then
            dblPCS = dReader.Item("PCS")
        End If
        If IsDBNull(dReader.Item("MCS")) = False Then
            dblMCS = dReader.Item("MCS")
        End If

        If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then
            If IsDBNull(dReader.Item("PF_NBS")) = False Then
                dblPF = dReader.Item("PF_NBS")
            End If
            If IsDBNull(dReader.Item("RP_NBS")) = False Then
                dblRP = dReader.Item("RP_NBS")
            End If
            If IsDBNull(dReader.Item("BP_NBS")) = False Then
                dblBP = dReader.Item("BP_NBS")
            End If
            If IsDBNull(dReader.Item("GH_NBS")) = False Then
                dblGH = dReader.Item("GH_NBS")
            End If
            If IsDBNull(dReader.Item("VT_NBS")) = False Then
                dblVT = dReader.Item("VT_NBS")
            End If
            If IsDBNull(dReader.Item("SF_NBS")) = False Then
                dblSF = dReader.Item("SF_NBS")
            End If
            If IsDBNull(dReader.Item("RE_NBS")) = False Then
                dblRE = dReader.Item("RE_NBS")
            End If
            If IsDBNull(dReader.Item("MH_NBS")) = False Then
                dblMH = dReader.Item("MH_NBS")
            End If
            ' For a Double, Nothing is 0, so a null score and a score of exactly 0 both give an
            ' empty cell without calling the interpretation.
            If dblPF <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblPF, "PF", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblRP <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblRP, "RP", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblBP <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblBP, "BP", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblGH <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblGH, "GH", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblVT <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblVT, "VT", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblSF <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblSF, "SF", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblRE <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblRE, "RE", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblMH <> Nothing Then
                delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblMH, "MH", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
        End If
        If dblPCS <> Nothing Then
            delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblPCS, "PCS", gender, iAge) & ","
        Else : delimitedString &= ","
        End If
        If dblMCS <> Nothing Then
            delimitedString &= colItemBenchmarks.GetConditionBenchmarkInterpretation(projBenchmark.BenchmarkID, dblMCS, "MCS", gender, iAge) & ","
        Else : delimitedString &= ","
        End If
    End Sub
    ''' <summary>
    ''' Appends the age/gender norm interpretation for each scale, using the project's norm set and
    ''' recall period ID. Survey IDs 2, 12 and 14 get eight NBS scales first, then PCS and MCS.
    ''' Gender and age are derived as in CalculateConditionBenchmarkValues. The cells must line up
    ''' with the Agegender header columns in WriteDataToCSVFile.
    ''' </summary>
    Private Sub CalculateAgeGenderInterpretationValues(ByVal dReader As SqlServerCe.SqlCeDataReader, ByRef delimitedString As String)
        ''' <name>modProject.CalculateAgeGenderInterpretationValues</name>
        ''' <summary>Appends the age/gender norm interpretations onto the delimited output string</summary>
        ''' <param name="dReader">SqlCeDataReader - the data reader for the Survey file record being exported</param>
        ''' <remarks></remarks>
        Dim sGender As String = String.Empty
        Dim gender As Nullable(Of Benchmarks.Gender) = Nothing
        Dim sDOB As Date = Nothing
        Dim iAge As Integer = -1
        Dim dblPF As Double = 0.0#
        Dim dblRP As Double = 0.0#
        Dim dblBP As Double = 0.0#
        Dim dblGH As Double = 0.0#
        Dim dblVT As Double = 0.0#
        Dim dblSF As Double = 0.0#
        Dim dblRE As Double = 0.0#
        Dim dblMH As Double = 0.0#
        Dim dblPCS As Double = 0.0#
        Dim dblMCS As Double = 0.0#
        If oCurrentProject.CollectMemberInfoFlag = True Then
            If Not IsDBNull(dReader.Item("Gender")) Then
                sGender = dReader.Item("Gender")
            End If
            If Not (IsDBNull(dReader.Item("DateOfBirth"))) AndAlso IsDate((dReader.Item("DateOfBirth"))) Then
                sDOB = dReader.Item("DateOfBirth")
            End If
            If Not sDOB = Nothing Then
                ' Same age rule as CalculateConditionBenchmarkValues: whole years up to today,
                ' and -1 when no usable DOB exists.
                iAge = CInt(Age(sDOB, Today))
            End If
        End If

        ' As in the benchmark routine, case is ignored and unrecognised text leaves gender
        ' Nothing.
        Select Case sGender
            Case "M", "m", "Male", "male"
                gender = Benchmarks.Gender.Men
            Case "F", "f", "Female", "female"
                gender = Benchmarks.Gender.Women
            Case Else
                gender = Nothing
        End Select

        If IsDBNull(dReader.Item("PCS")) = False Then
            dblPCS = dReader.Item("PCS")
        End If
        If IsDBNull(dReader.Item("MCS")) = False Then
            dblMCS = dReader.Item("MCS")
        End If

        If oCurrentProject.SurveyID = 2 Or oCurrentProject.SurveyID = 12 Or oCurrentProject.SurveyID = 14 Then
            If IsDBNull(dReader.Item("PF_NBS")) = False Then
                dblPF = dReader.Item("PF_NBS")
            End If
            If IsDBNull(dReader.Item("RP_NBS")) = False Then
                dblRP = dReader.Item("RP_NBS")
            End If
            If IsDBNull(dReader.Item("BP_NBS")) = False Then
                dblBP = dReader.Item("BP_NBS")
            End If
            If IsDBNull(dReader.Item("GH_NBS")) = False Then
                dblGH = dReader.Item("GH_NBS")
            End If
            If IsDBNull(dReader.Item("VT_NBS")) = False Then
                dblVT = dReader.Item("VT_NBS")
            End If
            If IsDBNull(dReader.Item("SF_NBS")) = False Then
                dblSF = dReader.Item("SF_NBS")
            End If
            If IsDBNull(dReader.Item("RE_NBS")) = False Then
                dblRE = dReader.Item("RE_NBS")
            End If
            If IsDBNull(dReader.Item("MH_NBS")) = False Then
                dblMH = dReader.Item("MH_NBS")
            End If
            ' As in the benchmark routine, a zero score and a null score both yield an empty cell.
            If dblPF <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblPF, "PF", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblRP <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblRP, "RP", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblBP <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblBP, "BP", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblGH <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblGH, "GH", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblVT <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblVT, "VT", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblSF <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblSF, "SF", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblRE <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblRE, "RE", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
            If dblMH <> Nothing Then
                delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblMH, "MH", gender, iAge) & ","
            Else : delimitedString &= ","
            End If
        End If
        If dblPCS <> Nothing Then
            delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblPCS, "PCS", gender, iAge) & ","
        Else : delimitedString &= ","
        End If
        If dblMCS <> Nothing Then
            delimitedString &= colSFNorms.GetAgeGenderInterpretation(oCurrentProject.NormSet, oCurrentProject.RecallPeriodID, dblMCS, "MCS", gender, iAge) & ","
        Else : delimitedString &= ","
        End If
    End Sub
    ''' <summary>
    ''' Builds the column part of a CREATE TABLE from the COLUMN children of a TABLE node, each
    ''' written as name then datatype. Columns ID int and Benchmark nvarchar(50) give " ID int,
    ''' Benchmark nvarchar(50)". A node with no COLUMN children gives an empty string.
    ''' </summary>
    Public Function GenerateTableColumnList(ByVal xmlTableNode As XmlNode) As String

        Dim xmlTableColumnNode As XmlNode
        Dim sOut As String = String.Empty
        Dim asColumnDef() As String

        For Each xmlTableColumnNode In xmlTableNode.SelectNodes("COLUMN")

            ' The separator is added before every column except the first, so no trailing comma
            ' remains.
            If sOut.Length > 0 Then sOut &= ","

            asColumnDef = {sOut, " ", modXmlUtil.GetXmlAttribute(xmlTableColumnNode, "name"), " ", modXmlUtil.GetXmlAttribute(xmlTableColumnNode, "datatype")}
            sOut = String.Concat(asColumnDef)

        Next


        Return sOut
    End Function
End Module
