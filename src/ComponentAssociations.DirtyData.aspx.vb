' Keeps the association page's unsaved form input alive while the user moves to other pages.
' SaveDirtyData copies each field into Session keys that start with "Component". RestoreDirtyData
' applies whichever of those keys exist, rebuilds the saved-criteria list from the EasyAccess.biz
' object, and then reselects the saved entry. ClearDirtyData removes the same eleven keys. Several
' navigation handlers call SaveDirtyData before Response.Redirect, so coming back can restore the
' input. When Session("Tracing") is "False", errors jump to a label at the end of the method, and
' the method simply returns.
Imports System.Web.UI.WebControls

Partial Class ComponentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets hover text only when the session language is exactly "English". For any other value,
    ''' every tooltip is left as it was.
    ''' </summary>
    Sub LoadTooltips()
        If Session("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for Components"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"

            ' The current component ID from session is joined into the text. If that key is
            ' missing, the Nothing joins as empty text, leaving "Component . ".
            DataGrid1.ToolTip = "List of Associations for Component " & Session("CurrentComponentAssociation") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Component"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            ' This assignment replaces the Search tooltip set earlier in this method, so this text
            ' is the one users see.
            Search.ToolTip = "Click here to Search for items to Associate with this Component"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing statement and carries on with the next one. A field
    ''' that cannot be read is then simply not stored, and the rest are still saved.
    ''' </summary>
    Sub SaveDirtyData()
        '*******************************************************************************
        'This routine will take all the values on the screen and save it in the Session
        'state variables
        '*********************************************************************************
        On Error Resume Next
        ' Lists store the selected item's Text, but RestoreDirtyData looks items up with
        ' FindByValue. A selection therefore comes back only where some item's value equals this
        ' text.
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("ComponentAssociatedEAModule")
            Session.Add("ComponentAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        ' A TextBox's Text is an empty string rather than Nothing when blank. A cleared box is
        ' stored as "", so it also clears the box on restore.
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("ComponentAssociatedEAModuleID")
            Session.Add("ComponentAssociatedEAModuleID", EAModuleID.Text)
        End If

        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("ComponentAssociatedItem")
            Session.Add("ComponentAssociatedItem", AssociatedDescription.Text)
        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("ComponentAssociatedType")
            Session.Add("ComponentAssociatedType", AssociationType.SelectedItem.Text)
        End If

        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ComponentAssociatedStatus")
            Session.Add("ComponentAssociatedStatus", Status.SelectedItem.Text)
        End If

        If Not IsNothing(Description.Text) Then
            Session.Remove("ComponentAssociatedDescription")
            Session.Add("ComponentAssociatedDescription", Description.Text)
        End If

        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("ComponentPrimaryDescription")
            Session.Add("ComponentPrimaryDescription", PrimaryDescription.Text)
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("ComponentEAModule")
            Session.Add("ComponentEAModule", EAModule.SelectedItem.Text)
        End If

        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", SearchCriteria.Text)
        End If

        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("ComponentPreSavedCriteria")
            Session.Add("ComponentPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        ' The checkbox is stored as a real Boolean, not text, so RestoreDirtyData can convert it
        ' back with CType.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("ComponentGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("ComponentGlobalCriteria", True)
            Else
                Session.Add("ComponentGlobalCriteria", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies only the keys that exist, so fields never saved keep their current values. EAModule
    ''' is restored before the saved-criteria list is built, because the query filters on that
    ''' selection. PreSavedCriteria is selected only after the list is rebuilt, since Items.Clear
    ''' would otherwise wipe the selection.
    ''' </summary>
    Sub RestoreDirtyData()
        ' For any Tracing value other than "False", no handler is set. An error then propagates to
        ' the caller instead of ending the method quietly.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Not IsNothing(Session("ComponentAssociatedEAModule")) Then
            ' When no item has this value, FindByValue returns Nothing and IndexOf gives -1, which
            ' clears the selection. For example, a saved "Network" with no item valued "Network"
            ' leaves the list unselected.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("ComponentAssociatedEAModule")))
        End If

        If Not IsNothing(Session("ComponentAssociatedEAModuleID")) Then
            EAModuleID.Text = Session("ComponentAssociatedEAModuleID")
        End If

        If Not IsNothing(Session("ComponentAssociatedItem")) Then
            AssociatedDescription.Text = Session("ComponentAssociatedItem")
        End If

        If Not IsNothing(Session("ComponentGlobalCriteria")) Then
            ' The stored Boolean from SaveDirtyData converts straight back, so True rechecks the
            ' box.
            GlobalCriteria.Checked = CType(Session("ComponentGlobalCriteria"), Boolean)
        End If

        If Not IsNothing(Session("ComponentAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("ComponentAssociatedType")))
        End If

        If Not IsNothing(Session("ComponentAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("ComponentAssociatedStatus")))
        End If

        If Not IsNothing(Session("ComponentAssociatedDescription")) Then
            Description.Text = Session("ComponentAssociatedDescription")
        End If

        If Not IsNothing(Session("ComponentPrimaryDescription")) Then
            PrimaryDescription.Text = Session("ComponentPrimaryDescription")
        End If

        If Not IsNothing(Session("ComponentEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("ComponentEAModule")))
        End If

        '******************************************************
        'Load Pre Saved Criteria
        '******************************************************
        Dim bizObject As Object
        Dim rs As New ADODB.Recordset
        ' If EAModule has no selected item, reading Text raises an error. With the handler set,
        ' execution then jumps to the end, and neither SearchCriteria nor the saved-criteria
        ' selection is restored.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            bizObject = CreateObject("EasyAccess.biz")
            ' The where clause keeps rows whose AgentID is 'Global' or the current login ID and
            ' whose EAModule matches the selection. Rows are sorted by Criteria ascending. Each
            ' single quote is doubled, so a login such as O'Brien becomes O''Brien and stays
            ' inside its SQL string literal.
            rs = bizObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Clearing first means repeated restores on later postbacks rebuild the list rather
            ' than appending duplicate entries.
            PreSavedCriteria.Items.Clear()
            ' The blank first entry means no saved criteria are picked by default. Restoring the
            ' saved name later falls back to this entry when no item matches it.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst runs only when rows exist. An empty result skips the loop and leaves just
            ' the blank entry.
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do Until rs.EOF
                ' Rows with a null name are skipped. Each item shows the criteria name as its text
                ' and carries its CriteriaID as its value.
                If Not IsDBNull(rs.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
                End If
                rs.MoveNext()
            Loop
            ' The recordset is closed and the business object reference dropped once the list is
            ' filled. Neither is used again in this method.
            rs.Close()
            bizObject = Nothing
        End If

        If Not IsNothing(Session("ComponentSearchCriteria")) Then
            SearchCriteria.Text = Session("ComponentSearchCriteria")
        End If

        If Not IsNothing(Session("ComponentPreSavedCriteria")) Then
            ' The count check avoids a lookup when the list holds no items at all.
            If PreSavedCriteria.Items.Count > 0 Then
                ' This selects the item whose text matches the saved criteria name, so its
                ' CriteriaID comes with it. If none matches, the blank first item is selected.
                Dim objSavedCriteria As ListItem = PreSavedCriteria.Items.FindByText(Session("ComponentPreSavedCriteria"))
                If Not IsNothing(objSavedCriteria) Then
                    PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(objSavedCriteria)
                Else
                    PreSavedCriteria.SelectedIndex = 0
                End If
            End If
        End If

' The error path lands here and ends the method. Any fields after the failing step keep whatever
' values they already had.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes exactly the eleven keys SaveDirtyData writes, so a later RestoreDirtyData changes
    ''' nothing. Removing a key that is absent has no effect.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("ComponentAssociatedEAModule")
        Session.Remove("ComponentAssociatedEAModuleID")
        Session.Remove("ComponentAssociatedItem")
        Session.Remove("ComponentAssociatedType")
        Session.Remove("ComponentAssociatedStatus")
        Session.Remove("ComponentAssociatedDescription")
        Session.Remove("ComponentEAModule")
        Session.Remove("ComponentSearchCriteria")
        Session.Remove("ComponentPreSavedCriteria")
        Session.Remove("ComponentPrimaryDescription")
        Session.Remove("ComponentGlobalCriteria")
    End Sub

    ''' <summary>
    ''' The page is saved first because Response.Redirect ends the current response.
    ''' StartNewIncident is set to "True" before leaving for Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' Both search links go to Search.aspx but set the two flags oppositely. Here
    ''' OpenIncidentRedirect is "True" and Priority1Redirect is "False", so exactly one is "True".
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Mirror of the handler above: Priority1Redirect becomes "True" and OpenIncidentRedirect
    ''' "False" before the same redirect.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Input is saved so it survives the trip to the password page and back.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' SaveDirtyData runs before the redirect, so the criteria typed on this page are in session
    ''' when ComponentSearch.aspx loads.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ComponentSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Component.aspx")
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
    End Sub

    Private Sub InventoryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ComponentAttributes.aspx")
    End Sub

    Private Sub FinancingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ComponentFinancing.aspx")
    End Sub

    Private Sub Contracts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ComponentContracts.aspx")
    End Sub

    ''' <summary>
    ''' Unlike the handlers above, this and the tab handlers below redirect without calling
    ''' SaveDirtyData. Input changed since the last save is not stored when leaving through them.
    ''' </summary>
    Private Sub Component_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Component.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("Component.aspx")
ErrorHandler:
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ComponentAsset.aspx")
ErrorHandler:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ComponentAttributes.aspx")
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ComponentFinances.aspx")
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ComponentAttachments.aspx")
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ComponentAudit.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The lock and highlight keys are removed, and StartNewComponent is set before the redirect.
    ''' Component.aspx therefore starts with no earlier component ID in session. The form is saved
    ''' as well, so this page can be restored later.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        SaveDirtyData()
        Response.Redirect("Component.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets both StartNewAsset and CreateNewAsset to "True" and removes the asset lock and
    ''' highlight keys. This handler does not call SaveDirtyData before going to Asset.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Redirects at once, with no save and no Tracing-based handler. Any error here reaches the
    ''' caller.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Goes straight to the help console without storing the current input.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
