' Keeps the unsaved edits of the SLA association page in session variables so they survive leaving
' the page and coming back. SaveDirtyData copies each input control into its own session key,
' RestoreDirtyData writes those keys back into the controls and rebuilds the saved search criteria
' list from the database, and ClearDirtyData removes every key. Restoring must run after the
' dropdowns are filled, since it selects items by looking them up. Of the navigation handlers,
' only ChangePassword saves first, and CreateNewAssociation clears the saved values before
' reloading the page.
Imports ADODB
Imports System.Web.UI.WebControls


Partial Class SLAAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Sets the hover text of the page controls; it reads only the session SLA ID and changes no
    ''' other state.
    ''' </summary>
    Sub LoadTooltips()
        Globalcriteria.toolTip = "Click here to make the Search Criteria Global, so all users can see it."
        MainConsole.toolTip = "Click here to go to the Main Console page."
        Search.toolTip = "Click here to Search for SLAs"
        AddAssociation.toolTip = "Click here to Add or Modify the Association"
        ClearAssociation.toolTip = "Click here to clear the page"
        DeleteAssociation.toolTip = "Click here to Delete the current Association"
        Yes.toolTip = "Click here to confirm you want to Delete the current Association"
        No.toolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
        SaveCriteria.toolTip = "Click here to Save your current Search Criteria for later use."
        DeletePreSavedCriteria.toolTip = "Click here to delete the current Search Criteria"
        DeleteCriteriaYes.toolTip = "Click here to confirm you want to delete the current Search Criteria"
        DeleteCriteriaNo.toolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"

        ' When the session value is missing, VB concatenation treats it as an empty string, so the
        ' tooltip still builds.
        DataGrid1.Tooltip = "List of Associations for SLA " & Session("RecordLockSLAID") & ". "
        Datagrid2.ToolTip = "List of available items to be Associated with the SLA"
        AssociationTypeLabel.ToolTip = "Please select the type of Association"
        StatusLabel.ToolTip = "Please select the Status of the Association"
        ' Assigned after the earlier Search tooltip, so this text replaces it.
        Search.ToolTip = "Click here to Search for items to Associate with this SLA"
        Description.ToolTip = "Please enter a description of the Association"
        AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
        SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."

    End Sub

    Sub SaveDirtyData()
        ' A failing step is skipped and the remaining controls are still saved.
        On Error Resume Next

        'Save Dirty Data - modified but not yet saved to Database, 
        'so that if a user goes away and comes back, the Dirty Data is not 'lost.

        '**************************************************************************
        '                   Save the 'Dirty' Data - not yet saved to Database
        '**************************************************************************
        'save the dirty data if it exists
        If IsNothing(AssociatedEAModule.SelectedItem) = False Then
            ' Each key is removed before it is added, so the session holds only the latest value.
            Session.Remove("SLAAssociatedEAModule")
            ' Dropdowns are stored by the display text of the selected item, not its value.
            Session.Add("SLAAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        If IsNothing(EAModuleID.Text) = False Then
            Session.Remove("SLAAssociatedEAModuleID")
            Session.Add("SLAAssociatedEAModuleID", EAModuleID.Text)
        End If

        If IsNothing(AssociatedDescription.Text) = False Then
            Session.Remove("SLAAssociatedItem")
            Session.Add("SLAAssociatedItem", AssociatedDescription.Text)
        End If

        If IsNothing(PrimaryDescription.Text) = False Then
            Session.Remove("SLAPrimaryDescription")
            Session.Add("SLAPrimaryDescription", PrimaryDescription.Text)
        End If

        If IsNothing(AssociationType.SelectedItem) = False Then
            Session.Remove("SLAAssociatedType")
            Session.Add("SLAAssociatedType", AssociationType.SelectedItem.Text)
        End If

        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("SLAAssociatedStatus")
            Session.Add("SLAAssociatedStatus", Status.SelectedItem.Text)
        End If

        If IsNothing(Description.Text) = False Then
            Session.Remove("SLAAssociatedDescription")
            Session.Add("SLAAssociatedDescription", Description.Text)
        End If

        If IsNothing(EAModule.SelectedItem) = False Then
            Session.Remove("SLAEAModule")
            Session.Add("SLAEAModule", EAModule.SelectedItem.Text)
        End If

        If IsNothing(SearchCriteria.Text) = False Then
            Session.Remove("SLASearchCriteria")
            Session.Add("SLASearchCriteria", SearchCriteria.Text)
        End If

        ' PreSavedCriteria items carry the criteria name as text and its CriteriaID as value, so
        ' only the name is kept here.
        If IsNothing(PreSavedCriteria.SelectedItem) = False Then
            Session.Remove("SLAPreSavedCriteria")
            Session.Add("SLAPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        ' The checkbox is stored as a Boolean, which RestoreDirtyData assigns straight to Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("SLAGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("SLAGlobalCriteria", True)
            Else
                Session.Add("SLAGlobalCriteria", False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the saved session values back into the controls, reloads the saved search criteria list
    ''' for the chosen module, and then reselects the saved criteria.
    ''' </summary>
    Sub RestoreDirtyData()

        ' The handler is installed only when Tracing is exactly "False"; then any error jumps to
        ' errhandler and skips every later step, otherwise the error is raised.
        If (Session("Tracing") = "False") Then
            On Error GoTo errhandler
        End If

        'restore the dirty data if it exists
        If IsNothing(Session("SLAAssociatedEAModule")) = False Then
            ' Dropdowns are matched by value; if no item matches, FindByValue returns Nothing,
            ' IndexOf gives -1 and the selection is cleared.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("SLAAssociatedEAModule")))
        End If

        If IsNothing(Session("SLAAssociatedEAModuleID")) = False Then
            EAModuleID.Text = Session("SLAAssociatedEAModuleID")
        End If

        If IsNothing(Session("SLAAssociatedItem")) = False Then
            AssociatedDescription.Text = Session("SLAAssociatedItem")
        End If

        If IsNothing(Session("SLAAssociatedType")) = False Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("SLAAssociatedType")))
        End If

        If IsNothing(Session("SLAAssociatedStatus")) = False Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("SLAAssociatedStatus")))
        End If

        If IsNothing(Session("SLAAssociatedDescription")) = False Then
            Description.Text = Session("SLAAssociatedDescription")
        End If

        If IsNothing(Session("SLAPrimaryDescription")) = False Then
            PrimaryDescription.Text = Session("SLAPrimaryDescription")
        End If

        If IsNothing(Session("SLAGlobalCriteria")) = False Then
            GlobalCriteria.Checked = Session("SLAGlobalCriteria")
        End If

        If IsNothing(Session("SLAEAModule")) = False Then
            ' EAModule is restored before the query below because the query filters on its
            ' selected text.
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("SLAEAModule")))
        End If

        '**************************************************************************
        '                   Get the Search Criteria from Database
        '**************************************************************************

        Dim RS As New ADODB.Recordset
        Dim bizObject

        'restore the search criteria 
        'get the current search criteria from the database
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            'Get the Search Criteria for this EA Module
            bizObject = CreateObject("EasyAccess.biz")
            ' Quotes are doubled before being placed in the filter, so a login of ab'c becomes
            ' 'ab''c'. Rows owned by the user or marked Global for this module come back, ordered
            ' by criteria name.
            RS = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & _
                                Replace(Session("LoginID"), "'", "''") & "') " & _
                                "And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'fill the drop down list with the Pre Saved Search Criteria
            PreSavedCriteria.Items.Clear()
            ' A blank first entry gives the list a "no selection" choice at index 0.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst runs only when the recordset has rows.
            If RS.EOF <> True Then
                RS.MoveFirst()
            End If
            While RS.EOF = False
                ' Rows with a null name are skipped; each item shows the name and keeps the
                ' CriteriaID as its value.
                If IsDBNull(RS.Fields("Criteria").Value) = False Then
                    PreSavedCriteria.Items.Add(New ListItem(RS.Fields("Criteria").Value, RS.Fields("CriteriaID").Value))

                End If
                RS.MoveNext()
            End While
            ' The recordset is closed and the business object released once the list is filled.
            RS.Close()
            bizObject = Nothing
        End If

        If IsNothing(Session("SLASearchCriteria")) = False Then
            SearchCriteria.Text = Session("SLASearchCriteria")
        End If

        ' The selection is applied only after the list is rebuilt, because Items.Clear drops any
        ' earlier selection. If EAModule was blank, the list keeps the items it had before.
        If IsNothing(Session("SLAPreSavedCriteria")) = False Then
            If PreSavedCriteria.Items.Count > 0 Then
                ' The entry whose text matches the stored name is selected, keeping its ID as value.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("SLAPreSavedCriteria")))
            End If
        End If

