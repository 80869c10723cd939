' Localizes the Project page by setting the Text of its labels, tabs, buttons and links from
' strings held in application state. Each lookup key is the session's language name, a space, and
' a fixed English caption. Those strings must already be loaded into application state under
' exactly those keys before Translate runs. The method reads nothing else and returns nothing. It
' only overwrites control captions, so calling it again after the session language changes
' relabels the page.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports RKLib.ExportData
Imports Microsoft.Reporting.WebForms

Partial Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds each key by appending a space and an English caption to Session("Language"). For a
    ''' session language of "French", the Save button reads the entry stored as "French Save". If
    ''' Session("Language") is Nothing, the &amp; operator treats it as an empty string, so the key
    ''' becomes " Save".
    ''' </summary>
    Private Sub Translate()
        ' HttpApplicationState returns Nothing for an absent key, so a missing translation leaves
        ' a control without its caption instead of raising an error.
        ProjectLabel.Text = Application.Item(Session("Language") & " Project")
        DBIDLabel.Text = Application.Item(Session("Language") & " DBID")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ' ProjectButton reads the same " Project" key as ProjectLabel, so both always show one
        ' string. Giving the button a different caption needs a new key.
        ProjectButton.Text = Application.Item(Session("Language") & " Project")
        Resources.Text = Application.Item(Session("Language") & " Resources")
        Phases.Text = Application.Item(Session("Language") & " Phases")
        Items.Text = Application.Item(Session("Language") & " Items")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Dependencies.Text = Application.Item(Session("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session("Language") & " Tracking")
        ' From here on, control names and captions do not line up. BackupAssetIDLabel shows
        ' Status, TagNumberLabel shows Project Owner, ModelNumberLabel shows Project Manager, and
        ' MfgLabel shows Steering Committee. Locate a caption by its key text, not by the control
        ' name.
        BackupAssetIDLabel.Text = Application.Item(Session("Language") & " Status")
        ProjectNameLabel.Text = Application.Item(Session("Language") & " Project Name")
        TagNumberLabel.Text = Application.Item(Session("Language") & " Project Owner")
        ModelNumberLabel.Text = Application.Item(Session("Language") & " Project Manager")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        MfgLabel.Text = Application.Item(Session("Language") & " Steering Committee")
        Label1.Text = Application.Item(Session("Language") & " Location")
        ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        ' OwnershipTypeLabel carries the SLA caption.
        OwnershipTypeLabel.Text = Application.Item(Session("Language") & " SLA")
        GeneralInformationLabel.Text = Application.Item(Session("Language") & " General Information")
        Label2.Text = Application.Item(Session("Language") & " Project Players")
        AvailabilityDateLabel.Text = Application.Item(Session("Language") & " Actual Start")
        Label3.Text = Application.Item(Session("Language") & " Project Type")
        ReturnDateLabel.Text = Application.Item(Session("Language") & " Actual End")
        DisposalDateLabel.Text = Application.Item(Session("Language") & " Deadline")
        AuditDateLabel.Text = Application.Item(Session("Language") & " Audit Date")
        ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        DeployedDateLabel.Text = Application.Item(Session("Language") & " Proposed End")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        Tier1Label.Text = Application.Item(Session("Language") & " Tier 1")
        Tier2Label.Text = Application.Item(Session("Language") & " Tier 2")
        Tier3Label.Text = Application.Item(Session("Language") & " Tier 3")
        Tier4Label.Text = Application.Item(Session("Language") & " Tier 4")
        Save.Text = Application.Item(Session("Language") & " Save")
        Clear.Text = Application.Item(Session("Language") & " Clear")
        Delete.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        DateInformationLabel.Text = Application.Item(Session("Language") & " Project Dates")
        IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")
        AssetCategorizationLabel.Text = Application.Item(Session("Language") & " Project Categorization")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Proposed Start")
        ' LinkButton1 uses the full phrase " Priority 1 Incidents" as its key, which is separate
        ' from the " Priority" key read by PriorityLabel.
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        AvailabilityDateLabel.Text = Application.Item(Session("Language") & " Actual Start")
        ' Label4 shows the Comments caption. Numbered Label controls can only be identified by the
        ' key they read.
        Label4.Text = Application.Item(Session("Language") & " Comments")
    End Sub


End Class
