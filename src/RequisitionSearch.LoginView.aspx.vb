' Drives the requisition search page's view for the signed-in user. A late-bound business object
' answers permission checks, and those answers enable or disable the search and related-record
' controls. For the requisition held in Session("RecordLockRequisitionID"), the page shows counts
' of related records. Sort and page handlers write their state to session keys and then call
' BindData to redraw the grid. A row click first checks the results against an application-wide
' timestamp, then stores the chosen key in session and moves to Requisition.aspx. When
' Session("Tracing") is "False", errors jump to empty handlers and the methods return quietly;
' otherwise errors propagate.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class RequisitionSearch
    Inherits System.Web.UI.Page

#Region "Page Elements"

    ''' <summary>
    ''' Hands the check to the late-bound EasyAccess.biz object, passing the login type, login ID
    ''' and session ID along with the requested permission and module.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' The error trap is only set when tracing is exactly "False", so with tracing on, a
        ' failure of the business object raises to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' For LDAP logins the agent ID is replaced by the login type, so permissions are looked up
        ' for that login kind rather than for the individual ID passed in.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim HasPermission As Boolean
        Dim oBiz = CreateObject("EasyAccess.biz")
        HasPermission = oBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = HasPermission
        oBiz = Nothing

        Exit Function
' The handler is empty, so an error leaves the function at its default value of False and
' permission is refused.
ErrorHandler:
    End Function

#End Region

    ''' <summary>
    ''' No return type is declared and nothing is assigned, so callers get Nothing; the method is
    ''' used only for its effect on control state.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "Contact" Then
        End If

        ' Single quotes are doubled before the check, e.g. O'Neil becomes O''Neil. Without Read
        ' permission on Requisition, the Incident control and the search button are both disabled.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") Then
            Incident.Enabled = False
            SearchButton.Enabled = False
        End If

        ' The related-record buttons only work once a requisition is locked in session; otherwise
        ' all five stay disabled.
        If Session("RecordLockRequisitionID") Is Nothing Then
            Worklog.Enabled = False
            Attachments.Enabled = False
            IncidentAssociations.Enabled = False
            ImpactedAreasButton.Enabled = False
            Resolution.Enabled = False
        Else
            Worklog.Enabled = True
            Attachments.Enabled = True
            IncidentAssociations.Enabled = True
            ImpactedAreasButton.Enabled = True
            Resolution.Enabled = True

            Dim dsRecordCount As New DataSet
            Dim NumRecords As Integer
            Dim oData = CreateObject("BizClass.NET")
            ' Counts worklog rows by passing a table name, a column, a filter built by
            ' concatenating the locked ID, a row argument of 999, and a sort order, plus the
            ' caller's session identity.
            dsRecordCount = oData.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session("RecordLockRequisitionID"), 999, "RequisitionID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            NumRecords = dsRecordCount.Tables(0).Rows.Count
            ' Only a non-empty result changes the button: it turns bold and dark blue and reads
            ' "count + localized word". For example, 3 rows with Language "English" looks up
            ' Application("English Worklogs"). Zero rows leaves the button's text and style
            ' unchanged.
            If dsRecordCount.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Drawing.Color.DarkBlue
                Worklog.Font.Bold = True
                If dsRecordCount.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                Else
                    Worklog.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                End If
            End If
            dsRecordCount.Dispose()
            'End get count for related worklog.
            oData = Nothing

            'set & get count for related attachments.
            oData = CreateObject("BizClass.NET")
            ' Attachments are shared across modules, so the filter needs the module name as well
            ' as the ID.
            dsRecordCount = oData.EAGet("Attachments", "EAModuleID", "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsRecordCount.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If dsRecordCount.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            dsRecordCount.Dispose()
            'End get count for related attachments.
            oData = Nothing


            'set & get count for Requisition Resolution.
            oData = CreateObject("BizClass.NET")
            ' The Resolution button counts approval rows for this requisition, using singular and
            ' plural labels the same way as the worklog count.
            dsRecordCount = oData.EAGet("Approval", "ApprovalID", "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsRecordCount.Tables(0).Rows.Count > 0 Then
                Resolution.ForeColor = Drawing.Color.DarkBlue
                Resolution.Font.Bold = True
                If dsRecordCount.Tables(0).Rows.Count = 1 Then
                    Resolution.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                Else
                    Resolution.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                End If
            End If
            dsRecordCount.Dispose()
            'End get count for Requisition Resolution.
            oData = Nothing

            'set & get count for related PurchaseOrders.
            oData = CreateObject("BizClass.NET")
            ' Purchase orders are counted on ImpactedAreasButton. Their filter matches on a
            ' RequisitionID column instead of EAModuleID.
            dsRecordCount = oData.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule = 'Requisition' and RequisitionID = " & Session("RecordLockRequisitionID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsRecordCount.Tables(0).Rows.Count > 0 Then
                ImpactedAreasButton.ForeColor = Drawing.Color.DarkBlue
                ImpactedAreasButton.Font.Bold = True
                If dsRecordCount.Tables(0).Rows.Count = 1 Then
                    ImpactedAreasButton.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " P.O.")
                Else
                    ImpactedAreasButton.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " P.O.'s")
                End If
            End If
            dsRecordCount.Dispose()
            'End get count for related PurchaseOrders.
            oData = Nothing

            'set & get count for related associations.
            oData = CreateObject("BizClass.NET")
            ' An association is counted whether the requisition is its source or its associated
            ' target, so both sides are matched with OR.
            dsRecordCount = oData.EAGet("Association", "AssociationID", "(EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID") & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & Session("RecordLockRequisitionID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsRecordCount.Tables(0).Rows.Count > 0 Then
                IncidentAssociations.ForeColor = Drawing.Color.DarkBlue
                IncidentAssociations.Font.Bold = True
                If dsRecordCount.Tables(0).Rows.Count = 1 Then
                    IncidentAssociations.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    IncidentAssociations.Text = dsRecordCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            dsRecordCount.Dispose()
            'End get count for related associations.
            oData = Nothing
        End If


        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' Clicking the column that is already sorted flips the order between Asc and Desc. A different
    ''' column keeps the current order. For example, with Status/Desc, clicking Status gives Asc;
    ''' clicking Priority keeps Desc and sets the column number to 4.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("RequisitionSearchSortColumn") = e.SortExpression Then
            If Session("RequisitionSearchSortOrder") = "Desc" Then
                Session.Remove("RequisitionSearchSortOrder")
                Session.Add("RequisitionSearchSortOrder", "Asc")
            Else
                Session.Remove("RequisitionSearchSortOrder")
                Session.Add("RequisitionSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("RequisitionSearchSortColumn")
        Session.Add("RequisitionSearchSortColumn", e.SortExpression)
        ' The number is removed before the matches below, so an unlisted sort expression leaves no
        ' column number in session.
        Session.Remove("RequisitionSearchSortColumnNumber")
        If Session("RequisitionSearchSortColumn") = "RequisitionID" Then
            Session.Add("RequisitionSearchSortColumnNumber", 0)
        End If
        If Session("RequisitionSearchSortColumn") = "CompanyName" Then
            Session.Add("RequisitionSearchSortColumnNumber", 1)
        End If
        If Session("RequisitionSearchSortColumn") = "Contact" Then
            Session.Add("RequisitionSearchSortColumnNumber", 2)
        End If
        If Session("RequisitionSearchSortColumn") = "Status" Then
            Session.Add("RequisitionSearchSortColumnNumber", 3)
        End If
        If Session("RequisitionSearchSortColumn") = "Priority" Then
            Session.Add("RequisitionSearchSortColumnNumber", 4)
        End If
        If Session("RequisitionSearchSortColumn") = "CreateDate" Then
            Session.Add("RequisitionSearchSortColumnNumber", 5)
        End If
        If Session("RequisitionSearchSortColumn") = "Phone" Then
            Session.Add("RequisitionSearchSortColumnNumber", 6)
        End If
        If Session("RequisitionSearchSortColumn") = "AssignedTo" Then
            Session.Add("RequisitionSearchSortColumnNumber", 7)
        End If
        If Session("RequisitionSearchSortColumn") = "Summary" Then
            Session.Add("RequisitionSearchSortColumnNumber", 8)
        End If

        ' BindData redraws the grid after the sort keys are updated, so it sees the new column and
        ' order.
        BindData()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The page index is kept in session so later rebinds of the grid can return to the same page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("RequisitionSearchDatagridPage")
        Session.Add("RequisitionSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim DBTimestamp As Date = Application("RequisitionDBTimestamp")
        If e.CommandName = "IncidentID_Click" Then
            ' A negative difference means these results were fetched before the last
            ' application-wide requisition change. For example, DB at 10:00:05 and results at
            ' 10:00:00 gives -5 and counts as stale.
            If DateDiff(DateInterval.Second, DBTimestamp, Session("RequisitionSearchResultsTimestamp")) < 0 Then
                ' If this session made the latest submission, its own change is not treated as
                ' making the results stale.
                If CurrentSession.Equals(Application("RequisitionSubmitterSessionID")) Then
                    'this record lock is from me and doesn't need to be blown out.
                Else
                    ' Stale results are rebound and re-stamped with Now. The user is asked to
                    ' choose again, and the method exits without leaving the page.
                    BindData()
                    Session.Remove("RequisitionSearchResultsTimestamp")
                    Session.Add("RequisitionSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
            GoneOut()

            ' The clicked row's index is mapped through DataKeys to the record key of that
            ' requisition.
            Dim ID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            ClearDirtyData()

            ' The chosen ID goes under a separate TryAndGetLock key, not the
            ' RecordLockRequisitionID key that SetLoginView reads.
            Session.Remove("RecordLockRequisitionIDTryAndGetLock")
            Session.Add("RecordLockRequisitionIDTryAndGetLock", ID)
            ' Lock flags, worklog highlights and redirect flags from the previous record are
            ' cleared so they don't carry over into the newly opened requisition.
            Session.Remove("RequisitionLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")

            Response.Redirect("Requisition.aspx")
        End If
    End Sub


End Class
