Imports System.Data.SqlClient

Partial Public Class Site
    Inherits System.Web.UI.Page

    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        ' When Tracing is anything other than "False", errors are not trapped and reach the page.
        ' When they are trapped, control jumps to the label at the end and the sort is dropped
        ' without any message.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'reverse the sort order if we clicked on the same column
        If Session("SiteSearchSortColumn") = e.SortExpression Then
            If Session("SiteSearchSortOrder") = "Desc" Then
                Session.Remove("SiteSearchSortOrder")
                Session.Add("SiteSearchSortOrder", "Asc")
            Else
                Session.Remove("SiteSearchSortOrder")
                Session.Add("SiteSearchSortOrder", "Desc")
            End If
        End If

        'Add sort expression to session so when the page is posted back we will know how to sort.
        Session.Remove("SiteSearchSortColumn")
        Session.Add("SiteSearchSortColumn", e.SortExpression)

        ' Only sort expressions C1 to C5 get a column number (C1 becomes 0, C5 becomes 4). Any
        ' other expression leaves no number in the session.
        Session.Remove("SiteSearchSortColumnNumber")
        If Session("SiteSearchSortColumn") = "C1" Then
            Session.Add("SiteSearchSortColumnNumber", 0)
        End If
        If Session("SiteSearchSortColumn") = "C2" Then
            Session.Add("SiteSearchSortColumnNumber", 1)
        End If
        If Session("SiteSearchSortColumn") = "C3" Then
            Session.Add("SiteSearchSortColumnNumber", 2)
        End If
        If Session("SiteSearchSortColumn") = "C4" Then
            Session.Add("SiteSearchSortColumnNumber", 3)
        End If
        If Session("SiteSearchSortColumn") = "C5" Then
            Session.Add("SiteSearchSortColumnNumber", 4)
        End If

        'We do not want to highlight the item that was clicked on anymore
        Session.Remove("HighlightedSiteDatagridID")

        ' The sort column, order and number are all written to the session before the grid is
        ' rebound.
        BindData(Session("SiteDatagridType"))

ErrorHandler:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The new page index is set before rebinding and is also kept in the session, so the same
        ' page is restored after the redirects below.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SitePageIndex")
        Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)

        'We do not want to highlight any row, they have just clicked on a different page, not a row.
        Session.Remove("HighlightedSiteDatagridID")

        BindData(Session("SiteDatagridType"))

ErrorHandler:
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A command name that matches none of the checks below changes no session value and does
        ' not redirect.
        Dim id As String


        'Redirect the user to the entry they clicked on
        If e.CommandName = "SiteID_Click" Then
            ' ItemIndex is the row's position on the current page, not in the whole list. The
            ' highlight value is only meaningful together with SitePageIndex. For example, the
            ' third row on the second page stores 2 here and 1 as the page index.
            id = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedSiteDatagridID")
            Session.Add("HighlightedSiteDatagridID", e.Item.ItemIndex)

            Session.Remove("RecordLockSiteID")
            Session.Add("RecordLockSiteID", id)
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)

            ClearDirtyData()

            ' Response.Redirect(url) ends the request, so none of the later command checks run
            ' after this.
            Response.Redirect("Site.aspx")
        End If

        If e.CommandName = "AttachmentID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Add("HighlightedSiteDatagridID", e.Item.ItemIndex)
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Site.aspx")
        End If
        If e.CommandName = "AttributeID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Add("HighlightedSiteDatagridID", e.Item.ItemIndex)
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockSiteAttributeID")
            Session.Add("RecordLockSiteAttributeID", id)
            Response.Redirect("Site.aspx")
        End If

        If e.CommandName = "JournalEntryID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Add("HighlightedSiteDatagridID", e.Item.ItemIndex)
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockSiteJournalEntryID")
            Session.Add("RecordLockSiteJournalEntryID", id)
            Response.Redirect("Site.aspx")
        End If

        ' Leaving for another page clears the highlight without setting a new one. The same
        ' applies to Change, Project, Asset, Audit and Categorization.
        If e.CommandName = "IncidentID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")

            Dim bcDiary As New bizClass
            bcDiary.ClearIncidentDirtyData()
            bcDiary = Nothing

            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            'Remove this session variable so that the incident page forgets about any navigating we may have done previously.
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            ' The clicked id is handed to the incident page through this key, after the worklog
            ' and redirect keys for any earlier incident are cleared.
            Session.Add("RecordLockIncidentIDTryAndGetLock", id)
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
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockChangeID")
            ' Both the lock key and the try-and-get-lock key receive the same id. The same pattern
            ' is used for Project and Asset.
            Session.Add("RecordLockChangeID", id)
            'Remove this session variable so that the incident page forgets about any navigating we may have done previously.
            Session.Remove("RecordLockChangeIDTryAndGetLock")
            Session.Add("RecordLockChangeIDTryAndGetLock", id)
            ClearChangeDirtyData()
            Response.Redirect("Change.aspx")
        End If

        If e.CommandName = "ProjectID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockProjectID")
            Session.Add("RecordLockProjectID", id)
            'Remove this session variable so that the incident page forgets about any navigating we may have done previously.
            Session.Remove("RecordLockProjectIDTryAndGetLock")
            Session.Add("RecordLockProjectIDTryAndGetLock", id)
            ClearProjectDirtyData()
            Response.Redirect("Project.aspx")
        End If

        If e.CommandName = "AssetID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockAssetID")
            Session.Add("RecordLockAssetID", id)
            'Remove this session variable so that the incident page forgets about any navigating we may have done previously.
            Session.Remove("RecordLockAssetIDTryAndGetLock")
            Session.Add("RecordLockAssetIDTryAndGetLock", id)
            ClearAssetDirtyData()
            Response.Redirect("Asset.aspx")
        End If

        If e.CommandName = "AuditID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            'We do not want to highlight the item that was clicked on anymore (otherwise it carks your screen out
            Session.Remove("HighlightedSiteDatagridID")
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("Site.aspx")
        End If

        If e.CommandName = "CategorizationID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            'We do not want to highlight the item that was clicked on anymore
            Session.Remove("HighlightedSiteDatagridID")
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockCategorizationID")
            Session.Add("RecordLockCategorizationID", id)
            Response.Redirect("Categorization.aspx")
        End If

        If e.CommandName = "AssociationID_Click" Then
            id = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSiteDatagridID")
            Session.Add("HighlightedSiteDatagridID", e.Item.ItemIndex)
            Session.Remove("SitePageIndex")
            Session.Add("SitePageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Site.aspx")
        End If

ErrorHandler:
    End Sub

End Class
