' Navigation click handlers that save pending edits and then redirect to another page; error
' trapping is switched on only when the session's Tracing value is "False".
Option Strict Off
Imports System.Object
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page


    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyChangeRequests.Click
        ' Any other Tracing value leaves no handler set, so errors propagate unhandled.
        If Session("Tracing") = "False" Then
            On Error GoTo errHandler
        Else
        End If
        ' Saving must come before Redirect, which ends the request.
        SaveDirtyData()
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Response.Redirect("ChangeSearch.aspx")
' Trapped errors end this handler silently.
errHandler:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub


    Protected Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo errHandler
        Else
        End If
        SaveDirtyData()

        Response.Redirect("ChangeAttributes.aspx")
errHandler:
        ' Ignores the ThreadAbortException raised by Response.Redirect; doubling quotes and
        ' turning CR/LF into spaces keeps the description a valid one-line VBScript string.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


End Class
