' Runs the schedule page's delete confirmation and its navigation buttons. Yes_Click deletes the
' current schedule row through a late-bound "EasyAccess.biz" object, then clears and rebinds the
' form. Both Yes and No end by re-enabling the Delete button and disabling the Yes/No pair. Most
' navigation handlers call SaveDirtyData before redirecting, while CreateNewSoftware,
' CreateNewComponent and ClearSchedule call ClearDirtyData instead. Errors are trapped only when
' Session("Tracing") is "False"; otherwise they propagate.
Imports System.Data.OleDb


Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' With tracing on, no handler is installed, so a failure surfaces instead of jumping to
        ' the reset at ErrorHandler.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim GetData As String, tmprst As New ADODB.Recordset, Where As String
        Dim objBiz As Object
        Dim DeleteOK As String
        Dim ScheduleID As Long

        ' If DBID.Text does not parse, ScheduleID stays 0 and the filter becomes "ScheduleID = 0";
        ' for example, "42" gives "ScheduleID = 42". Parsing to Long keeps the filter numeric.
        Long.TryParse(DBID.Text, ScheduleID)
        Where = "ScheduleID = " & ScheduleID

        objBiz = CreateObject("EasyAccess.biz")
        ' The delete receives the table name, the filter and the caller's login type, login ID and
        ' session ID.
        DeleteOK = objBiz.EADelete("Schedule", Where, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        ' The form is cleared and the grid rebound so the deleted row no longer appears.
        Clear_Info()
        BindData()

        ' The caption key is the session language followed by " Save", looked up in application
        ' state.
        SaveSchedule.Text = Application.Item(Session("Language") & " Save")

' No Exit Sub comes before this label, so a successful delete also runs the reset below. A trapped
' error lands here too.
ErrorHandler:

        RemoveSchedule.Text = Application.Item(Session("Language") & " Delete")

        RemoveSchedule.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' Cancels the confirmation with the same reset that ends Yes_Click, without deleting anything.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        RemoveSchedule.Text = Application.Item(Session("Language") & " Delete")

        RemoveSchedule.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' If an error is trapped, the function returns this web server's time, so the caller never
    ''' gets DateTime's default value in place of the server time.
    ''' </summary>
    Function GetServerTime() As DateTime
        ' With tracing on, a failure in the business object throws instead of falling back to Now.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objserv As Object

        objserv = CreateObject("EasyAccess.biz")
        ' Assigning to the function name sets the return value, and Exit Function then skips the
        ' Now fallback.
        GetServerTime = objserv.GetServerTime()
        objserv = Nothing

        Exit Function

ErrorHandler:
        Return Now

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        ' The console page's address comes from Session("ConsolePage").
        Response.Redirect(Session("ConsolePage"))
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAttachments.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub ChangeMyProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeMyProfile.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()

        ' Removes the lock and highlight keys so Software.aspx starts with no earlier selection.
        ' Remove followed by Add replaces any existing StartNewSoftware value with "True".
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")


        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")

        ' The record tabs are disabled because no software record exists yet in new-record mode.
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Me.Audit.Enabled = False

        Session.Remove("SoftwareHighlightedComponentID")

        Response.Redirect("Software.aspx")

        Exit Sub

ErrorHandler:

    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Pending edits are discarded rather than saved before leaving for the components page.
        ClearDirtyData()
        Response.Redirect("SoftwareComponents.aspx")
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub ClearSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSchedule.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Clears the form and the dirty-data state, then reloads this page fresh.
        Clear_Info()
        ClearDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
        Exit Sub

ErrorHandler:
    End Sub

End Class
