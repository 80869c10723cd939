' Localises the known-error search page's visible wording according to the language stored in the
' session. LoadToolTip sets fixed English hover text, but only for English sessions. Translate
' sets control captions from Application-state entries whose keys join the session language, a
' space and an English phrase. Both read Session("Language") when they run and write separate
' properties (ToolTip versus Text), so neither depends on the other running first. Both assume the
' page's controls already exist.
Imports System.Data.SqlClient
Imports System.Data.Common
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class KnownErrorSearch
    Inherits System.Web.UI.Page

    'Declaration

    ' ***********************************************************************
    '  Procedure:      LoadToolTips 
    '  Description:    Load In the ToolTips
    ' 
    '  Parameters:     Nothing
    ' 
    '  Returns:        Nothing
    ' 
    '  Notes:          None
    ' 
    '  Revision History:
    '     Date:        Description:
    '     6/14/2006    Created 
    ' **********************************************************************
    Private Sub LoadToolTip()
        ' Any other session language, including a missing one, leaves every tooltip as the markup
        ' set it. Unlike Translate, this method does no per-language lookup, so other languages
        ' get no tooltips from here.
        If (Session("Language") = "English") Then
            KnownErrorID.ToolTip = "Please enter the KnownErrorID"
            QuickSearch.ToolTip = "Click here to perform the Search"
            SearchButton.ToolTip = "Current Page - Search Known Errors"
            KnownError.ToolTip = "Click here to create and update Known Errors"
            Resolution.ToolTip = "Click here to create and update Known Errors"
            Worklog.ToolTip = "Click here to create and update Worklogs"
            Associations.ToolTip = "Click here to view and update Associations"
            Attachments.ToolTip = "Click here to view and update Attachments"
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            SortBy.ToolTip = "Select which field the Search Results will sort by"
            SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            PriorityLabel.ToolTip = "Please select the Priority to search for"
            ' KnownErrorID already received a tooltip at the top of this block. Because this
            ' assignment runs later, its "to search for" wording is the one users actually see.
            KnownErrorID.ToolTip = "Please enter the KnownErrorID to search for"
            AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
            Manager.ToolTip = "Please select the Contact to search for"
            AssignedToLabel1.ToolTip = "Please select the Assigned To Group to search for"
            CompanyLabel.ToolTip = "Please select the Company to search for"
            StatusLabel1.ToolTip = "Please select the Status to search for"
            StartDateLabel.ToolTip = "Please select the Start date to search for"
            EndDateLabel.ToolTip = "Please select the End date to search for "
            SDate.ToolTip = "Please select the Start date to search for"
            EDate.ToolTip = "Please select the End date to search for"
            SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            DataGrid1.ToolTip = "Click on an KnownError ID to go to that KnownError"
            Statusdropdownlist.ToolTip = "Please select the Status"
        End If
    End Sub


    ' ***********************************************************************
    '  Procedure:      Translate 
    '  Description:    Translates text into different languages. 
    ' 
    '  Parameters:     Nothing
    ' 
    '  Returns:        Nothing
    ' 
    '  Notes:          None
    ' 
    '  Revision History:
    '     Date:        Description:
    '     7/27/2006    Created
    ' **********************************************************************
    Private Sub Translate()
        ' Each key is the session language, a space and an English phrase. For example, with
        ' Session("Language") = "French" this reads Application("French Search Known Error"). A
        ' key with no entry returns Nothing, and that is what the caption receives. An unset
        ' language makes the & concatenation build a key that starts with just the space, such as
        ' " Search Known Error".
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Search Known Error")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        KnownError.Text = Application.Item(Session("Language") & " Known Error")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Resolution.Text = Application.Item(Session("Language") & " Resolution")
        StatusLabel1.Text = Application.Item(Session("Language") & " Status")
        KnownErrorIDLabel.Text = Application.Item(Session("Language") & " Known Error ID")
        SortByLabel.Text = Application.Item(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application.Item(Session("Language") & " Sort Order")
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Free Form SQL")
        SelectCriteriaLabel.Text = Application.Item(Session("Language") & " Select Criteria")
        ' CompanyLabel is set again with the same key it got earlier, so this line leaves its
        ' caption unchanged.
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
        EndDateLabel.Text = Application.Item(Session("Language") & " End Date")
        Label1.Text = Application.Item(Session("Language") & " Date Range")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        AssignedToLabel1.Text = Application.Item(Session("Language") & " Group")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        ManagerLabel.Text = Application.Item(Session("Language") & " Manager")
        ' SearchButton repeats its earlier lookup with the identical key, so the result matches
        ' the first assignment.
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ' QuickSearch and SearchButton share the " Search" entry. Changing that one Application
        ' value retitles both buttons together.
        QuickSearch.Text = Application.Item(Session("Language") & " Search")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        SaveCriteria.Text = Application.Item(Session("Language") & " Save Criteria")
        No.Text = Application.Item(Session("Language") & " No")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledge")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        StartNewKnownError.Text = Application.Item(Session("Language") & " Create Known Error")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Known Errors")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        ' Knowledgebase was already given the " Search Knowledge" entry above. This later
        ' assignment replaces it, so the " Search Knowledgebase" entry is the caption actually
        ' shown.
        Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ' Items are addressed by position, so the list must hold at least two entries, with And
        ' first and Or second. With fewer items the indexer throws ArgumentOutOfRangeException.
        ' Reordering the items would put the wrong caption on each one.
        LogicalOperator.Items(0).Text = Application.Item(Session("Language") & " And")
        LogicalOperator.Items(1).Text = Application.Item(Session("Language") & " Or")
        NotOperator.Text = Application.Item(Session("Language") & " Not")
    End Sub

End Class
