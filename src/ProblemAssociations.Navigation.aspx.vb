' Keeps the Problem associations form alive across page changes by holding its field values in
' Session, and routes the page's navigation buttons to other pages. Most handlers call
' SaveDirtyData before Response.Redirect so the values can be read back later. RestoreDirtyData
' reads them back into the controls and rebuilds the saved-criteria list for the selected module
' from the EasyAccess.biz component. ClearDirtyData removes the same eleven keys that
' RestoreDirtyData reads. Error suppression is switched on only when Session("Tracing") is
' "False"; otherwise exceptions surface.
Imports System.Web.UI.WebControls


Partial Public Class ProblemAssociations
    Inherits System.Web.UI.Page

    Public Sub RestoreDirtyData()
        ' With suppression on, any failure jumps to the label at the end and exits, so every
        ' control after the failing step keeps its current value.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' If the stored value is not in the list, FindByValue yields Nothing and IndexOf returns
        ' -1, which clears the selection instead of raising an error.
        If Not IsNothing(Session("ProblemAssociatedEAModule")) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(CType(Session("ProblemAssociatedEAModule"), String)))
        If Not IsNothing(Session("ProblemAssociatedEAModuleID")) Then EAModuleID.Text = CType(Session("ProblemAssociatedEAModuleID"), String)
        If Not IsNothing(Session("ProblemAssociatedItem")) Then AssociatedDescription.Text = CType(Session("ProblemAssociatedItem"), String)
        If Not IsNothing(Session("ProblemGlobalCriteria")) Then GlobalCriteria.Checked = CBool(Session("ProblemGlobalCriteria"))
        If Not IsNothing(Session("ProblemAssociatedType")) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(CType(Session("ProblemAssociatedType"), String)))
        If Not IsNothing(Session("ProblemAssociatedStatus")) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(CType(Session("ProblemAssociatedStatus"), String)))
        If Not IsNothing(Session("ProblemAssociatedDescription")) Then Description.Text = CType(Session("ProblemAssociatedDescription"), String)
        ' This runs after the associated description, so when both keys exist the primary
        ' description overwrites it in the same textbox.
        If Not IsNothing(Session("ProblemPrimaryDescription")) Then Description.Text = CType(Session("ProblemPrimaryDescription"), String)
        ' The module must be restored before the query below, because the criteria list is
        ' filtered by the selected module's text.
        If Not IsNothing(Session("ProblemEAModule")) Then EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(CType(Session("ProblemEAModule"), String)))
        Dim oRS As ADODB.Recordset = New ADODB.RecordsetClass
        ' With an empty module list SelectedItem is Nothing, which raises an error and leaves the
        ' remaining steps undone.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            Dim m_EA As Object
            m_EA = CreateObject("EasyAccess.biz")
            ' Fetches criteria shared as 'Global' or owned by the current login for this module,
            ' sorted by name. Single quotes are doubled before being embedded, so a login of ab'c
            ' becomes 'ab''c' in the filter.
            oRS = CType(m_EA.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            PreSavedCriteria.Items.Clear()
            ' A blank first entry means index 0 stands for no saved criteria selected.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is skipped on an empty recordset, where it would fail; EOF then ends the
            ' loop immediately.
            If Not oRS.EOF Then oRS.MoveFirst()
            Do While Not oRS.EOF
                ' Rows with a null name are skipped. Each added item shows the criteria name and
                ' carries its CriteriaID as the value.
                If Not IsDBNull(oRS.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(CType(oRS.Fields("Criteria").Value, String), CType(oRS.Fields("CriteriaID").Value, String)))
                End If
                oRS.MoveNext()
            Loop
            oRS.Close()
            m_EA = Nothing
        End If
        ' Restored after the list rebuild so the text and the list selection come from the same
        ' saved state.
        If Not IsNothing(Session("ProblemSearchCriteria")) Then SearchCriteria.Text = CType(Session("ProblemSearchCriteria"), String)
        ' The list may not have been rebuilt when no module is selected, so the count check guards
        ' against selecting in an empty list.
        If Not IsNothing(Session("ProblemPreSavedCriteria")) AndAlso PreSavedCriteria.Items.Count > 0 Then
            ' The entry whose text matches the stored name is selected, keeping its ID as value.
            PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(CType(Session("ProblemPreSavedCriteria"), String)))
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes exactly the keys RestoreDirtyData reads, so a later restore leaves the controls at
    ''' their defaults.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("ProblemAssociatedEAModule")
        Session.Remove("ProblemAssociatedEAModuleID")
        Session.Remove("ProblemAssociatedItem")
        Session.Remove("ProblemAssociatedType")
        Session.Remove("ProblemAssociatedStatus")
        Session.Remove("ProblemAssociatedDescription")
        Session.Remove("ProblemEAModule")
        Session.Remove("ProblemSearchCriteria")
        Session.Remove("ProblemPreSavedCriteria")
        Session.Remove("ProblemPrimaryDescription")
        Session.Remove("ProblemGlobalCriteria")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each navigation handler saves first and redirects second. Reversing the order would leave
    ''' the page before the form values reach Session.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Change.aspx")
ErrorHandler:
    End Sub

    Private Sub ImpactedAreasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreasButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemImpactedAreas.aspx")
ErrorHandler:
    End Sub
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")
ErrorHandler:
    End Sub

    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")
ErrorHandler:
    End Sub

    Private Sub WorkLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkLog.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemWorklog.aspx")
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemFinance.aspx")
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Besides saving, sets the OpenProblemRedirect flag and drops the stored problem grid page
    ''' before opening the problem search.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyChangeRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("ProblemSearchDatagridPage")
        Response.Redirect("ProblemSearch.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets the MyOpenIncidents flag and drops the stored grid page before opening Search.aspx.
    ''' </summary>
    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyPendingApprovals.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Session.Remove("MyOpenIncidents")
        Session.Add("MyOpenIncidents", "True")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clears the form state instead of saving it, so the problem fields entered here are not
    ''' restored later. The StartNewChange flag is set for Change.aspx.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ClearDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
ErrorHandler:
    End Sub

    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Problem.aspx")
ErrorHandler:
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProblemResolution.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Neither saves nor clears the form state; only the StartNewProblem flag is set before
    ''' Problem.aspx opens.
    ''' </summary>
    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewProblemRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' There is no On Error here, so a failure in SaveDirtyData propagates regardless of the
    ''' tracing setting.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Leaves without saving, so edits made since the last save are not stored in Session.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