' Jump target for errors when Tracing is "False"; it ends the method quietly.
errhandler:
    End Sub


    ''' <summary>
    ''' Removes the same session keys that SaveDirtyData writes, so a later RestoreDirtyData finds
    ''' nothing to restore.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next

        Session.Remove("SLAAssociatedEAModule")
        Session.Remove("SLAAssociatedEAModuleID")
        Session.Remove("SLAAssociatedItem")
        Session.Remove("SLAAssociatedType")
        Session.Remove("SLAAssociatedStatus")
        Session.Remove("SLAAssociatedDescription")
        Session.Remove("SLAPrimaryDescription")
        Session.Remove("SLAEAModule")
        Session.Remove("SLASearchCriteria")
        Session.Remove("SLAPreSavedCriteria")
        Session.Remove("SLAGlobalCriteria")

    End Sub


    ''' <summary>
    ''' Saves the edits before leaving, so they are restored on return from the password page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        '**************************************************************************
        '                   Save the 'Dirty' Data - not yet saved to Database
        '**************************************************************************
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Starts a blank association by dropping the saved edits and reloading this page.
    ''' </summary>
    Private Sub CreateNewAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewAssociation.Click


        If (Session("Tracing") = "False") Then
            On Error GoTo errhandler
        End If

        'Clears the dirty data out of the session variables
        ClearDirtyData()
        ' The reloaded page finds no saved values, so the controls start empty.
        Response.Redirect("SLAAssociations.aspx")

errhandler:
    End Sub


    ''' <summary>
    ''' This handler and the other plain navigation handlers below do not call SaveDirtyData, so any
    ''' edits made since the last save are not kept.
    ''' </summary>
    Private Sub SLAButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SLAButton.Click
        Response.Redirect("SLA.aspx")
    End Sub


    Private Sub SLAConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SLAConsole.Click
        Response.Redirect("SLAConsole.aspx")
    End Sub


    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Goes to the SLA attachments page without saving the current edits.
        Response.Redirect("SLAAttachments.aspx")
    End Sub


    'When the user clicks on the Help image, open the Help Console Page
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Any saved session values remain, and RestoreDirtyData can apply them when the user comes
        ' back.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
