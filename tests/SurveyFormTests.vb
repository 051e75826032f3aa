''' <summary>
''' The survey form, opened as Administer Survey Form opens it once the credit check has passed, and
''' submitted as its Submit does once its own credit check has passed.
''' </summary>
Public Class SurveyFormTests

    ''' <summary>
    ''' Parents the form to the MDI main form and shows it maximized. DoEvents then processes the
    ''' messages that Show queued before the test inspects pnlItems.
    ''' </summary>
    Private Function OpenSurveyForm() As frmSurveyForm
        Dim fSurvey As New frmSurveyForm
        fSurvey.MdiParent = SFScoringSoftwareV5.My.MyProject.Forms.frmMDIMain
        fSurvey.WindowState = FormWindowState.Maximized
        fSurvey.Show()
        Application.DoEvents()
        Return fSurvey
    End Function

    ''' <summary>
    ''' Chooses the response of the given value for the item, as a respondent clicks it.
    ''' </summary>
    Private Sub Answer(ByVal fSurvey As frmSurveyForm, ByVal sItemName As String, ByVal iValue As Integer)
        ' Find searches all nested controls, and Single throws if the item name matches no control
        ' or several.
        Dim ctlChoice As Control = fSurvey.pnlItems.Controls.Find(sItemName, True).Single()
        ' A drop-down item is matched by its Value string, so iValue goes through CStr. Other
        ' items are containers whose radio buttons carry the numeric value in Tag.
        If TypeOf ctlChoice Is ComboBox Then
            Dim cboChoice As ComboBox = ctlChoice
            cboChoice.SelectedItem = cboChoice.Items.Cast(Of ValueDescriptionPair)().Single(Function(p) p.Value = CStr(iValue))
        Else
            ctlChoice.Controls.OfType(Of RadioButton)().Single(Function(rb) CInt(rb.Tag) = iValue).Checked = True
        End If
    End Sub

    <Fact>
    Public Sub SubmitStoresOneScoredRecordWithTheAnswersGiven()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Survey Form", Surveys.SurveyID.SF12v2)
        Dim fSurvey As frmSurveyForm = OpenSurveyForm()
        ' In the default format, every item sits on one child panel of pnlItems.
        Assert.Equal(1, fSurvey.pnlItems.Controls.Count)
        fSurvey.txtUserID.Text = "R1"
        ' BP02 is left blank.
        Dim colAnswers As New Dictionary(Of String, Integer) From {{"PF02", 2}, {"PF04", 3}, {"RP02", 4}, {"RP03", 5}, {"GH01", 3},
            {"VT02", 2}, {"SF02", 4}, {"RE02", 1}, {"RE03", 5}, {"MH03", 3}, {"MH04", 2}}
        For Each sItemName As String In colAnswers.Keys
            Answer(fSurvey, sItemName, colAnswers(sItemName))
        Next

        AcceptNextDialog()
        fSurvey.SubmitSurvey()

        Dim tData As DataTable = ReadSurveyData()
        Assert.Equal(1, tData.Rows.Count)
        Dim oRow As DataRow = tData.Rows(0)
        For Each sItemName As String In colAnswers.Keys
            Assert.Equal(colAnswers(sItemName), CInt(oRow(sItemName)))
        Next
        Assert.True(IsDBNull(oRow("BP02")))
        Assert.True(IsDBNull(oRow("BP")))
        ' PF02 = 2 and PF04 = 3 sum to 5 on a 2 to 6 range, so (5 − 2)/4 × 100 = 75. MH03 = 3 and
        ' MH04 = 2 also sum to 5, on a 2 to 10 range, so (5 − 2)/8 × 100 = 37.5.
        Assert.Equal(75.0, CDbl(oRow("PF")))
        Assert.Equal(37.5, CDbl(oRow("MH")))
        Assert.Equal("form", oRow("InputMethod"))
        Assert.True(CDate(oRow("StartDateTime")) <= CDate(oRow("EndDateTime")))
        ' The SystemUserID stored with the record must equal the one in the Member row for the
        ' UserID typed on the form.
        Dim tMember As DataTable = New DBGeneral().getDBRecords("SELECT SystemUserID FROM Member WHERE UserID = 'R1'", oCurrentProject.ProjectPath)
        Assert.Equal(oRow("SystemUserID").ToString, tMember.Rows(0)("SystemUserID").ToString)
        ' The default after-survey action returns to the project.
        Assert.True(fSurvey.IsDisposed)
    End Sub

    <Fact>
    Public Sub SeveralPagesGiveOnePagePerItemStemGroup()
        If RanInProgramProcess() Then Return
        StartProgram()
        ' The multi-page default is set before the project and the form are created, so this form
        ' is built as pages.
        sDefaultSurveyFormPageFormat = CStr(SURVEY_FORM_PAGE_FORMAT.MultiPage)
        CreateProject("Survey Pages", Surveys.SurveyID.SF12v2)
        Dim fSurvey As frmSurveyForm = OpenSurveyForm()

        Dim colPageItems = fSurvey.pnlItems.Controls.Cast(Of Control)().Select(Function(p) String.Join(",", p.Controls.Cast(Of Control)().Where(Function(c) c.Name <> "").Select(Function(c) c.Name)))
        ' Each child of pnlItems is one page, listed by the names of its named controls. Only the
        ' first page is shown at the start.
        Assert.Equal({"PF02,PF04", "RP02,RP03", "BP02,GH01,VT02,SF02", "RE02,RE03", "MH03,MH04"}, colPageItems)
        Assert.True(fSurvey.pnlItems.Controls(0).Visible)
        fSurvey.cmdNext.PerformClick()
        Assert.False(fSurvey.pnlItems.Controls(0).Visible)
        Assert.True(fSurvey.pnlItems.Controls(1).Visible)
        ' One Next hides page 1, shows page 2, and updates the label to "Page 2 of 5".
        Assert.Equal("Page 2 of 5", fSurvey.lblPage.Text)
    End Sub

    <Fact>
    Public Sub HoursItemIsAnsweredFromItsDropDown()
        If RanInProgramProcess() Then Return
        StartProgram()
        CreateProject("Survey Hours", Surveys.SurveyID.MOSSleep12, False)
        Dim fSurvey As frmSurveyForm = OpenSurveyForm()
        Dim cboHours As ComboBox = fSurvey.pnlItems.Controls.Find("SLEEP2", True).Single()
        ' The hours drop-down offers the values 0 through 24, which is 25 entries from
        ' Enumerable.Range(0, 25).
        Assert.Equal(Enumerable.Range(0, 25).Select(Function(i) CStr(i)), cboHours.Items.Cast(Of ValueDescriptionPair)().Select(Function(p) p.Value))
        Answer(fSurvey, "SLEEP1", 2)
        Answer(fSurvey, "SLEEP2", 7)

        AcceptNextDialog()
        fSurvey.SubmitSurvey()

        Dim oRow As DataRow = ReadSurveyData().Rows(0)
        Assert.Equal(7, CInt(oRow("SLEEP2")))
        Assert.Equal(2, CInt(oRow("SLEEP1")))
    End Sub

End Class
