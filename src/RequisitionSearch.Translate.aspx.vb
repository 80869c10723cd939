' Sets the page's visible captions to the session's language by reading translated strings from
' application state, keyed by the language name joined to a fixed English phrase. The session
' language must be set before Translate runs. Application state must already hold an entry for
' each key, since the lookups only read it.
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Class RequisitionSearch
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Each key is built as Session("Language") &amp; " &lt;phrase&gt;", so a language value of
    ''' "French" looks up "French Search" for the search button. A key absent from application state
    ''' returns Nothing.
    ''' </summary>
    Private Sub Translate()

        ' If Session("Language") is Nothing, VB concatenation treats it as an empty string, so the
        ' key becomes " Requisition Search" with its leading space.
        QuickSearchLabel.Text = Application(Session("Language") & " Requisition Search")
        SearchButton.Text = Application(Session("Language") & " Search")
        Incident.Text = Application(Session("Language") & " Requisition")
        ImpactedAreasButton.Text = Application(Session("Language") & " Purchase Orders")

        Worklog.Text = Application(Session("Language") & " Worklogs")
        Resolution.Text = Application(Session("Language") & " Approvals")
        Attachments.Text = Application(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application(Session("Language") & " Associations")

        LastNameLabel.Text = Application(Session("Language") & " Last Name")
        IncidentIDLabel.Text = Application(Session("Language") & " Requisition ID")

        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        AssignedToLabel1.Text = Application(Session("Language") & " Assigned Group")
        ContactLabel.Text = Application(Session("Language") & " Contact")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        StatusLabel1.Text = Application(Session("Language") & " Status")
        SortByLabel.Text = Application(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application(Session("Language") & " Sort Order")
        Label1.Text = Application(Session("Language") & " Date Range")
        StartDateLabel.Text = Application(Session("Language") & " Start Date")
        EndDateLabel.Text = Application(Session("Language") & " End Date")
        ' LogicalOperator's items are addressed by position: the first must be the And choice and
        ' the second the Or choice. A list with fewer than two items throws here.
        LogicalOperator.Items(0).Text = Application(Session("Language") & " And")
        LogicalOperator.Items(1).Text = Application(Session("Language") & " Or")
        NotOperator.Text = Application(Session("Language") & " Not")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Requisition Console")
        LinkButton2.Text = Application(Session("Language") & " My Requisitions")
        LinkButton1.Text = Application(Session("Language") & " My Pending Requisitions")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application(Session("Language") & " Start New Requisition")
        ' QuickSearch reuses the " Search" key from SearchButton, so both controls always show the
        ' same caption.
        QuickSearch.Text = Application(Session("Language") & " Search")
        ClearButton.Text = Application(Session("Language") & " Clear")
        Logout.Text = Application(Session("Language") & " Logout")


    End Sub
End Class
