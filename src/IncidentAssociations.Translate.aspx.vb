' Localizes the captions on the incident associations page and handles three buttons that navigate
' away from it. Translate reads the user's language from session state. For each control it looks
' up a caption in application state under a key built from that language, a space and an English
' phrase. The application-level table must therefore hold such keys before the method runs. The
' click handlers send the browser to the attributes, approvals and help pages and share no state
' with Translate.
Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each assignment rebuilds its key from the session's Language value, so calling this again
    ''' after the language changes relabels the whole page. For example, with Language set to
    ''' French, the Search button reads the entry stored under "French Search". A phrase missing
    ''' from the application table gives that caption Nothing.
    ''' </summary>
    Public Sub Translate()
        IncidentSearch.Text = Application.Item(Session.Item("Language") & " Search")
        IncidentButton.Text = Application.Item(Session.Item("Language") & " Incident")
        ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session.Item("Language") & " Resolution")
        Attach.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CurrentAssocationsLabel.Text = Application.Item(Session.Item("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session.Item("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session.Item("Language") & " Associated To")
        Label1.Text = Application.Item(Session.Item("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        Label2.Text = Application.Item(Session.Item("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ' The title and the body label share the Search Criteria phrase, and Search, Yes and No
        ' are also each reused by two controls. Editing one of those entries therefore changes
        ' every control bound to it.
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session.Item("Language") & " Module")
        Label3.Text = Application.Item(Session.Item("Language") & " Select Criteria")
        Search.Text = Application.Item(Session.Item("Language") & " Search")
        AddAssociation.Text = Application.Item(Session.Item("Language") & " Add Association")
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        SaveCriteria.Text = Application.Item(Session.Item("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        DeleteCriteriaNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteCriteriaYes.Text = Application.Item(Session.Item("Language") & " Yes")
        ClearAssociation.Text = Application.Item(Session.Item("Language") & " Clear")
        Approvals.Text = Application.Item(Session.Item("Language") & " Approvals")
        Attributes.Text = Application.Item(Session.Item("Language") & " Request Fields")
    End Sub

    Private Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click
        ' Response.Redirect called without a second argument ends the current request, so any code
        ' placed after it in this handler would not run.
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    ''' <summary>
    ''' Help always goes to the same console page whatever the session language; only the link's
    ''' caption is localized.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
