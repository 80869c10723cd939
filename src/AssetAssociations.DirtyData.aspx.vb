' Keeps the asset association form's unsaved entries in session state while the user moves between
' pages, and handles the buttons that leave the page. SaveDirtyData copies each control's text or
' checked state into an "Asset..." session key. RestoreDirtyData writes those keys back into the
' controls and rebuilds the saved-criteria list for the selected module. ClearDirtyData removes
' the same keys. Buttons that move to a related asset page save first, while the create-new
' buttons clear first, and the "Tracing" session value decides whether runtime errors are
' swallowed locally or raised.
Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    '######## GENERIC ROUTINES - THE SAME IN EVERY PAGE #######################
    Sub SaveDirtyData()
        ' Each control is copied with a Remove followed by Add, so the key holds only the latest
        ' value, and Resume Next lets the remaining controls be saved after one of them fails.
        ' Lists are stored by the text of their selected item. A list with no selection writes
        ' nothing, so an older value under that key stays in place.
        On Error Resume Next
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("AssetAssociatedEAModule")
            Session.Add("AssetAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("AssetAssociatedEAModuleID")
            Session.Add("AssetAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("AssetAssociatedItem")
            Session.Add("AssetAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("AssetPrimaryDescription")
            Session.Add("AssetPrimaryDescription", PrimaryDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("AssetAssociatedType")
            Session.Add("AssetAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("AssetAssociatedStatus")
            Session.Add("AssetAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("AssetAssociatedDescription")
            Session.Add("AssetAssociatedDescription", Description.Text)
        End If

        'only the global flag
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("AssetEAModule")
            Session.Add("AssetEAModule", EAModule.SelectedItem.Text)
        End If
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("AssetSearchCriteria")
            Session.Add("AssetSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("AssetPreSavedCriteria")
            Session.Add("AssetPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' The checkbox state is stored as a Boolean rather than as text, so RestoreDirtyData can
        ' assign it straight back to Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("AssetGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("AssetGlobalCriteria", True)
            Else
                Session.Add("AssetGlobalCriteria", False)
            End If
        End If


    End Sub
    Sub RestoreDirtyData()
        Dim obj As Object
        ' Errors go to the handler at the end only when "Tracing" is exactly "False", which
        ' silently skips all remaining restore steps. Any other value lets the error be raised
        ' normally.
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        'asset extended info
        If Not IsNothing(Session("AssetAssociatedEAModule")) Then
            ' FindByValue returns Nothing when no item has the stored value, IndexOf then gives
            ' -1, and setting that index clears the list's selection.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("AssetAssociatedEAModule")))
        End If
        If Not IsNothing(Session("AssetAssociatedEAModuleID")) Then
            EAModuleID.Text = Session("AssetAssociatedEAModuleID")
        End If
        If Not IsNothing(Session("AssetAssociatedItem")) Then
            AssociatedDescription.Text = Session("AssetAssociatedItem")
        End If
        If Not IsNothing(Session("AssetAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("AssetAssociatedType")))
        End If
        If Not IsNothing(Session("AssetAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("AssetAssociatedStatus")))
        End If
        If Not IsNothing(Session("AssetAssociatedDescription")) Then
            Description.Text = Session("AssetAssociatedDescription")
        End If
        If Not IsNothing(Session("AssetPrimaryDescription")) Then
            PrimaryDescription.Text = Session("AssetPrimaryDescription")
        End If

        If Not IsNothing(Session("AssetGlobalCriteria")) Then
            GlobalCriteria.Checked = Session("AssetGlobalCriteria")
        End If

        ' The module is restored before the saved-criteria list is rebuilt, because the query
        ' below filters on whichever module is selected at that point.
        If Not IsNothing(Session("AssetEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("AssetEAModule")))
        End If
        Dim rstEAModuleCriteria As New ADODB.Recordset
        ' An empty module name skips the lookup, so PreSavedCriteria keeps whatever items it
        ' already had.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            ' The filter passed to EAGet matches rows whose AgentID is "Global" or the current
            ' login and whose EAModule is the selected module. Single quotes in the login ID and
            ' module name are doubled so each stays inside its quoted literal.
            obj = CreateObject("EasyAccess.biz")
            '' ADO METHOD  '
            rstEAModuleCriteria = obj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' A blank first entry lets the list show that no saved criteria is chosen. Each later
            ' entry shows the criteria text and carries its CriteriaID as value, and rows whose
            ' Criteria is null are skipped.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is called only when the recordset is not empty; on an empty one the cursor
            ' is already at EOF and the loop body never runs.
            If Not rstEAModuleCriteria.EOF Then rstEAModuleCriteria.MoveFirst()
            Do While Not rstEAModuleCriteria.EOF
                If Not IsDBNull(rstEAModuleCriteria("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(rstEAModuleCriteria("Criteria").Value, rstEAModuleCriteria("CriteriaID").Value))
                End If
                rstEAModuleCriteria.MoveNext()
            Loop
            rstEAModuleCriteria.Close()
            obj = Nothing
        End If

        If Not IsNothing(Session("AssetSearchCriteria")) Then
            SearchCriteria.Text = Session("AssetSearchCriteria")
        End If
        ' This runs after the list is rebuilt, since clearing Items above would discard any
        ' earlier selection. A name that is no longer in the list gives index -1, so nothing is
        ' selected.
        If Not IsNothing(Session("AssetPreSavedCriteria")) Then
            If PreSavedCriteria.Items.Count > 0 Then
                ' The entry whose text matches the stored name is selected, keeping its ID as value.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("AssetPreSavedCriteria")))
            End If
        End If

' Normal completion and a handled error both end here, so a failure partway leaves the later
' controls at their current values.
MyErrorHandler:
    End Sub
    Sub ClearDirtyData()
        ' The keys removed are exactly the ones SaveDirtyData writes, so a later RestoreDirtyData
        ' finds none of them and leaves the controls unchanged.
        On Error Resume Next
        Session.Remove("AssetAssociatedEAModule")
        Session.Remove("AssetAssociatedEAModuleID")
        Session.Remove("AssetAssociatedItem")
        Session.Remove("AssetAssociatedType")
        Session.Remove("AssetAssociatedStatus")
        Session.Remove("AssetAssociatedDescription")
        Session.Remove("AssetPrimaryDescription")

        Session.Remove("AssetEAModule")
        Session.Remove("AssetSearchCriteria")
        Session.Remove("AssetPreSavedCriteria")
        Session.Remove("AssetGlobalCriteria")
    End Sub
    '######## END OF GENERIC ROUTINES - THE SAME IN EVERY PAGE ################

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' Saving first puts the user's unsaved entries into session state, where RestoreDirtyData
        ' can read them back.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        ' Response.Redirect ends the current response, so in normal flow nothing after it runs,
        ' and the handler label only exits.
        Response.Redirect("AssetFinance.aspx")

MyErrorHandler:
        Exit Sub
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")

MyErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        ' Starting a new asset clears the association form's saved state along with the lock and
        ' highlighted-component keys. It then sets StartNewAsset and CreateNewAsset to "True"
        ' before redirecting to Asset.aspx.
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        ' The grid is unbound and reset to its first page, and the related-page buttons are
        ' disabled, so nothing from the previous asset stays on this page.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False

        'When we create a new record then we delete the screen locks so no one re-locks any records for a second
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")

MyErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        ' Only the StartNewComponent flag is set; the association form's saved state is left as it
        ' is.
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        Response.Redirect("Component.aspx")

MyErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreateNewAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAssociation.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        ' The state is cleared before redirecting back to this same page, so the page opens with
        ' empty association fields instead of values restored from session.
        ClearDirtyData()
        Response.Redirect("AssetAssociations.aspx")

MyErrorHandler:
        Exit Sub
    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        ' This button and the two below redirect without calling SaveDirtyData, so unsaved entries
        ' on this form are not stored before leaving.
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Licenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub

End Class
