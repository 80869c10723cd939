' Deletes an approval when the user confirms: the numeric ID in the DBID field is used to remove
' the approval row and its notification, escalation and SLA rows, then the dialog is disabled and
' the browser returns to the approvals list, or the last error is shown in a message box.
Option Strict Off
Option Explicit On


Partial Public Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    Protected Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            ' With tracing off, an error does not stop the remaining deletes; the last error is
            ' shown once they have all run, instead of the redirect.
            On Error Resume Next
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim DBID

        DBID = Me.DBID.Text

        If Me.DBID.Text = "" Then Exit Sub

        Dim approvalId As Long
        ' Only a value that parses as a Long reaches the filter strings; text such as "12a" ends
        ' the handler without deleting anything.
        If Not Long.TryParse(Me.DBID.Text, approvalId) Then Exit Sub
        DBID = approvalId

        Dim oData
        Dim bRet As Boolean

        oData = CreateObject("EasyAccess.biz")
        bRet = oData.EADelete("Approval", "ApprovalID= " & DBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing

        oData = CreateObject("EasyAccess.biz")
        ' Related rows are matched by the module name 'Approval' and the same ID.
        bRet = oData.EADelete("NotificationAudit", "EAModule = 'Approval' and EAModuleID= " & DBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing

        oData = CreateObject("EasyAccess.biz")
        bRet = oData.EADelete("EscalationAudit", "EAModule = 'Approval' and EAModuleID= " & DBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing

        oData = CreateObject("EasyAccess.biz")
        bRet = oData.EADelete("SLAMeasurement", "EAModule = 'Approval' and EAModuleID= " & DBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oData = Nothing

        ClearFields()
        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = Application(Session("Language") & " Delete")
        DeleteApproval.Enabled = False
        ' A ThreadAbortException, which a redirect can leave behind, is not shown as an error.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' Quotes are doubled and line breaks turned into spaces so the text stays one VBScript
            ' string literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("PurchaseOrderApprovals.aspx")

L0:
    End Sub

End Class
