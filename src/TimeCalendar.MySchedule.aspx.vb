Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.MasterPage
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.CheckBox
Imports System.Web.UI.HtmlControls
Imports System.Text.StringBuilder
Imports System.Data.SqlClient

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    Protected Sub BackToChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackToChange.Click
        Response.Redirect("Change.aspx")
    End Sub

    Public Sub ShowMySchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowMySchedule.Click
        ' Errors are trapped only when Tracing is exactly "False"; if it is unset or anything
        ' else, errors propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo LocalErrorHandler
        End If
        Session.Remove("TimeCalendarResults")
        ' Records the current view before the schedule loads.
        Session.Add("TimeCalendarResults", "My Schedule")
        LoadMySchedule()
        Exit Sub

' Reached only after a trapped error; the recorded view is cleared so it matches the page.
LocalErrorHandler:
        Session.Remove("TimeCalendarResults")
    End Sub

    ' My schedule: the changes planned for each day of the month that are assigned to the signed-in agent.
    Sub LoadMySchedule()
        LoadChangeSchedule(True)
    End Sub

End Class
