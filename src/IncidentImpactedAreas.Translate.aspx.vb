' Localizes the captions of an incident impacted-areas page and handles three of its navigation
' buttons. Translate gives each button, label and link a phrase looked up in application state,
' keyed by the session's language name followed by the English phrase. The click handlers send the
' browser to another page with Response.Redirect.
Partial Class IncidentImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the designer initialization on the page's Init event, before Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Each key is the session language, a space, then the English text. With language "French",
    ''' the Search button reads Application("French Search"). A key that is not stored yields
    ''' Nothing.
    ''' </summary>
    Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Search")
        IncidentButton.Text = Application(Session("Language") & " Incident")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        ResolutionButton.Text = Application(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        SaveImpactedArea.Text = Application(Session("Language") & " Save Impacted Area")
        ClearImpactedArea.Text = Application(Session("Language") & " Clear Impacted Area")
        DeleteImpactedArea.Text = Application(Session("Language") & " Delete Impacted Area")
        ' The confirmation buttons use the same key pattern, with the keys "<language> Yes" and
        ' "<language> No".
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        IdentificationLabel.Text = Application(Session("Language") & " Identification")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application(Session("Language") & " Business Unit")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        StatusLabel.Text = Application(Session("Language") & " Status")
        DescriptionLabel.Text = Application(Session("Language") & " Description")
        ' The console, account and incident navigation controls follow the same scheme.
        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
        NewIncidentRequests.Text = Application(Session("Language") & " Start New Incident")
        MyOpenIncidents.Text = Application(Session("Language") & " My Open Incidents")
        Approvals.Text = Application(Session("Language") & " Approvals")
        ' The key phrase need not match the control name: the Attributes control shows the
        ' "Request Fields" phrase.
        Attributes.Text = Application(Session("Language") & " Request Fields")
    End Sub

    ''' <summary>
    ''' Response.Redirect with one argument ends the current response, so no code placed after it
    ''' would run.
    ''' </summary>
    Private Sub Attributes_Click(sender As Object, e As EventArgs) Handles Attributes.Click


        Response.Redirect("IncidentAttributes.aspx")

    End Sub

    ''' <summary>
    ''' Goes to the approvals page for incidents.
    ''' </summary>
    Private Sub Approvals_Click(sender As Object, e As EventArgs) Handles Approvals.Click


        Response.Redirect("IncidentApprovals.aspx")

    End Sub

    ''' <summary>
    ''' Goes to the help console.
    ''' </summary>
    Private Sub HelpLink_Click(sender As Object, e As EventArgs) Handles HelpLink.Click


        Response.Redirect("HelpConsole.aspx")

    End Sub



End Class
