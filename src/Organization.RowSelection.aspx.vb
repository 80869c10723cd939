' Handles DataGrid1 row commands. The command name of the clicked row picks a branch. The branch
' reads that row's key from DataGrid1.DataKeys, writes the key and navigation state into the
' session, and redirects to a page. Nothing goes in the URL, so the redirected page gets its
' context only from the session keys set here. Every branch saves the grid's current page index
' under OrganizationPageIndex. Only branches that redirect to Organization.aspx also save the
' clicked row's index for highlighting.
Partial Public Class f
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' The command names tested below are all distinct, so at most one branch matches a given
    ''' click. A command name that none of them match falls through to the end and does nothing.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' Error trapping is switched on only when the session's Tracing value equals "False". With
        ' any other value, a runtime error here propagates to the page instead of jumping to L0.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If ((e.CommandName = "OrganizationID_Click")) Then
            ' ItemIndex is the row's position within the current page, not within the whole data
            ' set, and DataKeys holds the keys of only that page's rows. For example, the third
            ' row on the second page gives ItemIndex 2 and CurrentPageIndex 1, and both are stored
            ' so the position can be rebuilt later.
            Dim HoldOID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            ' Each session key is removed and then added, so the key ends up holding exactly one
            ' value: the one from this click.
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Add("HighlightedOrganizationDatagridID", e.Item.ItemIndex)
            System.Web.HttpContext.Current.Session.Remove("RecordLockOrganizationID")
            ' The organization key is stored under RecordLockOrganizationID before leaving.
            ' ClearDirtyData runs after all session writes and just before the redirect.
            System.Web.HttpContext.Current.Session.Add("RecordLockOrganizationID", CType(HoldOID, String))
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ClearDirtyData()
            Response.Redirect("Organization.aspx")
        End If
        ' This branch does not store the attachment key in the session. It only records the grid
        ' position and returns to Organization.aspx.
        If ((e.CommandName = "AttachmentID_Click")) Then
            Dim HoldAID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Add("HighlightedOrganizationDatagridID", e.Item.ItemIndex)
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Organization.aspx")
        End If
        If ((e.CommandName = "AttributeID_Click")) Then
            Dim HoldTID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Add("HighlightedOrganizationDatagridID", e.Item.ItemIndex)
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The attribute key is kept under its own record-lock name. Any organization selection
            ' already in the session is left untouched.
            System.Web.HttpContext.Current.Session.Remove("RecordLockOrganizationAttributeID")
            System.Web.HttpContext.Current.Session.Add("RecordLockOrganizationAttributeID", HoldTID)
            Response.Redirect("Organization.aspx")
        End If
        If ((e.CommandName = "JournalEntryID_Click")) Then
            Dim HoldJID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Add("HighlightedOrganizationDatagridID", e.Item.ItemIndex)
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The journal entry key is stored the same way as the attribute key, under a
            ' journal-specific record-lock name.
            System.Web.HttpContext.Current.Session.Remove("RecordLockOrganizationJournalEntryID")
            System.Web.HttpContext.Current.Session.Add("RecordLockOrganizationJournalEntryID", HoldJID)
            Response.Redirect("Organization.aspx")
        End If
        If ((e.CommandName = "IncidentID_Click")) Then
            Dim HoldInID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            ' Leaving for the incident page removes the highlighted row instead of replacing it.
            ' The page index is still saved.
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' A bizClass instance is created only to call ClearIncidentDirtyData. It is released
            ' straight away.
            Dim myTrace As New bizClass
            myTrace.ClearIncidentDirtyData()
            myTrace = Nothing
            ' For incidents, the key goes only under the TryAndGetLock name, not under a plain
            ' RecordLock name. This differs from the change, project and asset branches.
            System.Web.HttpContext.Current.Session.Remove("RecordLockIncidentIDTryAndGetLock")
            System.Web.HttpContext.Current.Session.Add("RecordLockIncidentIDTryAndGetLock", HoldInID)
            ' Clearing IncidentLocked, the worklog selection keys and both redirect flags means
            ' Incident.aspx starts without any state left from an earlier incident or worklog
            ' visit.
            System.Web.HttpContext.Current.Session.Remove("IncidentLocked")
            System.Web.HttpContext.Current.Session.Remove("HighlightedWorklogEntry")
            System.Web.HttpContext.Current.Session.Remove("HighlightedWorklogDate")
            System.Web.HttpContext.Current.Session.Remove("HighlightedWorklogDuration")
            System.Web.HttpContext.Current.Session.Remove("HighlightedWorklog")
            System.Web.HttpContext.Current.Session.Remove("RecordLockWorklogID")
            System.Web.HttpContext.Current.Session.Remove("Priority1Redirect")
            System.Web.HttpContext.Current.Session.Remove("OpenIncidentRedirect")
            Response.Redirect("Incident.aspx")
        End If
        If ((e.CommandName = "ChangeID_Click")) Then
            Dim HoldChID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The change key is written under both RecordLockChangeID and
            ' RecordLockChangeIDTryAndGetLock with the same value.
            System.Web.HttpContext.Current.Session.Remove("RecordLockChangeID")
            System.Web.HttpContext.Current.Session.Add("RecordLockChangeID", CType(HoldChID, String))
            System.Web.HttpContext.Current.Session.Remove("RecordLockChangeIDTryAndGetLock")
            System.Web.HttpContext.Current.Session.Add("RecordLockChangeIDTryAndGetLock", HoldChID)
            ClearChangeDirtyData()
            Response.Redirect("Change.aspx")
        End If
        If ((e.CommandName = "ProjectID_Click")) Then
            Dim HoldPID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The project branch follows the change branch: the same key goes under both project
            ' lock names, then ClearProjectDirtyData runs before the redirect.
            System.Web.HttpContext.Current.Session.Remove("RecordLockProjectID")
            System.Web.HttpContext.Current.Session.Add("RecordLockProjectID", CType(HoldPID, String))
            System.Web.HttpContext.Current.Session.Remove("RecordLockProjectIDTryAndGetLock")
            System.Web.HttpContext.Current.Session.Add("RecordLockProjectIDTryAndGetLock", HoldPID)
            ClearProjectDirtyData()
            Response.Redirect("Project.aspx")
        End If

        If ((e.CommandName = "AssetID_Click")) Then
            Dim HoldASID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The asset branch sets both asset lock names to the same key and calls
            ' ClearAssetDirtyData before leaving for Asset.aspx.
            System.Web.HttpContext.Current.Session.Remove("RecordLockAssetID")
            System.Web.HttpContext.Current.Session.Add("RecordLockAssetID", CType(HoldASID, String))
            System.Web.HttpContext.Current.Session.Remove("RecordLockAssetIDTryAndGetLock")
            System.Web.HttpContext.Current.Session.Add("RecordLockAssetIDTryAndGetLock", HoldASID)
            ClearAssetDirtyData()
            Response.Redirect("Asset.aspx")
        End If
        ' The audit branch returns to Organization.aspx but removes the highlight and stores no
        ' audit key. Only the page index survives.
        If ((e.CommandName = "AuditID_Click")) Then
            Dim HoldALID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Organization.aspx")
        End If
        If ((e.CommandName = "CategorizationID_Click")) Then
            Dim HoldCID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            ' The categorization key is stored under only the plain record-lock name. No
            ' dirty-data clearing happens before the redirect.
            System.Web.HttpContext.Current.Session.Remove("RecordLockCategorizationID")
            System.Web.HttpContext.Current.Session.Add("RecordLockCategorizationID", CType(HoldCID, String))
            Response.Redirect("Categorization.aspx")
        End If
        ' The association branch saves the same grid position as the attachment branch and stores
        ' no association key.
        If ((e.CommandName = "AssociationID_Click")) Then
            Dim HoldAID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            System.Web.HttpContext.Current.Session.Remove("HighlightedOrganizationDatagridID")
            System.Web.HttpContext.Current.Session.Add("HighlightedOrganizationDatagridID", e.Item.ItemIndex)
            System.Web.HttpContext.Current.Session.Remove("OrganizationPageIndex")
            System.Web.HttpContext.Current.Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Organization.aspx")
        End If

' L0 is where trapped errors land. Execution then simply leaves the handler, so a failed branch
' gives no message and may have already changed some session keys before the error.
L0:
    End Sub

End Class
