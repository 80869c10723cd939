' Builds the incident search page's behaviour: enabling and labelling the record-related buttons,
' paging and sorting the results grid, and opening a chosen incident. SetLoginView reads
' permissions and the locked incident ID from session, then counts related rows through a
' late-bound business object to label each button. Grid events write page, sort column and sort
' order into session before calling BindData. A row click first checks the results against an
' application-wide change timestamp, then hands the chosen ID to Incident.aspx through session.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Search
    Inherits System.Web.UI.Page

    Public Function SetLoginView()
        ' Errors jump to the end label only when tracing is off; otherwise they surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo EndSetLoginView
        Else
        End If
        If Session("LoginType") = "Contact" Then
        Else
        End If
        ' Single quotes in the login ID are doubled before the permission check. Without read
        ' access to incidents, both searching and opening incidents are turned off.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Incident.Enabled = False
            SearchButton.Enabled = False
        End If
        ' The related-record buttons only make sense for a locked incident, so with no ID in
        ' session they are all disabled.
        If IsNothing(Session("RecordLockIncidentID")) Then
            Worklog.Enabled = False
            Attachments.Enabled = False
            Audit.Enabled = False
            IncidentAssociations.Enabled = False
            ImpactedAreasButton.Enabled = False
            Resolution.Enabled = False
            Approvals.Enabled = False
            Attributes.Enabled = False
        Else
            Worklog.Enabled = True
            Attachments.Enabled = True
            Audit.Enabled = True
            IncidentAssociations.Enabled = True
            ImpactedAreasButton.Enabled = True
            Resolution.Enabled = True
            Approvals.Enabled = True
            Attributes.Enabled = True
            Dim ds As DataSet
            Dim obj As Object
            obj = CreateObject("BizClass.NET")
            ' Each lookup below fetches at most 999 rows for the locked incident and labels its
            ' button with the count and an application-level phrase keyed by language and noun.
            ' For a language value L and 3 rows the key is "L Worklogs", giving "3 " plus that
            ' phrase; 1 row uses the singular key. With 0 rows the button keeps its existing text
            ' and style.
            ds = obj.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & Session("RecordLockIncidentID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Color.DarkBlue
                Worklog.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                Else
                    Worklog.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            obj = CreateObject("BizClass.NET")
            ' Attachments are matched on both the module name and the incident ID, so rows of
            ' other modules with the same ID are excluded.
            ds = obj.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            obj = CreateObject("BizClass.NET")
            ds = obj.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Color.DarkBlue
                Approvals.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                Else
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            obj = CreateObject("BizClass.NET")
            ds = obj.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            obj = CreateObject("BizClass.NET")
            ds = obj.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreasButton.ForeColor = Color.DarkBlue
                ImpactedAreasButton.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ImpactedAreasButton.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreasButton.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
                End If
            End If
            ds.Dispose()
            obj = Nothing
            obj = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: where this incident is the source and
            ' where it is the associated record.
            ds = obj.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            If ds.Tables(0).Rows.Count > 0 Then
                IncidentAssociations.ForeColor = Color.DarkBlue
                IncidentAssociations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    IncidentAssociations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    IncidentAssociations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            obj = Nothing
        End If
' Reached normally or, with tracing off, on any error, leaving earlier button changes in place.
EndSetLoginView:
    End Function
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new page index is kept in session so it lasts across requests; Remove then Add
        ' replaces any earlier value.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SearchDatagridPage")
        Session.Add("SearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData() 'Reload bind data to grid...
    End Sub
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EndSortResults
        Else
        End If
        ' The order flips only when the same column is clicked again: "Desc" becomes "Asc", and
        ' anything else, including no value yet, becomes "Desc". A new column keeps the current
        ' order.
        If Session("SearchSortColumn") = e.SortExpression Then
            If Session("SearchSortOrder") = "Desc" Then
                Session.Remove("SearchSortOrder")
                Session.Add("SearchSortOrder", "Asc")
            Else
                Session.Remove("SearchSortOrder")
                Session.Add("SearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("SearchSortColumn")
        Session.Add("SearchSortColumn", e.SortExpression)
        ' The column number is cleared first, so a sort expression not matched below leaves no
        ' number in session.
        Session.Remove("SearchSortColumnNumber")
        ' Maps the sort expression to a grid column index; for example "Status" gives 3 and
        ' "Summary" gives 8.
        If Session("SearchSortColumn") = "IncidentID" Then
            Session.Add("SearchSortColumnNumber", 0)
        End If
        If Session("SearchSortColumn") = "CompanyName" Then
            Session.Add("SearchSortColumnNumber", 1)
        End If
        If Session("SearchSortColumn") = "Contact" Then
            Session.Add("SearchSortColumnNumber", 2)
        End If
        If Session("SearchSortColumn") = "Status" Then
            Session.Add("SearchSortColumnNumber", 3)
        End If
        If Session("SearchSortColumn") = "Priority" Then
            Session.Add("SearchSortColumnNumber", 4)
        End If
        If Session("SearchSortColumn") = "StartDate" Then
            Session.Add("SearchSortColumnNumber", 5)
        End If
        If Session("SearchSortColumn") = "ContactPhone" Then
            Session.Add("SearchSortColumnNumber", 6)
        End If
        If Session("SearchSortColumn") = "AssignedTo" Then
            Session.Add("SearchSortColumnNumber", 7)
        End If
        If Session("SearchSortColumn") = "Summary" Then
            Session.Add("SearchSortColumnNumber", 8)
        End If
        BindData()
EndSortResults:
    End Sub
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        ' Application timestamp of the last incident change, compared with when this session's
        ' results were bound.
        Dim CheckDate As DateTime = Application("IncidentDBTimestamp")
        If e.CommandName = "IncidentID_Click" Then
            'If Page was not refreshed after the last insert/update/delete then rebind the page
            If DateDiff(DateInterval.Second, CheckDate, Session("IncidentSearchResultsTimestamp")) < 0 Then
                ' The session that made the change is let through without a refresh.
                If CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                Else
                    ' Stale results are rebound and the session timestamp reset before any
                    ' incident is opened, because the row index may now point at a different
                    ' incident.
                    BindData() 'Reload bind data to grid...
                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub

                End If
            End If
            GoneOut()
            ' The incident ID comes from the grid's data keys by row position rather than from the
            ' link text.
            Dim selectedIncidentID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            ClearDirtyData()
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            ' Incident.aspx receives the chosen ID through this session entry.
            Session.Add("RecordLockIncidentIDTryAndGetLock", selectedIncidentID)
            Response.Redirect("Incident.aspx")
        End If
    End Sub
    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Only data rows are handled; header, footer and pager rows have no link in the first
        ' cell.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The first control of the first cell must be a LinkButton, otherwise the cast throws.
            Dim lc As LinkButton = CType(e.Item.Cells(0).Controls(0), LinkButton)
            ' Clicking anywhere in the first cell calls the client-side OnClickRedirect with the
            ' link's text as its argument.
            e.Item.Cells(0).Attributes.Add("onclick", "return OnClickRedirect('" & lc.Text & "')")
        End If
    End Sub
End Class
