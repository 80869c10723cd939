' Handles the business unit page's grid events and sets its Save and Delete buttons from the
' user's permissions. The sort, page and row-click handlers record grid state in Session: sort
' column and direction, page index, highlighted row and record IDs. They then either rebind the
' grid with BindData, passing the stored grid type, or redirect to a detail page that reads those
' keys. Each routine jumps to its ErrorExit label on error only when Session "Tracing" equals
' "False"; otherwise errors are raised normally. Row clicks find the record ID in
' DataGrid1.DataKeys using the clicked item's index.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Sets the Save and Delete buttons from three CheckPermissions calls against "Contact", each
    ''' given the login ID with every single quote doubled. A button is only ever disabled here, or,
    ''' for Save, re-enabled. Otherwise it keeps whatever Enabled state the page gave it.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("LoginType") = "Contact" Then
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
            SaveBusinessUnit.Enabled = False
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            DeleteBusinessUnit.Enabled = False
        End If
        ' This check runs after the Create check, so Modify wins. A user with Modify but without
        ' Create ends with Save enabled.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = True Then
            SaveBusinessUnit.Enabled = True
        End If
' Shared landing point for the On Error jump. Reaching it simply ends the routine, so any
' permission checks not yet made leave their button untouched.
ErrorExit:
    End Function

    ''' <summary>
    ''' Handles a header click. Sort direction flips only when the same column is clicked again.
    ''' Clicking a new column keeps the previous direction. For example, with C2 sorted Asc,
    ''' clicking C2 gives Desc, and then clicking C3 sorts C3 Desc.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("BusinessUnitSearchSortColumn") = e.SortExpression Then 'this sortorder switch only happens when resorting by the same column
            ' Any stored order other than "Desc", including none, becomes "Desc". So the first
            ' repeat click on a column with no stored order sorts descending.
            If Session("BusinessUnitSearchSortOrder") = "Desc" Then
                Session.Remove("BusinessUnitSearchSortOrder")
                Session.Add("BusinessUnitSearchSortOrder", "Asc")
            Else
                Session.Remove("BusinessUnitSearchSortOrder")
                Session.Add("BusinessUnitSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Add("BusinessUnitSearchSortColumn", e.SortExpression)
        ' The old number is removed before the mapping, so an expression outside C1 to C5 leaves
        ' no column number rather than a stale one. The mapping is zero-based: C1 gives 0 and C5
        ' gives 4.
        Session.Remove("BusinessUnitSearchSortColumnNumber")
        If Session("BusinessUnitSearchSortColumn") = "C1" Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 0)
        End If
        If Session("BusinessUnitSearchSortColumn") = "C2" Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 1)
        End If
        If Session("BusinessUnitSearchSortColumn") = "C3" Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 2)
        End If
        If Session("BusinessUnitSearchSortColumn") = "C4" Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 3)
        End If
        If Session("BusinessUnitSearchSortColumn") = "C5" Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 4)
        End If
        ' The highlight is stored as a row position, which points at a different record once the
        ' rows are reordered, so it is dropped before rebinding.
        Session.Remove("HighlightedBusinessUnitDatagridID")
        BindData(Session("BusinessUnitDatagridType"))
