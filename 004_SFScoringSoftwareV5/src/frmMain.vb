' Lists recent projects in a tree view and lets the user create, open, manage, report on, survey
' or delete them. The tree is read by depth through NodeLevel: the root is level 1, each project
' is level 2, and a project node holds child nodes keyed "path" and "rec". Every action reads the
' file path from the selected project's "path" child and calls LoadProject, then checks the shared
' oCurrentProject for Nothing to detect failure. The tree is rebuilt on activation, sort change,
' Refresh and after a delete. Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text

Public Class frmMain
    Dim cxMenu As ContextMenu
    Private sSortMethod As String = "Project Name"

    ''' <summary>
    ''' Activated fires each time the form regains focus, so the tree is rebuilt whenever the user
    ''' returns from another form and shows any project changes made there.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.WindowState = FormWindowState.Maximized
        LoadRecentProjectsTreeview()
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the help index from the file named by sHelpPath.
                Help.ShowHelpIndex(Me, sHelpPath)
        End Select
    End Sub

    Private Sub frmProjectList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title shows only the major and minor assembly version, so version 5.2.x.x displays
        ' as "5.2".
        TitleLabel.Text = "DraleTra Health Outcomes™ Scoring Software " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

        ' With no sort chosen yet, selecting index 0 raises cboSort_SelectedIndexChanged, which
        ' performs the first tree load.
        If cboSort.SelectedIndex = -1 Then

            cboSort.SelectedIndex = 0

        End If
    End Sub
    Private Sub lnkNewProject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkNewProject.LinkClicked
        Dim fNewProject As New frmNewProject

        ' Clearing the current project and its status-bar name keeps the new-project form from
        ' inheriting a previously opened project.
        oCurrentProject = Nothing
        frmMDIMain.tsProjectName.Text = ""
        With fNewProject
            .MdiParent = frmMDIMain
            .Show()
            .WindowState = FormWindowState.Maximized
            .TopMost = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' The record count is fetched only when a project node expands, so the project file is read
    ''' only for nodes the user actually opens; the count is written into the sibling "rec" child.
    ''' </summary>
    Private Sub tvRecentProjects_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvRecentProjects.BeforeExpand
        Dim exError As Exception
        If NodeLevel(e.Node) = 2 Then
            Try
                e.Node.Nodes("rec").Text = "Record Count:" & GetSurveyCount(e.Node.Nodes("path").Text).ToString
            Catch exError
                ' The message includes the stack trace, and the node still expands after the
                ' error.
                MsgBox("An error has occurred while loading the projects list.  The error is as follows:" & vbCrLf & exError.Message & vbCrLf & exError.StackTrace, MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub
    Private Sub tvRecentProjects_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvRecentProjects.DoubleClick
        ' Selected node will open the project
        OpenSelectedProject(False, False)

    End Sub

    Private Sub lnkOpenProject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpenProject.LinkClicked
        If tvRecentProjects.SelectedNode Is Nothing Then
            MessageBox.Show("Please select a project by selecting it in the project list.", "Open Project")
        Else
            ' DefaultToDialog is False, so a selected root node opens nothing.
            OpenSelectedProject(False, True)
        End If
    End Sub
    Private Sub tvRecentProjects_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvRecentProjects.KeyDown
        Select e.KeyCode
            Case Keys.Space
                ' Expand Node
                Try
                    If tvRecentProjects.SelectedNode.IsExpanded = True Then
                        tvRecentProjects.SelectedNode.Collapse()
                    Else
                        tvRecentProjects.SelectedNode.Expand()
                    End If
                Catch ex As Exception
                    ' If the thing cannot be expanded, we don't do anything.
                End Try
            Case Keys.Enter, Keys.Return
                OpenSelectedProject(False, False)
            Case Else
                ' Do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Only a level-2 node is opened. If opening by path throws, the user is told and shown the
    ''' file dialog to locate the project. DefaultToDialog decides whether a non-project selection
    ''' also opens the dialog.
    ''' </summary>
    Private Sub OpenSelectedProject(ByVal DefaultToDialog As Boolean, ByVal AddToRecentProjects As Boolean)
        ' Opens the project that is selected in the treeview
        ' The treeview level must be at 2 for the selected item to be a project
        Dim bOpenProject As Boolean
        Dim iNodeLevel As Integer
        Dim selectednode As TreeNode = New TreeNode
        ' By default any project we're opening
        ' is considered not already open.
        Dim sPath As String = String.Empty

        bOpenProject = False
        selectednode = tvRecentProjects.SelectedNode
        iNodeLevel = NodeLevel(selectednode)

        ' NodeLevel returns 0 for Nothing, so a missing selection also fails the level check even
        ' though And evaluates both sides.
        If Not selectednode Is Nothing And iNodeLevel = 2 Then
            sPath = tvRecentProjects.SelectedNode.Nodes("path").Text
            bOpenProject = True
        End If

        If bOpenProject Then
            Try
                OpenProjectByPath(sPath)
            Catch ex As Exception
                MsgBox("Unable to Open the Project. The error report was: """ & ex.Message & """" & "Please select the Project file.", MsgBoxStyle.Exclamation, "File Not Found")
                OpenProjectDialog(OpenFileDialog1)
            End Try

        Else
            If DefaultToDialog Then
                OpenProjectDialog(OpenFileDialog1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts the node and each ancestor up to the root: the root gives 1, a project 2, a project's
    ''' "path" child 3, and Nothing 0.
    ''' </summary>
    Function NodeLevel(ByVal node As TreeNode) As Integer
        Dim n As Integer = 0
        While Not node Is Nothing
            node = node.Parent
            n += 1
        End While
        Return n
    End Function
    Private Sub tvRecentProjects_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvRecentProjects.MouseUp
        Dim itm As New MenuItem
        Dim mnuContext As New ContextMenu
        ' Show different menus depending on which type of node is clicked. 
        ' List of Projects - Refresh  
        ' Project - Manage Project, View Reports, Take Survey, Delete Project
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim trClickedNode As TreeNode = tvRecentProjects.GetNodeAt(e.X, e.Y)

            If trClickedNode Is Nothing Then
                Exit Sub
            Else
                ' Selecting the right-clicked node matters because every menu handler reads
                ' tvRecentProjects.SelectedNode, not the click position.
                tvRecentProjects.SelectedNode = trClickedNode
            End If
            ' Level 1 (the list root) offers Refresh, level 2 (a project) offers Manage, View
            ' Reports, Take Survey and Delete, and deeper nodes get no menu.
            Select Case NodeLevel(trClickedNode)
                Case 1
                    mnuContext.MenuItems.Clear()
                    mnuContext.MenuItems.Add("Refresh", New EventHandler(AddressOf RefreshProjectList_Clicked))
                    mnuContext.Show(Me.tvRecentProjects, New Point(e.X, e.Y))
                Case 2

                    mnuContext.MenuItems.Clear()
                    mnuContext.MenuItems.Add("Manage Project", New EventHandler(AddressOf OpenProject_Clicked))
                    mnuContext.MenuItems.Add("View Reports", New EventHandler(AddressOf ViewReports_Clicked))
                    mnuContext.MenuItems.Add("Take Survey", New EventHandler(AddressOf TakeSurvey_Clicked))
                    mnuContext.MenuItems.Add("Delete Project", New EventHandler(AddressOf DeleteProject_Clicked))
                    mnuContext.Show(Me.tvRecentProjects, New Point(e.X, e.Y))

            End Select

        End If

    End Sub
    ''' <summary>
    ''' LoadProject leaves oCurrentProject as Nothing on failure. Any open frmProjectMain is closed
    ''' first so the main project form is reopened for the newly loaded project.
    ''' </summary>
    Private Sub OpenProject_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadProject(tvRecentProjects.SelectedNode.Nodes("path").Text)
        If oCurrentProject Is Nothing Then
            Exit Sub
        End If
        CloseForm("frmProjectMain")
        ShowProjectMainForm()

    End Sub

    Private Sub RefreshProjectList_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadRecentProjectsTreeview()
    End Sub
    ''' <summary>
    ''' Loads the project named by the selected node's "path" child and reports a failure with that
    ''' path before any report is generated.
    ''' </summary>
    Private Sub ViewReports_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Load the project and run the report
        LoadProject(tvRecentProjects.SelectedNode.Nodes("path").Text)
        If oCurrentProject Is Nothing Then
            MsgBox("The system encountered an error trying to open the Project Database:" & tvRecentProjects.SelectedNode.Nodes("path").Text)
            Exit Sub
        End If
        GenerateMDEDQEReport()

    End Sub
    ''' <summary>
    ''' The project file is deleted permanently after an OK/Cancel confirmation, and the list is
    ''' then rebuilt.
    ''' </summary>
    Private Sub DeleteProject_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Delete the file a location specified in the Item and Refresh the list. 
        Dim sPath As String = String.Empty
        sPath = tvRecentProjects.SelectedNode.Nodes("path").Text
        Try
            If MsgBox("Are you sure you want to delete the project? All data that has been entered will be permanently deleted.", MsgBoxStyle.OkCancel, "Delete Project") = MsgBoxResult.Ok Then
                ' The file skips the Recycle Bin, and if the user cancels the error dialog,
                ' an exception is thrown.
                My.Computer.FileSystem.DeleteFile(sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.ThrowException)
                ' The recent-projects entry is removed only after the file delete succeeds,
                ' because a failed or cancelled delete throws and skips to the Catch.
                RemoveProjectFromXML(sPath)
                tsStatusLabel.Text = "Deleted Project:" & sPath
                LoadRecentProjectsTreeview()
            End If
        Catch ex As Exception
            MsgBox("The system was unable to delete the Project file. Please ensure that you have the proper permissions to delete the file and that the file is not open", MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Opening the survey form requires credits for the project's survey, plus a separate product
    ''' credit when the project uses medical expenditure.
    ''' </summary>
    Private Sub TakeSurvey_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Load the Project and then run the Survey Form.
        LoadProject(tvRecentProjects.SelectedNode.Nodes("path").Text)
        If oCurrentProject Is Nothing Then
            MsgBox("The system encountered an error trying to open the Project Database:" & tvRecentProjects.SelectedNode.Nodes(2).Text)
            Exit Sub
        End If
        Dim bHasCredit As Boolean = False
        Dim bHasOnlineCredit As Boolean = False

        ' A ScoringMethodID above 0 sets the online flag passed to the credit check.
        If (oCurrentProject.ScoringMethodID > 0) Then
            bHasOnlineCredit = True
        End If

        ' Asks for 1 credit for the project's survey.
        bHasCredit = HasCreditsForSurveyID(oCurrentProject.SurveyID, 1, bHasOnlineCredit)

        ' If MedEx is enabled, one credit for a survey is not enough, you need to purchase the medical expenditure product
        ' ensure that the customer has a license before running the form

        If bHasCredit And oCurrentProject.MedicalExpenditureFlag Then
            ' When the survey check passed and the medical expenditure flag is set, the result is
            ' replaced by a check for 1 credit of product 7, so both must succeed.
            bHasCredit = HasCreditsForProductID(7, 1, False)
        End If

        If bHasCredit Then
            ' The survey form is shown modally, so this form waits until it closes.
            frmSurveyForm.ShowDialog()
        Else
            MessageBox.Show("This feature requires credits for this survey.", "Credits Required")
        End If
    End Sub

    Private Sub cboSort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSort.SelectedIndexChanged

        ' Each sort change rebuilds the whole tree.
        LoadRecentProjectsTreeview()


    End Sub

    Private Sub lblBrowseProject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblBrowseProject.LinkClicked
        ' Lets the user open a project file not listed in the tree.
        OpenProjectDialog(OpenFileDialog1)

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        ' Rebuilds the tree the same way as the context menu's Refresh item.
        LoadRecentProjectsTreeview()

    End Sub

End Class
