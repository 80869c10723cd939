' Clears the Asset form when the button is clicked, first sending users whose session has expired
' to the login page.
Imports System
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.UI.HtmlControls

Partial Public Class Asset
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ' With tracing off, errors jump to PROC_ERR and simply end the handler.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request, so the clearing below runs only while logged in.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Me.ClearDirtyData()
        Clear_Info()


PROC_EXIT:
        Exit Sub

PROC_ERR:

    End Sub

#End Region

End Class
