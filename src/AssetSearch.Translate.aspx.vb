' Sets the search page's visible captions for the user's language and adds English hover tips.
' Translate builds each key from Session("Language"), a space and an English phrase, then reads
' that key from application state into a control's Text. A missing key returns Nothing, so that
' control shows no caption. LoadToolTips works only for English; every other language keeps the
' tooltips the controls already have. Both methods depend on Session("Language") holding the
' current language name.
Imports System.Data.SqlClient

Partial Public Class AssetSearch
    Inherits System.Web.UI.Page

    Private Sub Translate()

        ' With Language set to "English", the key read here is "English Asset Search".
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Asset Search")

        SearchButton.Text = Application.Item(Session("Language") & " Search")

        Asset.Text = Application.Item(Session("Language") & " Asset")

        Components.Text = Application.Item(Session("Language") & " Components")

        Attributes.Text = Application.Item(Session("Language") & " Attributes")

        Finances.Text = Application.Item(Session("Language") & " Finances")

        Attachments.Text = Application.Item(Session("Language") & " Attachments")

        Associations.Text = Application.Item(Session("Language") & " Associations")

        Audit.Text = Application.Item(Session("Language") & " Audit")

        Schedule.Text = Application.Item(Session("Language") & " Schedule")

        ' Reuses the " Asset" key from the Asset tab above, so the field label and the tab always
        ' show the same word.
        AssetIDLabel.Text = Application.Item(Session("Language") & " Asset")

        ClassLabel.Text = Application.Item(Session("Language") & " Class")

        TypeLabel.Text = Application.Item(Session("Language") & " Type")

        SerialNumberLabel.Text = Application.Item(Session("Language") & " Serial Number")

        ' Label1 is captioned from the " Location" key. Its name doesn't show that, so check the
        ' key before changing it.
        Label1.Text = Application.Item(Session("Language") & " Location")

        OwnerLabel.Text = Application.Item(Session("Language") & " Assigned To")

        StatusLabel2.Text = Application.Item(Session("Language") & " Status")

        SupplierLabel.Text = Application.Item(Session("Language") & " Supplier")

        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")

        CommentLabel.Text = Application.Item(Session("Language") & " Comment")

        BackupAssetIDLabel.Text = Application.Item(Session("Language") & " Backup AssetID")

        AssetNameLabel.Text = Application.Item(Session("Language") & " Asset Name")

        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Received Date")

        DeployedDateLabel.Text = Application.Item(Session("Language") & " Deployed Date")

        ' Reads the " Available Date" key, so the caption differs from the control's name.
        ' Renaming either side breaks the link between them.
        SupportDateLabel.Text = Application.Item(Session("Language") & " Available Date")

        ' The criteria label is captioned from the " Free Form SQL" key, matching the SQL
        ' where-clause input it labels.
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Free Form SQL")

        SelectCriteriaLabel.Text = Application.Item(Session("Language") & " Select Criteria")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")

        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")

        HelpLink.Text = Application.Item(Session("Language") & " Help")

        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")

        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")

        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")

        Logout.Text = Application.Item(Session("Language") & " Logout")

        ' Shares the " Search" key with SearchButton, so both buttons show the same text in every
        ' language.
        QuickSearch.Text = Application.Item(Session("Language") & " Search")

        ClearButton.Text = Application.Item(Session("Language") & " Clear")

        ' Label5 and Label3 sit next to the attribute search fields, as their trailing comments
        ' note.
        Label5.Text = Application.Item(Session("Language") & " Attribute") 'Attribute

        Label3.Text = Application.Item(Session("Language") & " Attribute Value") 'Attribute Value

        Licenses.Text = Application.Item(Session("Language") & " Licenses")

    End Sub

    Private Sub LoadToolTips()

        ' The tip texts below are English literals and are not looked up. Any other language, or
        ' an unset session value, fails this test and skips the whole block.
        If Session("Language") = "English" Then

            Me.StatusDropDownList.ToolTip = "Please select the Status"

            Me.QuickSearch.ToolTip = "Click here to perform the Search"
            Me.SearchButton.ToolTip = "Current Page - Search Assets"

            Me.Attachments.ToolTip = "Click here to view Attachments"
            Me.Asset.ToolTip = "Click here to manage Assets"
            Me.Components.ToolTip = "Click here to mange Components"
            Me.Attributes.ToolTip = "Click here to manage Attributes"
            Me.Finances.ToolTip = "Click here to manage Finances"
            Me.Schedule.ToolTip = "Click here to manage Schedules"
            Me.Associations.ToolTip = "Click here to manage Associations"
            Me.Audit.ToolTip = "Click here to view Audit History"

            ' The same text goes on both the free-form box and its label, so hovering either one
            ' explains the where-clause syntax.
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            Me.ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"

            Me.SortBy.ToolTip = "Select which field the Search Results will sort by"
            Me.SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            Me.SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            ' This second assignment to SortByLabel repeats the one just above, so the label keeps
            ' the sort-by text.
            Me.SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            Me.PriorityLabel.ToolTip = "Please select the Priority to search for"
            ' Both date labels and their pickers, SDate and EDate, get matching start or end
            ' wording, so each pair reads the same on hover.
            Me.StartDateLabel.ToolTip = "Please select the Start date to search for"
            Me.EndDateLabel.ToolTip = "Please select the End date to search for "
            Me.SDate.ToolTip = "Please select the Start date to search for"
            Me.EDate.ToolTip = "Please select the End date to search for"
            Me.SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"

            ' The grid's tip tells users that the Asset ID cells work as navigation links.
            Me.DataGrid1.ToolTip = "Click on an Asset ID to go to that Asset"

        End If


    End Sub


End Class
