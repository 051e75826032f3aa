''' <summary>
''' Acts as the main MDI window. At load it reads settings and reference data, reads or creates the
''' recent-projects file, and shows Project Home. Its menu items then open child forms maximized
''' inside it, modal dialogs owned by it, or the help index. New Project clears the current project
''' before its form appears. F1 and the Help menu both open the same help index.
''' </summary>
Public Class frmMDIMain

    ''' <summary>
    ''' Loads the program's settings and data once, in the order the forms rely on, then shows
    ''' Project Home. The project tree is filled into modMain.frmMain, so Home is opened through
    ''' ShowMainForm.
    ''' </summary>
    Private Sub frmMDIMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All reference data is loaded before ShowMainForm, so Project Home and every form opened
        ' later can use it.
        LoadAppDefaults()
        LoadSurveys()
        LoadBenchmarks()
        LoadSFNorms()
        LoadProductInfo()

        xmlRecentProjectsDoc = LoadXMLFile(sRecentProjectsDoc)
        ' When LoadXMLFile yields Nothing because the file could not be loaded, a new
        ' recent-projects file is created.
        If xmlRecentProjectsDoc Is Nothing Then
            CreateRecentProjectsXMLFile()
        End If

        ShowMainForm()
    End Sub

    Private Sub frmMDIMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Help.ShowHelpIndex(Me, sHelpPath)
        End Select
    End Sub

    Private Sub mnuHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHome.Click
        ShowMainForm()
    End Sub

    Private Sub mnuNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewProject.Click
        Dim fNewProject As New frmNewProject

        ' No project stays current while a new one is being set up, and the status bar drops the
        ' old project's name.
        oCurrentProject = Nothing
        tsProjectName.Text = ""
        With fNewProject
            .MdiParent = Me
            .Show()
            .WindowState = FormWindowState.Maximized
            ' TopMost keeps the new-project form above other windows. The NBS calculator below
            ' does not set it.
            .TopMost = True
            .Focus()
        End With
    End Sub

    Private Sub mnuOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenProject.Click
        OpenProjectDialog(OpenFileDialog1)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuNBSCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNBSCalculator.Click
        Dim fNBSCalculator As New frmNBSCalculator

        With fNBSCalculator
            .MdiParent = Me
            .Show()
            .WindowState = FormWindowState.Maximized
            .Focus()
        End With
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim fAppOptions As New frmAppOptions
        fAppOptions.ShowDialog(Me)
    End Sub

    Private Sub mnuLicenseInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLicenseInformation.Click
        ' The license form is shown through its default instance, while the options and activation
        ' forms are created with New.
        frmLicenseInformation.ShowDialog(Me)
    End Sub

    Private Sub mnuActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActivate.Click
        Dim fLicenseActivate As New frmLicenseActivate
        fLicenseActivate.ShowDialog(Me)
    End Sub

    Private Sub mnuPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPurchase.Click
        PurchaseModules()
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Help.ShowHelpIndex(Me, sHelpPath)
    End Sub

End Class
