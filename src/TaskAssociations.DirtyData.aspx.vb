Partial Public Class TaskAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Tooltips are set only when Language is exactly "English". For any other language, this
    ''' method leaves them unchanged.
    ''' </summary>
    Sub LoadTooltips()

        If Session("Language") = "English" Then 's 00303

            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."    'S 00172
            MainConsole.ToolTip = "Click here to go to the Main Console page."                                   'S 00336
            Search.ToolTip = "Click here to Search for Tasks"                                                     'S 00551
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"                               'S 00552
            ClearAssociation.ToolTip = "Click here to clear the page"                                            'S 00448
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"                           'S 00524
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"                     'S 00177
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association" 'S 00178

            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."              'S 00518
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"                   'S 00519
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"   'S 00177
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria" 'S 00178

            ' The grid tooltip names the task held in session CurrentTask.
            DataGrid1.ToolTip = "List of Associations for Task " & Session("CurrentTask") & ". "                 'S 00561
            Datagrid2.ToolTip = "List of available items to be Associated with the Task"                         'S 00562

            AssociationTypeLabel.ToolTip = "Please select the type of Association"                                'S 00563
            StatusLabel.ToolTip = "Please select the Status of the Association"                                  'S 00457
            ' This second assignment to Search.ToolTip replaces the earlier one, so this text is
            ' what the button shows.
            Search.ToolTip = "Click here to Search for items to Associate with this Task"                        'S 00564
            Description.ToolTip = "Please enter a description of the Association"                                'S 00546
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"                   'S 00565

            ' The criteria text is later used as a where-clause condition, which is why the hint
            ' asks for SQL syntax.
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."   'S 00566

        End If 'S 00303

    End Sub

    ''' <summary>
    ''' Copies the current form values into Task-prefixed session keys so they survive a redirect.
    ''' RestoreDirtyData reads the same keys back and ClearDirtyData removes them, so a key renamed
    ''' in one place must be renamed in all three.
    ''' </summary>
    Sub SaveDirtyData()

        ' On any error the trap jumps to the empty label at the end, so the remaining values are
        ' silently not saved.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ' List selections are saved by their Text, but RestoreDirtyData looks them up with
        ' FindByValue. They restore only when an item's text and value are the same.
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("TaskAssociatedEAModule")
            Session.Add("TaskAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("TaskAssociatedEAModuleID")
            Session.Add("TaskAssociatedEAModuleID", EAModuleID.Text)
        End If

        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("TaskAssociatedItem")
            Session.Add("TaskAssociatedItem", AssociatedDescription.Text)
        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("TaskAssociatedType")
            Session.Add("TaskAssociatedType", AssociationType.SelectedItem.Text)
        End If

        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("TaskAssociatedStatus")
            Session.Add("TaskAssociatedStatus", Status.SelectedItem.Text)
        End If

        If Not IsNothing(Description.Text) Then
            Session.Remove("TaskAssociatedDescription")
            Session.Add("TaskAssociatedDescription", Description.Text)
        End If

        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("TaskPrimaryDescription")
            Session.Add("TaskPrimaryDescription", PrimaryDescription.Text)
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("TaskEAModule")
            Session.Add("TaskEAModule", EAModule.SelectedItem.Text)
        End If

        ' BindData reads this key to test whether the criteria begin with "1=2", which suppresses
        ' the "no associations" message.
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("TaskAssociationSearchCriteria")
            Session.Add("TaskAssociationSearchCriteria", SearchCriteria.Text)
        End If

        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("TaskPreSavedCriteria")
            Session.Add("TaskPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        ' The checkbox state is stored as a Boolean, and RestoreDirtyData assigns it straight back
        ' to Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("TaskGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("TaskGlobalCriteria", True)
            Else
                Session.Add("TaskGlobalCriteria", False)
            End If
        End If

' The label is reached both after normal completion and after a trapped error. Nothing is done in
' either case.
Err_Renamed:

    End Sub

    ''' <summary>
    ''' Refills the form from the keys SaveDirtyData wrote. It also rebuilds the pre-saved criteria
    ''' list for the selected module before selecting the saved entry in it.
    ''' </summary>
    Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Not IsNothing(Session("TaskAssociatedEAModule")) Then
            ' If no item's value matches, FindByValue gives Nothing and IndexOf returns -1, which
            ' leaves the list with no selection.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("TaskAssociatedEAModule")))
        End If

        If Not IsNothing(Session("TaskAssociatedEAModuleID")) Then
            EAModuleID.Text = Session("TaskAssociatedEAModuleID")
        End If

        If Not IsNothing(Session("TaskAssociatedItem")) Then
            AssociatedDescription.Text = Session("TaskAssociatedItem")
        End If

        If Not IsNothing(Session("TaskGlobalCriteria")) Then
            GlobalCriteria.Checked = Session("TaskGlobalCriteria")
        End If

        If Not IsNothing(Session("TaskAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("TaskAssociatedType")))
        End If

        If Not IsNothing(Session("TaskAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("TaskAssociatedStatus")))
        End If

        If Not IsNothing(Session("TaskAssociatedDescription")) Then
            Description.Text = Session("TaskAssociatedDescription")
        End If

        If Not IsNothing(Session("TaskPrimaryDescription")) Then
            PrimaryDescription.Text = Session("TaskPrimaryDescription")
        End If

        If Not IsNothing(Session("TaskEAModule")) Then
            ' EAModule must be restored before the criteria query below, because that query
            ' filters on the selected module.
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("TaskEAModule")))
        End If

        ' Pre-saved search criteria

        Dim objTemp As Object
        Dim objEA As New ADODB.Recordset

        ' Criteria are loaded only when a module with non-blank text is selected.
        ' EAModule.SelectedItem must not be Nothing here.
        If Trim(EAModule.SelectedItem.Text) <> "" Then

            objTemp = CreateObject("EasyAccess.biz") ' S00575

            ' First - Pre-Saved Search Criteria
            objEA = objTemp.EAGet("SearchCriteria", _
                                  "Criteria, CriteriaID", _
                                  "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                                  999, _
                                  "Criteria Asc", _
                                  Session("LoginType"), _
                                  Session("LoginID"), _
                                  Session.SessionID)

            ' The list is rebuilt from scratch each time. Its first entry is a blank so the user
            ' can choose no saved criteria.
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")

            ' MoveFirst is called only when rows exist, because ADO raises an error for MoveFirst
            ' on an empty recordset.
            If Not objEA.EOF Then objEA.MoveFirst()

            While Not objEA.EOF
                ' Rows with a null Criteria are skipped. Each item shows the criteria text and
                ' carries the CriteriaID as its value.
                If Not IsDBNull(objEA.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(objEA.Fields("Criteria").Value, objEA.Fields("CriteriaID").Value))
                End If
                objEA.MoveNext()
            End While

            objEA.Close()

            objTemp = Nothing
        End If

        ' Second - Current Criteria

        If Not IsNothing(Session("TaskAssociationSearchCriteria")) Then
            ' The current criteria text is restored independently of the saved list.
            SearchCriteria.Text = Session("TaskAssociationSearchCriteria")
        End If

        If Not IsNothing(Session("TaskPreSavedCriteria")) Then

            If PreSavedCriteria.Items.Count > 0 Then
                ' The saved criteria are matched by Text here, unlike the other lists. If none
                ' matches, the index becomes -1 and nothing is selected.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("TaskPreSavedCriteria")))
            End If

        End If

Err_Renamed:

    End Sub

    ''' <summary>
    ''' Removes each of the eleven keys SaveDirtyData writes, so the next RestoreDirtyData leaves
    ''' the form untouched.
    ''' </summary>
    Sub ClearDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Session.Remove("TaskAssociatedEAModule")
        Session.Remove("TaskAssociatedEAModuleID")
        Session.Remove("TaskAssociatedItem")
        Session.Remove("TaskAssociatedType")
        Session.Remove("TaskAssociatedStatus")
        Session.Remove("TaskAssociatedDescription")
        Session.Remove("TaskEAModule")
        Session.Remove("TaskAssociationSearchCriteria")
        Session.Remove("TaskPreSavedCriteria")
        Session.Remove("TaskPrimaryDescription")
        Session.Remove("TaskGlobalCriteria")

Err_Renamed:

    End Sub

    ''' <summary>
    ''' Each navigation handler saves the form before redirecting, because Response.Redirect ends
    ''' the request. RestoreDirtyData can then rebuild the form when the user returns.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

