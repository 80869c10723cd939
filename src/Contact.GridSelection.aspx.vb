' Handles row commands from a grid of contact-related records. The command name picks a target
' page. The block for it stores the clicked row's key and the grid's current page in session
' state, optionally clears pending edits, and redirects. No query string is sent, so session
' entries are all that reaches the target page. Some branches keep the highlighted row index, and
' others drop it.
Imports System.Web.UI.WebControls

Partial Public Class Contact
    Inherits System.Web.UI.Page

    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim rowValue As String
        ' The error handler is installed only when the session's Tracing value equals "False".
        ' Otherwise errors propagate to the caller. When it is installed, any error jumps to EH at
        ' the end of the method, so the click silently does nothing more.
        If Session("Tracing") = "False" Then On Error GoTo EH
        ' The command names are tested in separate If blocks rather than ElseIf. Response.Redirect
        ' with no second argument ends the response, so no later block runs after a match.
        If e.CommandName = "ContactID_Click" Then

            ' DataKeys holds one key per item on the current page, and ItemIndex is the position
            ' within that page. For example, clicking the third row on the second page gives
            ' ItemIndex 2 while CurrentPageIndex is 1.
            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            ' The stored row index is page-relative, so it only identifies a record together with
            ' the ContactPageIndex saved just after it.
            Session.Add("HighlightedContactDatagridID", e.Item.ItemIndex)
            Session.Remove("RecordLockContactID")
            Session.Add("RecordLockContactID", rowValue)
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            ' Only this branch of the contact-target branches calls ClearDirtyData, after storing
            ' the new contact lock key.
            ClearDirtyData()
            Response.Redirect("Contact.aspx")
        End If
        If e.CommandName = "AttachmentID_Click" Then

            ' The attachment branch reads rowValue but stores no key from it. Only the highlight
            ' and page position are kept.
            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Add("HighlightedContactDatagridID", e.Item.ItemIndex)
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Contact.aspx")
        End If
        If e.CommandName = "AttributeID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Add("HighlightedContactDatagridID", e.Item.ItemIndex)
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            ' The attribute key is stored under its own lock name, so the contact lock key from an
            ' earlier contact click is left in place.
            Session.Remove("RecordLockContactAttributeID")
            Session.Add("RecordLockContactAttributeID", rowValue)
            Response.Redirect("Contact.aspx")
        End If
        If e.CommandName = "JournalEntryID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Add("HighlightedContactDatagridID", e.Item.ItemIndex)
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockContactJournalEntryID")
            Session.Add("RecordLockContactJournalEntryID", rowValue)
            Response.Redirect("Contact.aspx")
        End If
        If e.CommandName = "IncidentID_Click" Then

            ' From here on, each branch removes the highlighted contact row without re-adding it.
            ' Only the page index survives for returning to the grid.
            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            ' Before the redirect, the incident branch clears incident dirty data and removes the
            ' lock flag, worklog highlights, worklog lock and redirect markers. The new incident
            ' key goes only under the TryAndGetLock name.
            ClearIncidentDirtyData()
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", rowValue)
            Session.Remove("IncidentLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")

            Response.Redirect("Incident.aspx")
        End If
        If e.CommandName = "ChangeID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            ' Change, project and asset branches store the same key under both the plain lock name
            ' and the TryAndGetLock name, then clear that record type's dirty data.
            Session.Remove("RecordLockChangeID")
            Session.Add("RecordLockChangeID", rowValue)
            Session.Remove("RecordLockChangeIDTryAndGetLock")
            Session.Add("RecordLockChangeIDTryAndGetLock", rowValue)

            'handle locking for changes
            ClearChangeDirtyData()

            Response.Redirect("Change.aspx")
        End If
        If e.CommandName = "ProjectID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockProjectID")
            Session.Add("RecordLockProjectID", rowValue)
            Session.Remove("RecordLockProjectIDTryAndGetLock")
            Session.Add("RecordLockProjectIDTryAndGetLock", rowValue)

            'handle locking for projects
            ClearProjectDirtyData()

            Response.Redirect("Project.aspx")
        End If
        If e.CommandName = "AssetID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockAssetID")
            Session.Add("RecordLockAssetID", rowValue)
            Session.Remove("RecordLockAssetIDTryAndGetLock")
            Session.Add("RecordLockAssetIDTryAndGetLock", rowValue)
            ClearAssetDirtyData()
            Response.Redirect("Asset.aspx")
        End If
        If e.CommandName = "AuditID_Click" Then

            ' The audit branch reads rowValue but stores nothing from it, and returns to the
            ' contact page without a highlight.
            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Contact.aspx")
        End If
        If e.CommandName = "CategorizationID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            ' Categorization stores its lock key but clears no dirty data before redirecting.
            Session.Remove("RecordLockCategorizationID")
            Session.Add("RecordLockCategorizationID", rowValue)
            Response.Redirect("Categorization.aspx")
        End If
        If e.CommandName = "AssociationID_Click" Then

            rowValue = CType(DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("HighlightedContactDatagridID")
            ' Like the attachment branch, association keeps the highlighted row and stores no key.
            Session.Add("HighlightedContactDatagridID", e.Item.ItemIndex)
            Session.Remove("ContactPageIndex")
            Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Contact.aspx")
        End If
' EH is only reached by an error jump or when no command name matched. Either way the method
' simply returns.
EH:

    End Sub

End Class
