Imports System
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports ADODB
Imports ReportClass = Microsoft.Reporting.WebForms.ReportViewer

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Go to Help Directory
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ShowChangeSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeSchedule.Click
        ' When Tracing is "False", any runtime error jumps to ErrorHandler and the click ends
        ' silently; otherwise errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Quotes in the login ID are doubled first; a refusal stops before any schedule loads.
        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Change") Then
            ' Text comes from Application under the session language joined to this sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Load All Changes
        LoadChangeSchedule()

        Session.Remove("TimeCalendarResults")
        Session.Add("TimeCalendarResults", "Planned Changes")

' Also reached on success.
ErrorHandler:
    End Sub

End Class
