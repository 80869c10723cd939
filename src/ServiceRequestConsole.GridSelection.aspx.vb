' Handles row commands from the console's data grid for three command names: opening a selected
' service request, approving an approval entry and rejecting one. Opening a row first checks the
' session's search results against an application-wide timestamp and rebinds the grid if they are
' stale. Otherwise it writes the row's ID and type into session keys and redirects to the request
' page. Approve and Reject share one path: update the Approval row, recompute the parent record's
' overall approval status from all its approvals, store that status in the parent table and in
' session, run the notification checks, then rebind the grid.
Imports System.Web.UI.WebControls

Partial Public Class ServiceRequestConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Grid command handler; e.CommandName selects the branch. Cells(0) holds the request type
    ''' text, Cells(1) the parent record ID and Cells(6) the approval ID, as the branches below read
    ''' them.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        ' event fired when a row is selected - send ID to AddUpdateRequest.aspx
        Dim AppStartTimestamp As DateTime = Application.Item("IncidentDBTimestamp")
        If e.CommandName = "C1_Click" Then
            ' DateDiff is negative when the session's results were produced before the application
            ' timestamp, so the grid may show rows that no longer match the database. A missing
            ' session timestamp becomes DateTime.MinValue, so it also counts as stale whenever the
            ' application timestamp is set.
            If DateDiff(DateInterval.Second, AppStartTimestamp, CType(Session.Item("IncidentSearchResultsTimestamp"), DateTime)) < 0 Then
                ' Stale results are refreshed unless this session matches the one stored under
                ' IncidentSubmitterSessionID.
                If (CurrentSession.Equals(Application.Item("IncidentSubmitterSessionID")) = False) Then
                    BindData()
                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now())
                    ' The message is looked up in application state with a key made of the session
                    ' language followed by the English text. The handler then exits, so the user
                    ' must click again on the rebound grid.
                    NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                ' DataKeys is indexed by the clicked row's position on the current page, which
                ' yields the ServiceRequestID bound as that row's key.
                Dim ServiceRequestID As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
                ' The four ConsoleSearchCriteria branches below do identical work. Each hands the
                ' selected ID to the request page through session keys and clears highlighted
                ' worklog and lock state left from an earlier request.
                If Session.Item("ConsoleSearchCriteria") = "Incidents" Then
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockPreDefinedServiceRequestType")
                    ' The first cell's text is passed along so the target page knows which request
                    ' type was picked.
                    Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
                    Session.Remove("IncidentLocked")
                    Session.Remove("HighlightedWorklogEntry")
                    Session.Remove("HighlightedWorklogDate")
                    Session.Remove("HighlightedWorklogDuration")
                    Session.Remove("HighlightedWorklog")
                    Session.Remove("RecordLockWorklogID")
                    ' Clears any dirty data before leaving the console.
                    ClearDirtyData()
                    ' Response.Redirect with one argument ends the response, so no later block in
                    ' this handler runs after a match.
                    Response.Redirect("ServiceRequest.aspx")
                End If
                If Session.Item("ConsoleSearchCriteria") = "AllIncidents" Then
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockPreDefinedServiceRequestType")
                    Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
                    Session.Remove("IncidentLocked")
                    Session.Remove("HighlightedWorklogEntry")
                    Session.Remove("HighlightedWorklogDate")
                    Session.Remove("HighlightedWorklogDuration")
                    Session.Remove("HighlightedWorklog")
                    Session.Remove("RecordLockWorklogID")
                    ClearDirtyData()
                    Response.Redirect("ServiceRequest.aspx")
                End If
                If Session.Item("ConsoleSearchCriteria") = "AllCompanies" Then
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockPreDefinedServiceRequestType")
                    Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
                    Session.Remove("IncidentLocked")
                    Session.Remove("HighlightedWorklogEntry")
                    Session.Remove("HighlightedWorklogDate")
                    Session.Remove("HighlightedWorklogDuration")
                    Session.Remove("HighlightedWorklog")
                    Session.Remove("RecordLockWorklogID")
                    ClearDirtyData()
                    Response.Redirect("ServiceRequest.aspx")
                End If
                If Session.Item("ConsoleSearchCriteria") = "ShowMyApprovals" Then
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockServiceRequestIDTryAndGetLock", ServiceRequestID)
                    Session.Remove("RecordLockPreDefinedServiceRequestType")
                    Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
                    Session.Remove("IncidentLocked")
                    Session.Remove("HighlightedWorklogEntry")
                    Session.Remove("HighlightedWorklogDate")
                    Session.Remove("HighlightedWorklogDuration")
                    Session.Remove("HighlightedWorklog")
                    Session.Remove("RecordLockWorklogID")
                    ClearDirtyData()
                    Response.Redirect("ServiceRequest.aspx")
                End If
        End If

        ' Approve button hit
        Dim sDecidedByID As String
        Dim objResult As Object
        Dim objData As Object
        Dim sStatus As String
        ' Approve applies only when the approval-ID cell is numeric. Rows without an approval ID
        ' skip the whole branch.
        If e.CommandName = "C7_Click" AndAlso IsNumeric(e.Item.Cells(6).Text) Then
            Dim rsApprovals As New ADODB.Recordset()
            ' Implicit String-to-Integer conversion of the cell text. The IsNumeric check above
            ' covers this cell, while Cells(1) on the next line is converted the same way.
            Dim nApprovalID As Integer = e.Item.Cells(6).Text
            Dim nEAModuleID As Integer = e.Item.Cells(1).Text
            Dim dtNow As Date = Now()
            ' Builds the decision timestamp from unpadded parts, so single-digit months, days,
            ' hours, minutes or seconds appear with one digit. The same string fills both
            ' DecisionDate and LastModifiedDate.
            Dim nNow As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            objData = CreateObject("BizClass.NET")
            ' Marks this one approval as Approved. Single quotes in LoginID are doubled so the
            ' value stays inside its SQL string literal.
            objResult = objData.EASQL("Update Approval set Status = 'Approved', DecisionDate = '" & nNow & "', DecidedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "', LastModifiedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "', LastModifiedDate = '" & nNow & "' where ApprovalID = " & nApprovalID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objData = Nothing
            ' Default overall status before inspecting sibling approvals. With no approval rows
            ' found, the parent ends up Approved.
            sStatus = "Approved"
            objData = CreateObject("EasyAccess.biz")
            If e.Item.Cells(0).Text = "Incident Request" Then
                ' Reads every approval of the parent record (up to the 99999 limit, ordered by
                ' ApprovalID). The EAModule filter value is chosen from the row's type text:
                ' Incident, Change or Requisition.
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Incident' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Change' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Requisition' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            ' Rewinds only when the recordset has rows.
            If Not rsApprovals.EOF Then
                rsApprovals.MoveFirst()
            End If
            ' First pass: any non-null status other than Approved downgrades the result to Pending
            ' Approval. Null statuses are skipped, so they change nothing.
            Do While Not rsApprovals.EOF
                If Not IsDBNull(rsApprovals.Fields("Status").Value) Then
                    If Not rsApprovals.Fields("Status").Value = "Approved" Then
                        sStatus = "Pending Approval"
                    End If
                End If
                rsApprovals.MoveNext()
            Loop
            ' The first pass leaves the cursor at EOF, so it must be rewound before the second
            ' pass can read any row.
            If rsApprovals.RecordCount > 0 Then
                rsApprovals.MoveFirst()
            End If
            ' Second pass: any Rejected status overrides everything. Example: statuses Approved,
            ' Pending, Rejected give Pending Approval after pass one and Rejected after pass two.
            ' Approved and Approved stay Approved.
            Do While Not rsApprovals.EOF
                If Not IsDBNull(rsApprovals.Fields("Status").Value) Then
                    If rsApprovals.Fields("Status").Value = "Rejected" Then
                        sStatus = "Rejected"
                    End If
                End If
                rsApprovals.MoveNext()
            Loop
            rsApprovals.Close()
            objData = Nothing
            objData = CreateObject("EasyAccess.biz")
            ' Writes the computed status onto the parent table matching the row type. It also
            ' refreshes the matching session key so pages reading ApprovalStatus from session see
            ' the new value.
            If e.Item.Cells(0).Text = "Incident Request" Then
                objResult = objData.EASQL("Update Incident Set ApprovalStatus = '" & sStatus & "' Where IncidentID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("IncidentApprovalStatus")
                Session.Add("IncidentApprovalStatus", sStatus)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                objResult = objData.EASQL("Update Change Set ApprovalStatus = '" & sStatus & "' Where ChangeID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("ChangeApprovalStatus")
                Session.Add("ChangeApprovalStatus", sStatus)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                objResult = objData.EASQL("Update Requisition Set ApprovalStatus = '" & sStatus & "' Where RequisitionID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("RequisitionApprovalStatus")
                Session.Add("RequisitionApprovalStatus", sStatus)
            End If
            objData = Nothing
            ' The quote-doubled login is passed to the notification check for the parent record,
            ' keyed by the parent ID and module name.
            sDecidedByID = Replace(Session.Item("LoginID"), "'", "''")
            Dim bSendFlag As Boolean
            objData = CreateObject("EasyAccess.biz")
            If e.Item.Cells(0).Text = "Incident Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Change", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Requisition", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            objData = Nothing
            ' The raw LoginID, with quotes not doubled, is used for the approval-level
            ' notification checks that follow.
            sDecidedByID = Session.Item("LoginID")
            objData = CreateObject("EasyAccess.biz")
            ' Approval-level check keyed by the approval ID. It runs for every row type, before
            ' the type-specific approval check below.
            bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objData = Nothing
            If e.Item.Cells(0).Text = "Incident Request" Then
                objData = CreateObject("EasyAccess.biz")
                ' Combined Approval plus module check, one call for whichever type the row holds.
                ' Each call gets a fresh business object, which is released afterwards.
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                objData = CreateObject("EasyAccess.biz")
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Change", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                objData = CreateObject("EasyAccess.biz")
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Requisition", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If

            ' Clears the saved console page index, then calls BindData to refresh the grid after
            ' the database updates.
            Session.Remove("ServiceRequestConsolePageIndex")
            BindData()
        End If

        ' Reject button hit
        If e.CommandName = "C8_Click" AndAlso IsNumeric(e.Item.Cells(6).Text) Then
            Dim nApprovalID As Integer = e.Item.Cells(6).Text
            Dim dtNow As Date = Now()
            Dim nNow As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            objData = CreateObject("BizClass.NET")
            ' Rejection is saved before sibling statuses are read, so the second pass below finds
            ' this row. That makes the parent status Rejected whenever the read returns it.
            objResult = objData.EASQL("Update Approval set Status = 'Rejected', DecisionDate = '" & nNow & "', DecidedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "', LastModifiedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "', LastModifiedDate = '" & nNow & "' where ApprovalID = " & nApprovalID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objData = Nothing
            Dim rsApprovals As New ADODB.Recordset()
            ' Same default as in Approve: the overall status starts Approved and is only
            ' downgraded by the two passes below.
            sStatus = "Approved"
            Dim nEAModuleID As Integer = e.Item.Cells(1).Text
            objData = CreateObject("EasyAccess.biz")
            If e.Item.Cells(0).Text = "Incident Request" Then
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Incident' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Change' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                rsApprovals = objData.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Requisition' and EAModuleID = " & nEAModuleID, 99999, "ApprovalID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            ' Same two-pass status rule as in Approve: any non-Approved status gives Pending
            ' Approval, and any Rejected status then overrides to Rejected.
            If Not rsApprovals.EOF Then
                rsApprovals.MoveFirst()
            End If
            Do While Not rsApprovals.EOF
                If Not IsDBNull(rsApprovals.Fields("Status").Value) Then
                    If Not rsApprovals.Fields("Status").Value = "Approved" Then
                        sStatus = "Pending Approval"
                    End If
                End If
                rsApprovals.MoveNext()
            Loop
            If rsApprovals.RecordCount > 0 Then
                rsApprovals.MoveFirst()
            End If
            Do While Not rsApprovals.EOF
                If Not IsDBNull(rsApprovals.Fields("Status").Value) Then
                    If rsApprovals.Fields("Status").Value = "Rejected" Then
                        sStatus = "Rejected"
                    End If
                End If
                rsApprovals.MoveNext()
            Loop
            rsApprovals.Close()
            objData = Nothing
            objData = CreateObject("EasyAccess.biz")    ' create an instance of the business class
            If e.Item.Cells(0).Text = "Incident Request" Then
                objResult = objData.EASQL("Update Incident Set ApprovalStatus = '" & sStatus & "' Where IncidentID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("IncidentApprovalStatus")
                Session.Add("IncidentApprovalStatus", sStatus)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                objResult = objData.EASQL("Update Change Set ApprovalStatus = '" & sStatus & "' Where ChangeID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("ChangeApprovalStatus")
                Session.Add("ChangeApprovalStatus", sStatus)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                objResult = objData.EASQL("Update Requisition Set ApprovalStatus = '" & sStatus & "' Where RequisitionID = " & nEAModuleID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Session.Remove("RequisitionApprovalStatus")
                Session.Add("RequisitionApprovalStatus", sStatus)
            End If

            objData = Nothing
            ' Unlike Approve, this quote-doubled value is kept for every notification call below,
            ' including the approval-level ones.
            sDecidedByID = Replace(Session.Item("LoginID"), "'", "''")
            Dim bSendFlag As Boolean
            objData = CreateObject("EasyAccess.biz")
            If e.Item.Cells(0).Text = "Incident Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Change", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                bSendFlag = objData.CheckNotificationCriteria(nEAModuleID, sDecidedByID, "Requisition", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If
            objData = Nothing
            objData = CreateObject("EasyAccess.biz")
            ' Approval-level notification check keyed by the approval ID, followed by the
            ' type-specific Approval plus module check.
            bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objData = Nothing
            If e.Item.Cells(0).Text = "Incident Request" Then
                objData = CreateObject("EasyAccess.biz")
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If
            If e.Item.Cells(0).Text = "Change Request" Then
                objData = CreateObject("EasyAccess.biz")
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Change", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If
            If e.Item.Cells(0).Text = "Requisition Request" Then
                objData = CreateObject("EasyAccess.biz")
                bSendFlag = objData.CheckNotificationCriteria(nApprovalID, sDecidedByID, "Approval, Requisition", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                objData = Nothing
            End If

            ' Clears the saved page index and rebinds the grid, as Approve does after its updates.
            Session.Remove("ServiceRequestConsolePageIndex")
            BindData()
        End If
    End Sub
End Class
