' Handles the Yes confirmation for deleting a requisition approval. It checks the session, turns
' the approval ID in DBID into a number, and deletes the approval plus its notification,
' escalation and SLA records through separate EasyAccess.biz calls. It then disables the confirm
' controls and returns to the approvals list.
Imports System.Web.UI.WebControls

Partial Class RequisitionApprovals
    Inherits System.Web.UI.Page

      Protected Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        ' The error handler is set only when Tracing is exactly "False"; otherwise errors surface
        ' for tracing.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim DeleteText
        DeleteText = DBID.Text

        If DBID.Text = "" Then
            Exit Sub
        End If

        Dim ApprovalNumber As Long
        ' An empty or non-numeric ID exits without deleting; a parsed value such as 42 yields the
        ' filter "ApprovalID= 42".
        If Not Long.TryParse(DBID.Text, ApprovalNumber) Then
            Exit Sub
        End If
        DeleteText = ApprovalNumber

        Dim Delete As Boolean
        Dim DeleteAudit As Object = CreateObject("EasyAccess.biz")

        Delete = DeleteAudit.EADelete("Approval", "ApprovalID= " & DeleteText, Session("LoginType"), Session("LoginID"), Session.SessionID) 'delete from db using easyaccess.biz

        DeleteAudit = Nothing

        DeleteAudit = CreateObject("EasyAccess.biz")

        ' Related records are matched by module name 'Approval' plus the same numeric ID.
        Delete = DeleteAudit.EADelete("NotificationAudit", "EAModule = 'Approval' and EAModuleID= " & DeleteText, Session("LoginType"), Session("LoginID"), Session.SessionID) 'delete from db using easyaccess.biz


        DeleteAudit = Nothing

        DeleteAudit = CreateObject("EasyAccess.biz")

        Delete = DeleteAudit.EADelete("EscalationAudit", "EAModule = 'Approval' and EAModuleID= " & DeleteText, Session("LoginType"), Session("LoginID"), Session.SessionID) 'delete from db using easyaccess.biz


        DeleteAudit = Nothing

        DeleteAudit = CreateObject("EasyAccess.biz")

        Delete = DeleteAudit.EADelete("SLAMeasurement", "EAModule = 'Approval' and EAModuleID= " & DeleteText, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'delete from db using easyaccess.biz

        DeleteAudit = Nothing

        ClearFields()

        Yes.Enabled = False
        No.Enabled = False

        ' The caption comes from Application state, keyed by the session language followed by "
        ' Delete".
        DeleteApproval.Text = Application(Session("Language") & " Delete")
        DeleteApproval.Enabled = False
        Response.Redirect("RequisitionApprovals.aspx")
' Errors caught here end the handler without any message.
ErrHandler:
    End Sub


End Class
