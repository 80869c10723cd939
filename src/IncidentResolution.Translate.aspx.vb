' Navigation and localization handlers for the incident resolution page. Most navigation buttons
' first save pending edits with SaveDirtyData and then redirect, while StartNewIncident discards
' them with ClearDirtyData. Some handlers leave string flags in session state for the page they
' redirect to. Translate fills control captions from application-level strings for the session's
' language. LoadToolTip sets a tooltip and heading only when the language is English.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        ' When Session("Tracing") is exactly "False", any runtime error jumps to Cleanup and the
        ' handler ends quietly. With any other value, errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo Cleanup
        ' Edits are saved before leaving the page, because the redirect abandons this page's
        ' state.
        SaveDirtyData()
        Response.Redirect("Worklog.aspx")
Cleanup:
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then On Error GoTo Cleanup
        SaveDirtyData()
        Response.Redirect("Incident.aspx")
Cleanup:
    End Sub

    Private Sub Priority1Incidents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Priority1Incidents.Click
        If Session("Tracing") = "False" Then On Error GoTo Cleanup
        SaveDirtyData()
        ' Both redirect flags are written, so a value left from an earlier visit cannot carry
        ' over. The flags are the strings "True" and "False", not Booleans.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        ' Drops any SearchDatagridPage value kept in session from an earlier use of the search
        ' page.
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
Cleanup:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo Cleanup
        ' Pending edits are cleared rather than saved, since the user is starting over with a new
        ' incident.
        ClearDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
Cleanup:
    End Sub

    ''' <summary>
    ''' Each lookup key is the session language, a space, and the English caption. For example, a
    ''' language of "English" gives "English Search". A key that is absent from Application returns
    ''' Nothing.
    ''' </summary>
    Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Incident.Text = Application.Item(Session("Language") & " Incident")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        AuditButton.Text = Application.Item(Session("Language") & " Audit")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        Priority1Incidents.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        MyProblemRequests.Text = Application.Item(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        WorkAroundLabel.Text = Application.Item(Session("Language") & " Workaround")
        WorkaroundDeterminedLabel.Text = Application.Item(Session("Language") & " Workaround Date")
        ' CommentLabel uses the same " Resolution" string as ResolutionButton, so both always show
        ' the same caption.
        CommentLabel.Text = Application.Item(Session("Language") & " Resolution")
        ResolutionDateLabel.Text = Application.Item(Session("Language") & " Resolution Date")
        ResolutionDetailsLabel.Text = Application.Item(Session("Language") & " Resolution Details")
        RootCauseLabel.Text = Application.Item(Session("Language") & " Root Cause")
        ClosureSourceLabel.Text = Application.Item(Session("Language") & " Closure Source")
        KnownErrorCreatedLabel.Text = Application.Item(Session("Language") & " Known Error Created")
        KnowledgebaseEntryLabel.Text = Application.Item(Session("Language") & " Knowledgebase")
        DurationLabel1.Text = Application.Item(Session("Language") & " Duration")
        AddResolution.Text = Application.Item(Session("Language") & " Save")
        Label1.Text = Application.Item(Session("Language") & " Status")
        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")
        SaveAndResolveIncident.Text = Application.Item(Session("Language") & " Save and Resolve Incident")
        SaveAndCloseIncident.Text = Application.Item(Session("Language") & " Save and Close Incident")
    End Sub

    ''' <summary>
    ''' Only English gets a tooltip and heading here. For other languages these controls keep
    ''' whatever text they already had.
    ''' </summary>
    Sub LoadToolTip()
        If Session("Language") = "English" Then
            WorklogDate.ToolTip = "Please enter the date the work was performed"
            ' The heading appends the incident ID stored in session under RecordLockIncidentID.
            WorklogLabel.Text = "Resolution for Incident " & Session("RecordLockIncidentID")
        End If
    End Sub

    ''' <summary>
    ''' This handler and Approvals_Click redirect directly. They do not call SaveDirtyData and do
    ''' not set up the Tracing error trap.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub
End Class