ErrorExit:
    End Sub

    ''' <summary>
    ''' Handles a pager click. The page index is saved so it survives rebinding and returning from a
    ''' detail page. The highlight is cleared because row positions refer to the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        ' The grid's page must be set before BindData, because the DataGrid renders the page held
        ' in CurrentPageIndex.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("BusinessUnitPageIndex")
        Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedBusinessUnitDatagridID")
        BindData(Session("BusinessUnitDatagridType"))
ErrorExit:
    End Sub

    ''' <summary>
    ''' Dispatches a row command by CommandName. Every branch reads the clicked row's key from
    ''' DataKeys and saves the current page index before redirecting. The names are distinct, so at
    ''' most one branch matches.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If e.CommandName = "BusinessUnitID_Click" Then
            Dim strBusinessUnitID As String
            ' ItemIndex counts rows within the displayed page. The highlight stored below is
            ' therefore a position on the saved page, not in the whole result set.
            strBusinessUnitID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Add("HighlightedBusinessUnitDatagridID", e.Item.ItemIndex)
            Session.Remove("RecordLockBusinessUnitID")
            Session.Add("RecordLockBusinessUnitID", strBusinessUnitID)
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            ' Only this branch calls ClearDirtyData before reopening the business unit page.
            ClearDirtyData()
            Response.Redirect("BusinessUnit.aspx")
        End If
        ' Keeps the highlight and page index, then reloads this page without storing the
        ' attachment's ID.
        If e.CommandName = "AttachmentID_Click" Then
            Dim strAttachmentID As String
            strAttachmentID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Add("HighlightedBusinessUnitDatagridID", e.Item.ItemIndex)
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("BusinessUnit.aspx")
        End If
        If e.CommandName = "AttributeID_Click" Then
            Dim strAttributeID As String
            strAttributeID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Add("HighlightedBusinessUnitDatagridID", e.Item.ItemIndex)
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockBusinessUnitAttributeID")
            Session.Add("RecordLockBusinessUnitAttributeID", strAttributeID)
            Response.Redirect("BusinessUnit.aspx")
        End If
        If e.CommandName = "JournalEntryID_Click" Then
            Dim strJournalEntryID As String
            strJournalEntryID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Add("HighlightedBusinessUnitDatagridID", e.Item.ItemIndex)
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockBusinessUnitJournalEntryID")
            Session.Add("RecordLockBusinessUnitJournalEntryID", strJournalEntryID)
            Response.Redirect("BusinessUnit.aspx")
        End If
        ' Removes the highlight without setting a new one, so this grid shows no highlighted row
        ' on return. A temporary bizClass clears incident dirty data first. The ID is stored only
        ' under the TryAndGetLock key.
        If e.CommandName = "IncidentID_Click" Then
            Dim strIncidentID As String
            Dim bizIncident As bizClass
            strIncidentID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            bizIncident = New bizClass
            bizIncident.ClearIncidentDirtyData()
            bizIncident = Nothing
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", strIncidentID)
            Response.Redirect("Incident.aspx")
        End If
        ' The Change, Project and Asset branches store the ID under two keys: the plain RecordLock
        ' key and the TryAndGetLock key. The Incident branch stores only the latter.
        If e.CommandName = "ChangeID_Click" Then
            Dim strChangeID As String
            strChangeID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockChangeID")
            Session.Add("RecordLockChangeID", strChangeID)
            Session.Remove("RecordLockChangeIDTryAndGetLock")
            Session.Add("RecordLockChangeIDTryAndGetLock", strChangeID)
            Response.Redirect("Change.aspx")
        End If
        If e.CommandName = "ProjectID_Click" Then
            Dim strProjectID As String
            strProjectID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockProjectID")
            Session.Add("RecordLockProjectID", strProjectID)
            Session.Remove("RecordLockProjectIDTryAndGetLock")
            Session.Add("RecordLockProjectIDTryAndGetLock", strProjectID)
            Response.Redirect("Project.aspx")
        End If
        If e.CommandName = "AssetID_Click" Then
            Dim strAssetID As String
            strAssetID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockAssetID")
            Session.Add("RecordLockAssetID", strAssetID)
            Session.Remove("RecordLockAssetIDTryAndGetLock")
            Session.Add("RecordLockAssetIDTryAndGetLock", strAssetID)
            Response.Redirect("Asset.aspx")
        End If
        ' Like the attachment branch, this keeps no ID in Session. Unlike it, the highlight is
        ' cleared before reloading this page.
        If e.CommandName = "AuditID_Click" Then
            Dim strBusinessUnitAuditID As String
            strBusinessUnitAuditID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("BusinessUnit.aspx")
        End If
        ' Stores the ID only under RecordLockCategorizationID and clears the highlight before
        ' leaving for the categorization page.
        If e.CommandName = "CategorizationID_Click" Then
            Dim strCategorizationID As String
            strCategorizationID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockCategorizationID")
            Session.Add("RecordLockCategorizationID", strCategorizationID)
            Response.Redirect("Categorization.aspx")
        End If
        ' Keeps the clicked row highlighted and the page index, then reloads this page.
        If e.CommandName = "AssociationID_Click" Then
            Dim strAssociationID As String
            strAssociationID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedBusinessUnitDatagridID")
            Session.Add("HighlightedBusinessUnitDatagridID", e.Item.ItemIndex)
            Session.Remove("BusinessUnitPageIndex")
            Session.Add("BusinessUnitPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("BusinessUnit.aspx")
        End If
' Reached on error when tracing is off, or by falling through when no command name matched. In
' either case the handler ends without redirecting.
ErrorExit:
    End Sub

End Class
