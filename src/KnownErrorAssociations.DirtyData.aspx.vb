Imports System.Web.UI.WebControls

Partial Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    Sub LoadTooltips()

        If Session("Language") = "English" Then

            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for KnownErrors"
            Audit.ToolTip = "Click here to view Audit History"
            SearchButton.ToolTip = "Current Page - Search Known Errors"
            Resolution.ToolTip = "Click here to create and update Known Errors"
            WorkLog.ToolTip = "Click here to create and update Worklogs for this Known Error"
            Associations.ToolTip = "Click here to view and update Associations"
            Attachments.ToolTip = "Click here to view and update Attachments"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            DataGrid1.ToolTip = "List of Associations for KnownError " & Session("CurrentKnownError") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the KnownError"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            Search.ToolTip = "Click here to Search for items to Associate with this KnownError"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."


        End If

    End Sub

    Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Skip
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("KnownErrorAssociatedEAModule")
            Session.Add("KnownErrorAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("KnownErrorAssociatedEAModuleID")
            Session.Add("KnownErrorAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("KnownErrorAssociatedItem")
            Session.Add("KnownErrorAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("KnownErrorAssociatedType")
            Session.Add("KnownErrorAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("KnownErrorAssociatedStatus")
            Session.Add("KnownErrorAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("KnownErrorAssociatedDescription")
            Session.Add("KnownErrorAssociatedDescription", Description.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("KnownErrorPrimaryDescription")
            Session.Add("KnownErrorPrimaryDescription", PrimaryDescription.Text)
        End If
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("KnownErrorEAModule")
            Session.Add("KnownErrorEAModule", EAModule.SelectedItem.Text)
        End If
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("KnownErrorSearchCriteria")
            Session.Add("KnownErrorSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("KnownErrorPreSavedCriteria")
            Session.Add("KnownErrorPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("KnownErrorGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("KnownErrorGlobalCriteria", True)
            Else
                Session.Add("KnownErrorGlobalCriteria", False)
            End If

        End If

Skip:   'Do nothing, just get out of the procedure
    End Sub

    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Skip
        If Not IsNothing(Session("KnownErrorAssociatedEAModule")) Then
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("KnownErrorAssociatedEAModule")))
        End If
        If Not IsNothing(Session("KnownErrorAssociatedEAModuleID")) Then
            EAModuleID.Text = Session("KnownErrorAssociatedEAModuleID")
        End If
        If Not IsNothing(Session("KnownErrorAssociatedItem")) Then
            AssociatedDescription.Text = Session("KnownErrorAssociatedItem")
        End If
        If Not IsNothing(Session("KnownErrorGlobalCriteria")) Then
            GlobalCriteria.Checked = Session("KnownErrorGlobalCriteria")
        End If
        If Not IsNothing(Session("KnownErrorAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("KnownErrorAssociatedType")))
        End If
        If Not IsNothing(Session("KnownErrorAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("KnownErrorAssociatedStatus")))
        End If
        If Not IsNothing(Session("KnownErrorAssociatedDescription")) Then
            Description.Text = Session("KnownErrorAssociatedDescription")
        End If
        If Not IsNothing(Session("KnownErrorPrimaryDescription")) Then
            PrimaryDescription.Text = Session("KnownErrorPrimaryDescription")
        End If
        If Not IsNothing(Session("KnownErrorEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("KnownErrorEAModule")))
        End If

        'Populate PreSavedCriteria for this EAModule and Login
        Dim bizObject As Object 'Our component for accessing DB
        Dim j As New ADODB.Recordset    'Our recordset
        If Not Trim(EAModule.SelectedItem.Text) = "" Then   'If they have an EAModule to search by
            bizObject = CreateObject("EasyAccess.biz")  'Create our component
            j = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) 'Call the Component
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            If Not j.EOF Then j.MoveFirst()
            Do While Not j.EOF 'While there are records
                If Not IsDBNull(j("Criteria").Value) Then PreSavedCriteria.Items.Add(New ListItem(j("Criteria").Value, j("CriteriaID").Value)) 'Add to the dropdown
                j.MoveNext()
            Loop
            j.Close()
            bizObject = Nothing
        End If

        If Not IsNothing(Session("KnownErrorSearchCriteria")) Then
            SearchCriteria.Text = Session("KnownErrorSearchCriteria")
        End If
        If Not IsNothing(Session("KnownErrorPreSavedCriteria")) Then
            If PreSavedCriteria.Items.Count > 0 Then
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("KnownErrorPreSavedCriteria")))
            End If
        End If

Skip:   'Do nothing, just get out of the procedure
    End Sub

    Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Skip
        Session.Remove("KnownErrorAssociatedEAModule")
        Session.Remove("KnownErrorAssociatedEAModuleID")
        Session.Remove("KnownErrorAssociatedItem")
        Session.Remove("KnownErrorAssociatedType")
        Session.Remove("KnownErrorAssociatedStatus")
        Session.Remove("KnownErrorAssociatedDescription")
        Session.Remove("KnownErrorEAModule")
        Session.Remove("KnownErrorSearchCriteria")
        Session.Remove("KnownErrorPreSavedCriteria")
        Session.Remove("KnownErrorPrimaryDescription")
        Session.Remove("KnownErrorGlobalCriteria")
Skip:   'Do nothing, just get out of the procedure
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorSearch.aspx")
Skip:   'Do nothing, just get out of the procedure
    End Sub


    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("Change.aspx")
Skip:
    End Sub

    Private Sub ImpactedAreasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorImpactedAreas.aspx")
Skip:
    End Sub

    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("ChangeTasks.aspx")
Skip:
    End Sub

    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("ChangeApprovals.aspx")
Skip:
    End Sub

    Private Sub WorkLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkLog.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorWorklog.aspx")
Skip:   'Do nothing, just get out of the procedure
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorFinance.aspx")
Skip:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorAttachments.aspx")
Skip:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorAudit.aspx")
Skip:
    End Sub

    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")
        Response.Redirect("KnownErrorSearch.aspx")
Skip:   'Do nothing, just get out of the procedure
    End Sub

    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyPendingApprovals.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Session.Remove("MyOpenIncidents")
        Session.Add("MyOpenIncidents", "True")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
Skip:
    End Sub

    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        ClearDirtyData() 'We are going to start a new item, so we clear any DirtyData, we will save incoming data after we populate this page, when they leave the page
        'If they ask for a Change WITHOUT doing an Incident first, then we need to make sure there is nothing in the dirty session variables
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
Skip:
    End Sub

    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("Problem.aspx")
Skip:
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownErrorResolution.aspx")
Skip:   'Do nothing, just get out of the procedure
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("IncidentConsole.aspx")
Skip:
    End Sub

    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Skip
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
Skip:
    End Sub

    Private Sub KnownErrorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownErrorButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("KnownError.aspx")
Skip:
    End Sub

    Private Sub MyKnownErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyKnownErrors.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        SaveDirtyData() 'Save in case the user has any
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")
Skip:
    End Sub

    Private Sub NewKnownError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewKnownError.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip
        'DO NOT SAVE DIRTY DATA IN THIS CASE
        'If they ask for a KnownError WITHOUT doing an Incident first, then we need to make sure there is nothing in the dirty session variables
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
Skip:   'Do nothing, just get out of the procedure
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData() 'Save in case the user has any
        Response.Redirect("ChangePassword.aspx")    'Go to Change Password
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")   'Go to the HelpConsole
    End Sub

End Class
