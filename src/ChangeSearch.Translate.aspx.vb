' Sets the captions and hover help of the change search page's controls. LoadToolTip gives them
' fixed English tooltips, while Translate looks up each caption in application state under a key
' built from the session's language value, a space and an English phrase. The two methods share
' nothing but the page's controls. Within each method, a control that is assigned more than once
' keeps its last value, so the order of the statements decides what the user sees. Both methods
' are private, so only code of this page class can run them.
Partial Class ChangeSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Tooltips are plain English literals and are not looked up by language, so they stay the same
    ''' whatever captions Translate shows. Several controls are set twice in this method, and the
    ''' later line wins. SearchButton ends with "Click here to Search for Changes.", and
    ''' PriorityLabel, AssignedToLabel, EndDateLabel and StartDateLabel end with the "Click here..."
    ''' texts further down. Editing only the first assignment of these has no visible effect.
    ''' </summary>
    Private Sub LoadToolTip()
        Me.QuickSearch.ToolTip = "Click here to perform the Search"
        Me.SearchButton.ToolTip = "Current Page - Search Incidents"
        Me.AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
        Me.SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
        Me.ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
        Me.SortBy.ToolTip = "Select which field the Search Results will sort by"
        Me.SortByLabel.ToolTip = "Select which field the Search Results will sort by"
        Me.SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
        Me.SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
        Me.PriorityLabel.ToolTip = "Please select the Priority to search for"
        Me.AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
        Me.StartDateLabel.ToolTip = "Please select the Start date to search for"
        Me.EndDateLabel.ToolTip = "Please select the End date to search for "
        Me.SDate.ToolTip = "Please select the Start date to search for"
        Me.EDate.ToolTip = "Please select the End date to search for"
        Me.SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
        Me.SearchButton.ToolTip = "Click here to Search for Changes."

        ' These buttons each open one area of a single change, and each tooltip names that area.
        Me.Change.ToolTip = "Click here to Create/View/Modify/Delete Changes."
        Me.ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
        Me.Tasks.ToolTip = "Click here to Create/View/Modify/Delete  Tasks for this Change."
        Me.Approvals.ToolTip = "Click here to Create/View/Modify/Delete Approvals for this Change."
        Me.Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Change."
        Me.Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Change."
        Me.Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Change."
        Me.Attachments.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Change."
        Me.Audit.ToolTip = "Click here to View the Audit history for this Change."

        ' The user sees ProductLabel, VersionLabel, Platformlabel and DatabaseLabel as Tier1 to
        ' Tier4, which matches the captions Translate gives them.
        Me.ProductLabel.ToolTip = "Click here to select the Tier1 for a Change"
        Me.VersionLabel.ToolTip = "Click here to select the Tier2 for a Change"
        Me.Platformlabel.ToolTip = "Click here to select the Tier3 for a Change"
        Me.DatabaseLabel.ToolTip = "Click here to select the Tier4 for a Change"
        Me.RiskLabel.ToolTip = "Click here to select the Risk for a Change"
        Me.ImpactLabel.ToolTip = "Click here to select the Impact for a Change"
        Me.PriorityLabel.ToolTip = "Click here to select the Priority for a Change"
        Me.SLALabel.ToolTip = "Click here to select the SLA for a Change"
        Me.AssignedToLabel.ToolTip = "Click here to select the Assigned To for a Change"
        Me.Assign.ToolTip = "Click here to select the Assigned Group for a Change"
        Me.ChangeManagerLabel.ToolTip = "Click here to select the Change Manager for a Change"
        Me.EndDateLabel.ToolTip = "Click here to enter a Completion Date"
        Me.StartDateLabel.ToolTip = "Click here to enter a Start Date"

    End Sub


    ''' <summary>
    ''' Each caption is read as Application(key), where the key is Session("Language") followed by a
    ''' space and the English phrase. For a language value of "French", SearchButton reads the entry
    ''' stored under "French Search". A key with no entry makes the lookup return Nothing, so every
    ''' phrase used here needs an entry for every language the session can hold.
    ''' </summary>
    Private Sub Translate()
        QuickSearchLabel.Text = Application(Session("Language") & " Change Search")
        SearchButton.Text = Application(Session("Language") & " Search")

        Change.Text = Application(Session("Language") & " Change")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
        Tasks.Text = Application(Session("Language") & " Tasks")
        Approvals.Text = Application(Session("Language") & " Approvals")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Finances.Text = Application(Session("Language") & " Finances")

        Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        ClassificationLabel.Text = Application(Session("Language") & " Classification")
        Assignmentlabel.Text = Application(Session("Language") & " Assignment")


        ' The tier captions are split across this block and the next one: ProductLabel is Tier 1,
        ' VersionLabel is Tier 2, Platformlabel is Tier 3, and DatabaseLabel, set below, is Tier
        ' 4.
        ProductLabel.Text = Application(Session("Language") & " Tier 1")
        VersionLabel.Text = Application(Session("Language") & " Tier 2")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        Platformlabel.Text = Application(Session("Language") & " Tier 3")

        SortByLabel.Text = Application(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application(Session("Language") & " Sort Order")
        StartDateLabel.Text = Application(Session("Language") & " Start Date")
        ' EndDateLabel gets the " End Date" entry here, but it is set again from the " Completion
        ' Date" entry further down, and that later value is the one shown. StartDateLabel and
        ' AssignedToLabel are also set twice, both times from the same key.
        EndDateLabel.Text = Application(Session("Language") & " End Date")
        SearchCriteriaLabel.Text = Application(Session("Language") & " Search Criteria")

        DatabaseLabel.Text = Application(Session("Language") & " Tier 4")
        RiskLabel.Text = Application(Session("Language") & " Risk")
        ImpactLabel.Text = Application(Session("Language") & " Impact")
        SLALabel.Text = Application(Session("Language") & " SLA")
        Assign.Text = Application(Session("Language") & " Assigned To Group")
        ChangeManagerLabel.Text = Application(Session("Language") & " Change Manager")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")

        ' The navigation links use the same lookup, so the menu shows only the phrases that have
        ' entries for the current language.
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ChangeConsole.Text = Application(Session("Language") & " Change Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Change Requests")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        StartNewChange.Text = Application(Session("Language") & " New Change Request")
        Logout.Text = Application(Session("Language") & " Logout")

        ' QuickSearch uses the " Search" key, the same one SearchButton uses, so both show the
        ' same caption after this runs.
        QuickSearch.Text = Application(Session("Language") & " Search")
        ClearButton.Text = Application(Session("Language") & " Clear")

        StartDateLabel.Text = Application(Session("Language") & " Start Date")
        EndDateLabel.Text = Application(Session("Language") & " Completion Date")
        StatusLabel1.Text = Application(Session("Language") & " Status")

        ' Attributes reads the plural " Request Fields" entry, which is a different key from the "
        ' Request Field" entry that RequestFieldLabel uses.
        RequestFieldLabel.Text = Application(Session("Language") & " Request Field")
        FieldValueLabel.Text = Application(Session("Language") & " Field Value")
        ContactLabel.Text = Application(Session("Language") & " Contact")
        ChangeIDLabel.Text = Application(Session("Language") & " ChangeID")
        Attributes.Text = Application(Session("Language") & " Request Fields")

    End Sub

End Class
