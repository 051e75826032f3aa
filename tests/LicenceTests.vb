Imports Microsoft.Win32

''' <summary>
''' The licence checks on a fresh installation (no key stored) and activation against the
''' licence-server stand-in, which refuses every key.
''' </summary>
Public Class LicenceTests

    Private Const V5_SETTINGS As String = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\Default Settings"

    <Fact>
    Public Sub EmptyLicenceGivesNoCreditsOrFeatures()
        If RanInProgramProcess() Then Return
        StartProgram()
        For Each iSurveyID As Integer In [Enum].GetValues(GetType(Surveys.SurveyID))
            Assert.False(HasCreditsForSurveyID(iSurveyID, 1, False))
            Assert.Equal(0, NumberCreditsForSurveyID(iSurveyID))
            Assert.False(HasMDEForSurveyID(iSurveyID))
            Assert.False(HasUtilityIndexForSurveyID(iSurveyID))
            Assert.False(HasRCIForSurveyID(iSurveyID))
        Next
        ' Taking a credit that is not there changes nothing.
        DecrementCreditsForSurveyID(Surveys.SurveyID.SF36v2, 1)
        Assert.Equal(0, NumberCreditsForSurveyID(Surveys.SurveyID.SF36v2))
    End Sub

    <Fact>
    Public Sub ActivationIsRefusedAndStoresNoKey()
        If RanInProgramProcess() Then Return
        Dim sServer As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseServer.exe")
        Using oServer As Process = Process.Start(New ProcessStartInfo("mono", """" & sServer & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' The stand-in says where it listens once it does; when one is running already, this
                ' one stops at once and that one answers.
                oServer.StandardOutput.ReadLine()
                StartProgram()

                ' A malformed key is refused by the form itself and the form stays open.
                Dim fActivate As New frmLicenseActivate
                fActivate.Show()
                fActivate.txtLicenseKeyPart1.Text = "ABC"
                AcceptNextDialog()
                fActivate.cmdRegister.PerformClick()
                Assert.False(fActivate.IsDisposed)

                ' A well-formed key goes to the licence server, whose refusal closes the form.
                fActivate.txtLicenseKeyPart1.Text = "ABCDE"
                fActivate.txtLicenseKeyPart2.Text = "FGHIJ"
                fActivate.txtLicenseKeyPart3.Text = "KLMNO"
                fActivate.txtLicenseKeyPart4.Text = "PQRST"
                AcceptNextDialog()
                fActivate.cmdRegister.PerformClick()
                Assert.True(fActivate.IsDisposed)

                Dim rkSettings As RegistryKey = Registry.LocalMachine.OpenSubKey(V5_SETTINGS)
                Assert.True(rkSettings Is Nothing OrElse rkSettings.GetValue("Options") Is Nothing)
                Assert.Equal(0, NumberCreditsForSurveyID(Surveys.SurveyID.SF36v2))
            Finally
                If Not oServer.HasExited Then oServer.Kill()
            End Try
        End Using
    End Sub

End Class
