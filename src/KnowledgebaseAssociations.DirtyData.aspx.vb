' Handles three jobs for the knowledgebase associations page: deleting saved search criteria,
' setting English tooltips, and carrying unsaved field values across navigation. Deleting a
' criterion takes two clicks. DeletePreSavedCriteria_Click checks the selections and turns itself
' into a confirmation prompt; DeleteCriteriaYes_Click then deletes through the EasyAccess.biz COM
' object and rebuilds the PreSavedCriteria list, while DeleteCriteriaNo_Click resets the buttons.
' SaveDirtyData copies control values into Session keys prefixed "KnowledgeBase", RestoreDirtyData
' writes them back, and ClearDirtyData removes them; each navigation handler except the console
' and help links calls SaveDirtyData before redirecting. User-facing text is looked up in
' Application state under the session language followed by the English phrase.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color

Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Both drop-downs must have a non-blank selection; otherwise a message is emitted and nothing
    ''' changes. On success this button becomes the confirmation question, and the delete itself
    ''' only happens in DeleteCriteriaYes_Click.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' ErrorMessage.Text receives a VBScript block, so the message shows as a MsgBox in the
            ' browser on the next render, titled from Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The delete button stays disabled until Yes or No is clicked; both of those handlers
        ' restore its label and re-enable it.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
    End Sub

    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        ' When Session("Tracing") is anything but "False", no handler is installed and errors
        ' raise normally; otherwise they jump to the empty Err_Handler and the buttons stay in
        ' their confirm state.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim Message As String
        Dim CriteriaID As Long
        Dim SessionID As String
        Dim bizObject As Object
        Dim rs As New ADODB.Recordset
        ' A blank or missing selection at confirm time resets the buttons just as
        ' DeleteCriteriaNo_Click does, and nothing is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        Else
            ' The item value holds the CriteriaID stored when the list was filled below; it is
            ' converted to Long here and back to text for the delete filter.
            CriteriaID = PreSavedCriteria.SelectedItem.Value
            SessionID = Session("LoginID")
            bizObject = CreateObject("EasyAccess.biz")
            ' The delete matches the selected CriteriaID among the Global entries and this user's
            ' own for the module. Single quotes are doubled so the text stays inside the quoted
            ' SQL literals.
            Message = bizObject.EADelete("SearchCriteria", "CriteriaID = " & CStr(CriteriaID) & " And (AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            'Save the CriteriaID with the selected item so we can delete the right one
            bizObject = CreateObject("EasyAccess.biz")
            ' Reloads with the same owner and module filter the delete used, sorted by Criteria,
            ' so the removed entry no longer appears. The arguments after the sort pass the login
            ' type, login ID and ASP.NET session ID on to the business object.
            rs = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' A single-space entry goes first, so the list opens with no criterion chosen. The
            ' Trim checks treat it as nothing selected: " " trims to "", so the message is shown.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is only called when the recordset has rows, so an empty result leaves the
            ' list holding just the blank entry.
            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF
                ' Rows with a null Criteria are skipped. Each added item shows the Criteria text
                ' and keeps CriteriaID as its value, which DeleteCriteriaYes_Click reads back as
                ' the ID to delete.
                If Not IsDBNull(rs.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
            ' Returns to the normal state: the delete button is relabelled and enabled, and Yes
            ' and No are disabled.
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
        End If
        Exit Sub
' Reached only through On Error. It holds no code, so a failed delete or reload ends the click
' without a message.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation without touching the data, leaving the same button state the Yes
    ''' handler leaves after a delete.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub

    ''' <summary>
    ''' Sets hover text only when Session("Language") is "English"; for any other language the
    ''' tooltips stay as they were.
    ''' </summary>
    Public Sub LoadTooltips()
        If Session("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for KnowledgeBases"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            ' The tooltip embeds Session("CurrentKnowledgeBase") as it is when this runs.
            DataGrid1.ToolTip = "List of Associations for KnowledgeBase " & Session("CurrentKnowledgeBase") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the KnowledgeBase"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            ' Search.ToolTip was already set above; this later assignment is the one that stays.
            Search.ToolTip = "Click here to Search for items to Associate with this KnowledgeBase"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If
    End Sub

    ''' <summary>
    ''' Stores each control's current value in Session so RestoreDirtyData can put it back later.
    ''' Each key is removed and then added, so the latest value replaces any earlier one. A
    ''' drop-down with nothing selected leaves its previous key untouched.
    ''' </summary>
    Public Sub SaveDirtyData()
        ' With Resume Next, a step that throws is skipped and the remaining fields are still
        ' saved.
        On Error Resume Next
        'Save Dirty Data so can come back to it later!
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("KnowledgeBaseAssociatedEAModule")
            ' For the drop-downs, the selected item's text is stored rather than its value.
            Session.Add("KnowledgeBaseAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("KnowledgeBaseAssociatedEAModuleID")
            Session.Add("KnowledgeBaseAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("KnowledgeBaseAssociatedItem")
            Session.Add("KnowledgeBaseAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("KnowledgeBaseAssociatedType")
            Session.Add("KnowledgeBaseAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("KnowledgeBaseAssociatedStatus")
            Session.Add("KnowledgeBaseAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("KnowledgeBaseAssociatedDescription")
            Session.Add("KnowledgeBaseAssociatedDescription", Description.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("KnowledgeBasePrimaryDescription")
            Session.Add("KnowledgeBasePrimaryDescription", PrimaryDescription.Text)
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("KnowledgeBaseEAModule")
            Session.Add("KnowledgeBaseEAModule", EAModule.SelectedItem.Text)
        End If
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("KnowledgeBaseSearchCriteria")
            Session.Add("KnowledgeBaseSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("KnowledgeBasePreSavedCriteria")
            Session.Add("KnowledgeBasePreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' GlobalCriteria is stored as a Boolean rather than text, and RestoreDirtyData assigns it
        ' straight back to Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("KnowledgeBaseGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("KnowledgeBaseGlobalCriteria", True)
            Else
                Session.Add("KnowledgeBaseGlobalCriteria", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts saved Session values back into the controls, matching drop-downs with FindByValue.
    ''' EAModule is restored before the criteria list is rebuilt because that list is filtered by
    ''' the chosen module. The PreSavedCriteria selection is restored only after the rebuild.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedEAModule")) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session.Item("KnowledgeBaseAssociatedEAModule")))
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedEAModuleID")) Then EAModuleID.Text = Session.Item("KnowledgeBaseAssociatedEAModuleID")
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedItem")) Then AssociatedDescription.Text = Session.Item("KnowledgeBaseAssociatedItem")
        If Not IsNothing(Session.Item("KnowledgeBaseGlobalCriteria")) Then GlobalCriteria.Checked = Session.Item("KnowledgeBaseGlobalCriteria")
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedType")) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session.Item("KnowledgeBaseAssociatedType")))
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedStatus")) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session.Item("KnowledgeBaseAssociatedStatus")))
        If Not IsNothing(Session.Item("KnowledgeBaseAssociatedDescription")) Then Description.Text = Session.Item("KnowledgeBaseAssociatedDescription")
        If Not IsNothing(Session.Item("KnowledgeBasePrimaryDescription")) Then PrimaryDescription.Text = Session.Item("KnowledgeBasePrimaryDescription")

        ' A saved text that matches no item's value makes FindByValue return Nothing and IndexOf
        ' return -1. SelectedIndex -1 then clears the selection.
        If Not IsNothing(Session.Item("KnowledgeBaseEAModule")) Then EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session.Item("KnowledgeBaseEAModule")))
        Dim bizObject As Object
        Dim rs0 As New ADODB.Recordset
        ' If EAModule has no selected item, this line raises. With the handler set, control jumps
        ' to Err_Handler and the search criteria fields below are not restored.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            bizObject = CreateObject("EasyAccess.biz")
            ' Same query as after a delete: the global entries plus this user's own for the
            ' module, with single quotes doubled.
            rs0 = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            If Not rs0.EOF Then rs0.MoveFirst()
            Do While Not rs0.EOF
                If Not IsDBNull(rs0.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(New ListItem(rs0.Fields("Criteria").Value, rs0.Fields("CriteriaID").Value))
                rs0.MoveNext()
            Loop
            rs0.Close()
            bizObject = Nothing
        End If

        If Not IsNothing(Session.Item("KnowledgeBaseSearchCriteria")) Then SearchCriteria.Text = Session.Item("KnowledgeBaseSearchCriteria")
        If Not IsNothing(Session.Item("KnowledgeBasePreSavedCriteria")) Then
            ' The Count check guards an empty list. When EAModule was blank the list was not
            ' rebuilt, so the match runs against whatever items it already held.
            If PreSavedCriteria.Items.Count > 0 Then
                ' The entry whose text matches the stored name is selected, keeping its ID as value.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session.Item("KnowledgeBasePreSavedCriteria")))
            End If
        End If
' Normal execution also falls through this label. It holds no code, so success and a trapped error
' end the same way.
Err_Handler:

    End Sub

    ''' <summary>
    ''' Removes every Session key SaveDirtyData writes, eleven in all, so a later RestoreDirtyData
    ''' leaves the controls as they are.
    ''' </summary>
    Public Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("KnowledgeBaseAssociatedEAModule")
        Session.Remove("KnowledgeBaseAssociatedEAModuleID")
        Session.Remove("KnowledgeBaseAssociatedItem")
        Session.Remove("KnowledgeBaseAssociatedType")
        Session.Remove("KnowledgeBaseAssociatedStatus")
        Session.Remove("KnowledgeBaseAssociatedDescription")
        Session.Remove("KnowledgeBaseEAModule")
        Session.Remove("KnowledgeBaseSearchCriteria")
        Session.Remove("KnowledgeBasePreSavedCriteria")
        Session.Remove("KnowledgeBasePrimaryDescription")
        Session.Remove("KnowledgeBaseGlobalCriteria")
    End Sub

    ''' <summary>
    ''' Saves the fields and sets StartNewIncident to "True" for the next page. Contact logins
    ''' ("Contact" or "LDAP-Contact") then go to ServiceRequest.aspx and everyone else to
    ''' Incident.aspx. Response.Redirect ends the current response, so SaveDirtyData must run first.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        SaveDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to "True" and Priority1Redirect to "False", the reverse of
    ''' LinkButton1_Click, and drops SearchDatagridPage. Contact logins go to ContactSearch.aspx,
    ''' others to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        SaveDirtyData()
        'Set all session variables to original Console settings for all searches
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Same as LinkButton2_Click but with the two redirect flags swapped, so the search page gets
    ''' Priority1Redirect "True".
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        SaveDirtyData()
        'Set all session variables to Priority One (or Console) settings for all searches
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This and the five handlers after it share one pattern: save the fields, then redirect to a
    ''' fixed page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub IncidentSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentSearch.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        SaveDirtyData()
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseAttachments.aspx")
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseKeywords.aspx")
    End Sub

    ''' <summary>
    ''' There is no SaveDirtyData call here, so unsaved values are not kept when leaving by the
    ''' console link. Contact logins go to the page named in Session("ConsolePage").
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Also redirects without saving the page's fields to Session.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