Err_Renamed:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("TaskSearch.aspx")

Err_Renamed:

    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")

Err_Renamed:

    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("Task.aspx")

Err_Renamed:

    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("TaskChange.aspx")

Err_Renamed:

    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("TaskWorkLog.aspx")

Err_Renamed:

    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("TaskAttachments.aspx")

Err_Renamed:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()
        Response.Redirect("TaskAudit.aspx")

Err_Renamed:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ' User clicks on Open Task link

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ' The form is saved before the flags are set and the request ends.
        SaveDirtyData()

        ' Tell target page to divert to last selected row on datagrid

        Session.Remove("OpenTaskRedirect")
        Session.Add("OpenTaskRedirect", "True")

        ' Tell target page start from beginning of datagrid page

        Session.Remove("TaskSearchDatagridPage")

        Response.Redirect("TaskSearch.aspx") 'S00057

Err_Renamed:

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        ' User clicks on Open Change link

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        ' Tell target page to divert to last selected row on datagrid

        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")

        Response.Redirect("ChangeSearch.aspx") 'S00057

Err_Renamed:

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        ' User clicks on New Task Request Button

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ' This handler and the new-change handler set a start flag and redirect without saving the
        ' form first.
        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")

        Response.Redirect("Task.aspx") 'S00057

Err_Renamed:

    End Sub

    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewChangeRequest.Click

        ' User clicks on New Change Request Button

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")

        Response.Redirect("Change.aspx") 'S00057

Err_Renamed:

    End Sub

    ''' <summary>
    ''' The help link has no error trap and does not save the form before leaving.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx") ' S00061

    End Sub

End Class
