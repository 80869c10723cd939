' Deletes the approval whose ID is in DBID once the user confirms, then removes the notification,
' escalation and SLA audit rows that point at it through EAModule 'Approval' and the same ID. Each
' delete uses a new EasyAccess.biz object, passing the session's login type, login ID and session
' ID. When done, the page resets its controls and goes back to the approvals list.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net.Mail
Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page

    Protected Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' Errors are trapped only when tracing is off; otherwise they propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        if DBID.Text="" then
            exit sub
        end if
        Dim L_ID As Long
        ' Parsing to Long means the filter strings hold only a number, e.g. "57" gives
        ' "ApprovalID= 57"; non-numeric text deletes nothing.
        If Not Long.TryParse(DBID.Text, L_ID) Then
            Exit Sub
        End If
        Dim bizObject As Object
        Dim MyApp As Object
        Dim deleteResult As Boolean
        bizObject = CreateObject("EasyAccess.biz")
        deleteResult = bizObject.EADelete("Approval", "ApprovalID= " & L_ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        'Delete associated Notification, Escalation and SLA records
        bizObject = CreateObject("EasyAccess.biz")
        ' Audit rows are matched by module name plus the approval ID, so rows of other modules
        ' with the same ID are left alone.
        deleteResult = bizObject.EADelete("NotificationAudit", "EAModule = 'Approval' and EAModuleID= " & L_ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        bizObject = CreateObject("EasyAccess.biz")
        deleteResult = bizObject.EADelete("EscalationAudit", "EAModule = 'Approval' and EAModuleID= " & L_ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        bizObject = CreateObject("EasyAccess.biz")
        deleteResult = bizObject.EADelete("SLAMeasurement", "EAModule = 'Approval' and EAModuleID= " & L_ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ClearFields()
        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = Application(Session("Language") & " Delete")
        DeleteApproval.Enabled = False
        ' Redirecting to the list page ends this response, so the page updates above it are never
        ' rendered.
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
        Exit Sub
' Trapped errors are shown here; ClearFields re-raises its redirect's abort as another error, hence the redirect test.
ErrorHandler:
        ' Quotes are doubled and line breaks become spaces so the message stays one valid VBScript
        ' string literal, e.g. Bad "x" becomes Bad ""x"".
        If Not Response.IsRequestBeingRedirected Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub
End Class
