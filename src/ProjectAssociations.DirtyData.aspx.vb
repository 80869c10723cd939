Imports ADODB
Imports System.Web.UI.WebControls

Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page


    'Tooltips------------------------------------
    Sub LoadTooltips()

        ' Tooltips are set only when the session language is exactly "English". For any other
        ' language the buttons, grids and labels keep whatever tooltips they already carry,
        ' because no Application-state lookup is made here.
        If Session.Item("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for Projects"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            ' The grid tooltip takes the project name from session when LoadTooltips runs, so it
            ' names the project that was current when the page was built.
            Datagrid1.ToolTip = "List of Associations for Project " & Session.Item("CurrentProject") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Project"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            ' Search gets a tooltip twice in this block. This later assignment runs last, so its
            ' text is the one the button keeps.
            Search.ToolTip = "Click here to Search for items to Associate with this Project"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If

    End Sub

    ''' <summary>
    ''' Copies the form's current inputs into session keys, so RestoreDirtyData can put them back
    ''' after the user leaves the page and returns. Each key is removed before it is added, which
    ''' replaces any earlier value. Lists are saved by the selected item's text. A list with no
    ''' selection leaves its earlier session value in place.
    ''' </summary>
    Sub SaveDirtyData()
        'And save them into our session variables.

        'Associated EAModule-------------------------------------------------------
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("ProjectAssociatedEAModule")
            ' The item's text is stored, but RestoreDirtyData reselects it with FindByValue. The
            ' round trip therefore reselects the item only when its value equals its text.
            Session.Add("ProjectAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        'Associated ID-------------------------------------------------------------
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("ProjectAssociatedEAModuleID")
            Session.Add("ProjectAssociatedEAModuleID", EAModuleID.Text)
        End If

        'Associated Item-----------------------------------------------------------
        If Not IsNothing(associateddescription.Text) Then
            Session.Remove("ProjectAssociatedItem")
            Session.Add("ProjectAssociatedItem", AssociatedDescription.Text)
        End If

        'Association Type----------------------------------------------------------
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("ProjectAssociatedType")
            ' Like the module list, the association type is saved by text and matched back by
            ' value on restore.
            Session.Add("ProjectAssociatedType", AssociationType.SelectedItem.Text)
        End If

        'Status--------------------------------------------------------------------
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ProjectAssociatedStatus")
            Session.Add("ProjectAssociatedStatus", Status.SelectedItem.Text)
        End If

        'Association Description---------------------------------------------------
        If Not IsNothing(Description.Text) Then
            Session.Remove("ProjectAssociatedDescription")
            Session.Add("ProjectAssociatedDescription", Description.Text)
        End If

        'Primary Description/Parent Item------------------------------------------------------
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("ProjectPrimaryDescription")
            Session.Add("ProjectPrimaryDescription", PrimaryDescription.Text)
        End If

        'Primary EAModule----------------------------------------------------------
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("ProjectEAModule")
            Session.Add("ProjectEAModule", EAModule.SelectedItem.Text)
        End If

        'SearchCriteria-----------------------------------------------------------
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("ProjectAssociationSearchText")
            Session.Add("ProjectAssociationSearchText", SearchCriteria.Text)
        End If

        'Presaved Criteria---------------------------------------------------------
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("ProjectPreSavedCriteria")
            ' Saved criteria are stored by their display text, and RestoreDirtyData finds them
            ' again with FindByText. This stays consistent even though each item's value is a
            ' CriteriaID.
            Session.Add("ProjectPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        'Global
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("ProjectGlobalCriteria")
            ' The checkbox state is stored as a Boolean rather than text, so RestoreDirtyData can
            ' assign it straight back to Checked.
            If GlobalCriteria.Checked = True Then
                Session.Add("ProjectGlobalCriteria", True)
            Else
                Session.Add("ProjectGlobalCriteria", False)
            End If
        End If


    End Sub


    ''' <summary>
    ''' Puts saved session values back into the form, one field at a time, only where a key exists.
    ''' The primary module must be restored before the saved criteria list is rebuilt, because that
    ''' query uses whichever module is selected at that moment. The chosen saved criteria can only
    ''' be reselected after the list is refilled.
    ''' </summary>
    Sub RestoreDirtyData()
        'If the user has clicked on a button that causes us to leave this screen and go to another screen, 
        'then we have saved any data that they may have put into the screeen into session variables. 
        'So, restore them.

        'Do not want to throw an error if an entry in the session variable does not exist.
        If Session.Item("Tracing") = "False" Then
            ' With tracing off, the first failure below jumps to DoNothing and skips every later
            ' field, so one bad value can leave the rest of the form unrestored. With tracing on,
            ' the error is raised to the caller.
            On Error GoTo DoNothing
        End If

        'Associated EAModule-------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedEAModule")) Then
            ' If no item has the saved value, FindByValue returns Nothing and IndexOf returns -1.
            ' Setting SelectedIndex to -1 then clears the selection rather than keeping the old
            ' one.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session.Item("ProjectAssociatedEAModule")))
        End If

        'Associated ID-------------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedEAModuleID")) Then
            ' Text fields are copied back exactly as saved, so an empty string saved earlier
            ' empties the box again.
            EAModuleID.Text = Session.Item("ProjectAssociatedEAModuleID")
        End If

        'Associated Item-----------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedItem")) Then
            AssociatedDescription.Text = Session.Item("ProjectAssociatedItem")
        End If

        'Global--------------------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectGlobalCriteria")) Then
            GlobalCriteria.Checked = Session.Item("ProjectGlobalCriteria")
        End If

        'Association Type----------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session.Item("ProjectAssociatedType")))
        End If

        'Status--------------------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session.Item("ProjectAssociatedStatus")))
        End If

        'Association Description---------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociatedDescription")) Then
            Description.Text = Session.Item("ProjectAssociatedDescription")
        End If

        'Primary Description/Parent Item------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectPrimaryDescription")) Then
            PrimaryDescription.Text = Session.Item("ProjectPrimaryDescription")
        End If

        'Primary EAModule----------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectEAModule")) Then
            ' This restored selection drives the saved criteria query below, which is why it comes
            ' before that query.
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session.Item("ProjectEAModule")))
        End If

        'Presaved Criteria---------------------------------------------------------
        Dim ThisObject As Object                            'An instance of a class
        Dim MyRs As New ADODB.Recordset                     'To hold the return fields from our call to the SQL Server
        ' If no item is selected, reading Text fails. With tracing off, that jumps straight to
        ' DoNothing. A blank module name skips the query, so the list keeps its earlier items.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            'Find all past searches for this user
            ThisObject = CreateObject("EasyAccess.biz")
            ' Quotes are doubled because both values sit inside SQL string literals. Matching rows
            ' are global criteria or this login's own, for the current module, capped at 999 and
            ' sorted by name.
            MyRs = ThisObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            'Populate the Pre-saved Criteria list with all of our previous searches.
            PreSavedCriteria.Items.Clear()
            ' The blank first entry lets index 0 mean that no saved criteria is chosen.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is called only when the recordset has at least one row.
            If Not MyRs.EOF Then MyRs.MoveFirst()
            While Not MyRs.EOF
                ' Rows with a null Criteria name are skipped. The CriteriaID becomes the item's
                ' value, while its text is the name.
                If Not IsDBNull(MyRs("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(MyRs("Criteria").Value, MyRs("CriteriaID").Value))
                End If
                MyRs.MoveNext()
            End While
            MyRs.Close()
            ThisObject = Nothing
        End If

        'SearchCriteria-----------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectAssociationSearchText")) Then
            SearchCriteria.Text = Session.Item("ProjectAssociationSearchText")
        End If

        'Presaved Criteria---------------------------------------------------------
        If Not IsNothing(Session.Item("ProjectPreSavedCriteria")) AndAlso PreSavedCriteria.Items.Count > 0 Then
            ' The item count check keeps this from running on an empty list. If the saved name is
            ' no longer in the list, IndexOf gives -1 and nothing stays selected.
            PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session.Item("ProjectPreSavedCriteria")))
        End If

    ' Both the normal path and the error path end here, so an error just stops the restore with no
    ' message.
    DoNothing:
    End Sub

    ''' <summary>
    ''' Removes every one of the eleven session keys that SaveDirtyData writes, so the next visit
    ''' starts empty instead of restoring stale input. The delete and clear handlers call it just
    ''' before they redirect back to this page.
    ''' </summary>
    Sub ClearDirtyData()
        'If the user has completed the action on this page, then we need to clear out any session variables that 
        'may have been set with dirty data, so the next time the user enters the page, we restore the cleared data.
        'On Error Resume Next to ensure the delete does not fire an error if the session variable does not exist.

        'Associated EAModule-------------------------------------------------------
        On Error Resume Next
        ' Resume Next lets each remaining removal run even if one raises an error.
        Session.Remove("ProjectAssociatedEAModule")

        'Associated ID-------------------------------------------------------------
        Session.Remove("ProjectAssociatedEAModuleID")

        'Associated Item-----------------------------------------------------------
        Session.Remove("ProjectAssociatedItem")

        'Association Type----------------------------------------------------------
        Session.Remove("ProjectAssociatedType")

        'Status--------------------------------------------------------------------
        Session.Remove("ProjectAssociatedStatus")

        'Association Description---------------------------------------------------
        Session.Remove("ProjectAssociatedDescription")

        'Primary EAModule----------------------------------------------------------
        Session.Remove("ProjectEAModule")

        'SearchCriteria-----------------------------------------------------------
        Session.Remove("ProjectAssociationSearchText")

        'Presaved Criteria---------------------------------------------------------
        Session.Remove("ProjectPreSavedCriteria")

        'Primary Description/Parent Item------------------------------------------------------
        Session.Remove("ProjectPrimaryDescription")

        'Global
        Session.Remove("ProjectGlobalCriteria")


    End Sub

    ''' <summary>
    ''' Each navigation handler below that calls SaveDirtyData does so first, so typed input
    ''' survives the trip away. Here the save happens before the permission check, so a refused user
    ''' stays on the page with the input already stored.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        SaveDirtyData()
        'Incident Selected.


        'Who is attempting to access this screen?
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident") Then
            ' The refusal is shown as a client-side VBScript MsgBox written into the label. Its
            ' text is looked up in Application state by the language name plus the English
            ' message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        'Starting a new Incident from scratch
        Session.Remove("StartNewIncident")
        ' The flag is stored as the string "True", not a Boolean. Removing it first replaces any
        ' value left from an earlier visit.
        Session.Add("StartNewIncident", "True")

        ' Response.Redirect ends the current response by default, so nothing after it in a handler
        ' runs.
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        'Open Project Selected.
        SaveDirtyData()


        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        ' The project search grid's stored page is removed, so that page finds no index left from
        ' an earlier visit.
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        'Open Incident Selected.
        SaveDirtyData()

        'Who is attempting to access this screen?
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Two string flags are set before going to Search.aspx: Priority1Redirect is "True" and
        ' OpenIncidentRedirect is "False". Each is removed before it is added, so earlier values
        ' are replaced.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")


        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        SaveDirtyData()
        Response.Redirect("ProjectSearch.aspx")
    End Sub
    Private Sub ProjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectButton.Click
        SaveDirtyData()
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        SaveDirtyData()
        Response.Redirect("ProjectResources.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        SaveDirtyData()
        Response.Redirect("ProjectPhases.aspx")
    End Sub

    ''' <summary>
    ''' Unlike its neighbours, this handler is Protected and has no Handles clause.
    ''' </summary>
    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        SaveDirtyData()
        Response.Redirect("ProjectAttachments.aspx")
    End Sub

    ''' <summary>
    ''' This and the three handlers after it do not call SaveDirtyData. Input typed on the page is
    ''' therefore not kept in session when leaving through ProjectConsole, Dependencies, Worklog or
    ''' Help.
    ''' </summary>
    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        Response.Redirect("ProjectDependencies.aspx")
    End Sub


    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("ProjectWorklog.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
