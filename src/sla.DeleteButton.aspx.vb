' Handles the clear and delete actions of the SLA edit page. Deleting takes two steps:
' DeleteSLA_Click checks that a non-default SLA is loaded and switches to a confirmation state,
' then Yes_Click or No_Click finishes it. Yes_Click deletes the SLA row, its holidays and its
' attachment rows through a late-bound EasyAccess.biz component, may write an audit record,
' removes the attachment folder, and resets the form. Clearing and a finished delete both drop the
' record-lock, page-index and highlight session keys and redirect to SLA.aspx. CheckCriteria hands
' criteria text to the same component for checking.
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.math

Partial Public Class sla
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Resets the fields to the same defaults the delete uses (09:00 to 17:00, Monday to Friday)
    ''' and disables holiday editing until an SLA is loaded.
    ''' </summary>
    Private Sub ClearSLAInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearSLAInfo.Click
        StartCriteria.Text = ""
        EndCriteria.Text = ""
        Measurement.Text = ""

        ' Only the first module item's text is blanked; the other items stay.
        EAModule.Items(0).Text = " "
        Holidays.Items.Clear()
        Holiday.Text = ""
        Description.Text = ""
        Enabled.SelectedIndex = 0
        Name.Text = ""
        ' Captions are looked up in the per-language Application("Item") table, keyed by the
        ' language plus a phrase.
        SaveSLA.Text = Application("Item")(Session("Language") & " Save")
        dbid.Text = ""
        StartTime.Text = "09:00"
        EndTime.Text = "17:00"

        Monday.Checked = True
        Tuesday.Checked = True
        Wednesday.Checked = True
        Thursday.Checked = True
        Friday.Checked = True
        Saturday.Checked = False
        Sunday.Checked = False

        Holiday.Enabled = False
        Holidays.Enabled = False
        Description.Enabled = False
        AddHoliday.Enabled = False
        DeleteHoliday.Enabled = False
        Name.Enabled = True

        ' Dropping these keys forgets the locked record and the saved grid page, so the reloaded
        ' page starts unselected on page one.
        Session.Remove("RecordLockSLAID")
        Session.Remove("SLAPageIndex")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedSLAID")

        Response.Redirect("SLA.aspx")

    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' When tracing is not "False", errors are raised instead of caught. When it is "False",
        ' any failure jumps to the handler, which reports it and ends the delete at that step.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim SLAID As Long
        ' An empty or non-numeric id ends the click without deleting anything.
        If Not Long.TryParse(dbid.Text, SLAID) Then Exit Sub
        Dim UNC As String

        Dim EA As Object
        ' Each call creates a new component instance and releases it after one call.
        EA = CreateObject("EasyAccess.biz")

        Dim EAresult As Object
        EAresult = EA.EADelete("SLA", "SLAID = " & dbid.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing

        EA = CreateObject("EasyAccess.biz")
        ' Holidays share the SLAID key, so they are removed by the same condition.
        EAresult = EA.EADelete("SLAHolidays", "SLAID = " & dbid.Text, _
        Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing

        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots and only the first six are filled, each with a "Field =
            ' value" fragment; single quotes in the login id are doubled so it fits inside its
            ' quoted value.
            Dim AuditValues(255) As Object
            AuditValues(0) = "ID = " & dbid.Text
            AuditValues(1) = "AuditField = 'Delete SLA'"
            AuditValues(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditValues(3) = "Action = 'Delete'"
            AuditValues(4) = "EAModule = 'SLA'"
            Dim dtNow As Date = Now()
            ' The parts are not zero-padded, so 9:05:07 is written as 9:5:7.
            AuditValues(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            EA = CreateObject("EasyAccess.biz")
            Dim Auditing As Object
            Auditing = EA.EASave("Audit", "AuditID", AuditValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EA = Nothing
        End If

        EA = CreateObject("EasyAccess.biz")
        EAresult = EA.EADelete("Attachments", "EAModule = 'SLA' And EAModuleID = " & dbid.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing
        UNC = Session("AttachmentUNC")

        ' From here on errors are ignored, so a missing folder or locked file does not stop the
        ' form reset.
        On Error Resume Next
        ' The folder is the share plus "SLA" plus the id, and a separator is added only when it is
        ' missing; C:\att and id 7 both give C:\att\SLA7.
        If Right(UNC, 1) = "\" Then
            UNC = UNC & "SLA" & dbid.Text
        Else
            UNC = UNC & "\" & "SLA" & dbid.Text
        End If

        ' The files go first because RmDir removes only an empty folder.
        Kill(UNC & "\*.*")
        RmDir(UNC)

        'Clear form
        dbid.Text = ""
        StartCriteria.Text = ""
        EndCriteria.Text = ""
        Measurement.Text = ""

        EAModule.Items(0).Text = " "
        Holidays.Items.Clear()
        Holiday.Text = ""
        Description.Text = ""
        Enabled.SelectedIndex = 0
        Name.Text = ""

        StartTime.Text = "09:00"
        EndTime.Text = "17:00"

        Monday.Checked = True
        Tuesday.Checked = True
        Wednesday.Checked = True
        Thursday.Checked = True
        Friday.Checked = True
        Saturday.Checked = False
        Sunday.Checked = False

        SaveSLA.Text = Application("Item")(Session("Language") & " Save")

        ' Puts back the Delete state that DeleteSLA_Click changed for confirmation.
        DeleteSLA.Text = Application("Item")(Session("Language") & " Delete")
        DeleteSLA.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Holiday.Enabled = False
        Holidays.Enabled = False
        Description.Enabled = False
        AddHoliday.Enabled = False
        DeleteHoliday.Enabled = False

        Session.Remove("RecordLockSLAID")
        Session.Remove("SLAPageIndex")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedSLAID")

        Response.Redirect("SLA.aspx")
        Exit Sub
' A caught error is reported and Delete is rearmed; earlier deletions stay in place.
ErrorHandler:
        ' Double quotes become single quotes and line breaks become spaces, so the message stays
        ' one string literal in the client-side MsgBox.
        ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & " " & Chr(34) & " " & Replace(Replace(Err.Description, Chr(34), "'"), vbCrLf, " ") & " " & Chr(34) & ", vbExclamation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
        DeleteSLA.Text = Application("Item")(Session("Language") & " Delete")
        DeleteSLA.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    ''' <summary>
    ''' Returns the component's answer, or False when an error is caught, because nothing is
    ''' assigned before the jump.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim EA As Object
        EA = CreateObject("EasyAccess.biz")

        CheckCriteria = EA.CheckCriteria(EAModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing

' The normal path also reaches this label and simply returns.
ErrorHandler:
    End Function

    Private Sub DeleteSLA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteSLA.Click

        ' An empty id means no SLA is loaded.
        If dbid.Text = "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & " " & Chr(34) & " " & Application("Item")(Session("Language") & " Please select a SLA to delete.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If

        ' The SLA named exactly "Default SLA" cannot be deleted.
        If Name.Text = "Default SLA" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & " " & Chr(34) & " " & Application("Item")(Session("Language") & " You cannot delete the Default SLA.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If

        ' Enters confirmation: Delete is disabled and Yes/No are enabled until one of them is
        ' clicked.
        DeleteSLA.Text = Application("Item")(Session("Language") & " Are you sure?")
        DeleteSLA.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    ''' <summary>
    ''' Cancels the confirmation without deleting anything.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteSLA.Text = Application("Item")(Session("Language") & " Delete")
        DeleteSLA.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub
End Class
