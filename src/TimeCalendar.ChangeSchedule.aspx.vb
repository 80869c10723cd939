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
        ' When Tracing is "False", any runtime error jumps to ErrorHandler and is reported
        ' to the user; otherwise errors propagate.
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
        Exit Sub

' Reached only when an error is trapped.
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Fills the count label of every grid cell with the number of changes planned to start on that
    ''' day (all agents when AgentOnly is False, only those assigned to the signed-in agent when True).
    ''' The cell dates follow LoadDayTimercounts: row 1 above 7 is the previous month, rows 5 and 6
    ''' below 15 the next month.
    ''' </summary>
    Sub LoadChangeSchedule(Optional ByVal AgentOnly As Boolean = False)
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Dim o = CreateObject("EasyAccess.biz")
        Dim r As ADODB.Recordset
        Dim dDate, dFirst As Date
        Dim i, row, col As Integer
        Dim qWhere As String
        dFirst = CDate(Session("CurrentMonthYear"))
        For row = 1 To 6
            For col = 1 To 7
                i = Val(CellControl("C" & row & col).Text)
                dDate = DateAdd(DateInterval.Day, -Day(dFirst) + i, dFirst)
                If row = 1 And i > 7 Then dDate = DateAdd(DateInterval.Month, -1, dFirst) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
                If row > 4 And i < 15 Then dDate = DateAdd(DateInterval.Month, 1, dFirst) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
                qWhere = "PlannedStartDate >= '" & Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00' And PlannedStartDate < '" & Year(dDate.AddDays(1)) & "-" & Month(dDate.AddDays(1)) & "-" & Day(dDate.AddDays(1)) & " 00:00:00'"
                If AgentOnly Then qWhere = qWhere & " And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "'"
                r = o.EAGet("Change", "ChangeID", qWhere, 1000, "ChangeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                CellControl("C" & row & col & "TotalEntries").Text = r.RecordCount & " " & Application.Item(Session("Language") & " Change")
                r.Close()
            Next
        Next
        o = Nothing
ErrHandler:
    End Sub

    ' A calendar cell's control by its name, in any case (one cell is declared c16).
    Private Function CellControl(ByVal name As String) As Object
        Return Me.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase).GetValue(Me, Nothing)
    End Function

End Class
