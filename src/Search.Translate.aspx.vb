' Localizes the Search page by setting the caption of each label, button, link and list item from
' application-wide state. Translate builds each lookup key from the session's language value, a
' space and an English phrase, then reads that key from Application. The strings must therefore
' already be loaded there under that naming scheme before Translate runs. It only writes Text
' properties and reads no database or request data.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

Partial Public Class Search
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session("Language") is read again for every control, so the language in effect when
    ''' Translate is called decides every caption. With Session("Language") = "Spanish", the first
    ''' lookup is Application("Spanish Incident Search"). If the session value is Nothing, VB
    ''' concatenation treats it as an empty string, which gives keys such as " Incident Search".
    ''' </summary>
    Public Sub Translate()
        ' Application.Item returns Object, so assigning it to Text relies on implicit conversion
        ' with Option Strict off. A key that is absent from Application state returns Nothing.
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Incident Search")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        IncidentIDLabel.Text = Application.Item(Session("Language") & " Incident")
        ImpactedAreasButton.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        IncidentIDLabel.Text = Application.Item(Session("Language") & " Incident ID")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        AssignedToLabel1.Text = Application.Item(Session("Language") & " Assigned Group")
        ContactLabel.Text = Application.Item(Session("Language") & " Contact")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        LastNameLabel.Text = Application.Item(Session("Language") & " Last Name")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        StatusLabel1.Text = Application.Item(Session("Language") & " Status")
        StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
        EndDateLabel.Text = Application.Item(Session("Language") & " End Date")
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        SelectCriteriaLabel.Text = Application.Item(Session("Language") & " Select Criteria")
        Label1.Text = Application.Item(Session("Language") & " Date Range")
        ' The four tier labels get generic captions, Tier 1 to Tier 4, from the translation table
        ' rather than the product, version, platform and database wording of their control IDs.
        ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        QuickTicket.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        QuickSearch.Text = Application.Item(Session("Language") & " Search")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        SaveCriteria.Text = Application.Item(Session("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        ' List items are indexed by position, so LogicalOperator must hold at least two items,
        ' with And first and Or second. Fewer items throw ArgumentOutOfRangeException.
        LogicalOperator.Items(0).Text = Application.Item(Session("Language") & " And")
        LogicalOperator.Items(1).Text = Application.Item(Session("Language") & " Or")
        NotOperator.Text = Application.Item(Session("Language") & " Not")
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")
        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        Label2.Text = Application.Item(Session("Language") & " Request Fields")
        Incident.Text = Application.Item(Session("Language") & " Incident")
        Worklog.Text = Application.Item(Session("Language") & " Worklog")
        Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Label3.Text = Application.Item(Session("Language") & " Field Value")
        ' KeywordSearchType must hold at least three items in the order Summary, Resolution,
        ' Worklog, or the captions land on the wrong entries or the indexing throws.
        KeywordSearchType.Items(0).Text = Application.Item(Session("Language") & " Summary")
        KeywordSearchType.Items(1).Text = Application.Item(Session("Language") & " Resolution")
        KeywordSearchType.Items(2).Text = Application.Item(Session("Language") & " Worklog")
        ExportToExcel.Text = Application.Item(Session("Language") & " Export to Excel")
    End Sub
End Class
