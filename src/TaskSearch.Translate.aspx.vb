' Sets the task search page's captions and hover tips from the session's chosen language.
' Translate builds each caption key by joining Session("Language"), a space and an English phrase,
' then reads that entry from Application state. LoadToolTip assigns fixed English tooltips, and
' only when the session language is exactly "English". Both read the same session value, so it
' must be set before either runs, and neither takes arguments or returns anything.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class TaskSearch
	Inherits System.Web.UI.Page

       ''' <summary>
       ''' Each key is the language name, a space, then the phrase. With Session("Language") =
       ''' "French", SearchButton reads Application.Item("French Search"). A key with no Application
       ''' entry yields Nothing. If the session value is absent, the &amp; joins it as an empty
       ''' string, so the key becomes " Search".
       ''' </summary>
       Private Sub Translate()
           QuickSearchLabel.Text = Application.Item(Session("Language") & " Task Search")
           SearchButton.Text = Application.Item(Session("Language") & " Search")
           Categorizationlabel.Text = Application.Item(Session("Language") & " Categorization")
           Task.Text = Application.Item(Session("Language") & " Task")
           Change.Text = Application.Item(Session("Language") & " Change")
           Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
           Attachments.Text = Application.Item(Session("Language") & " Attachments")
           Associations.Text = Application.Item(Session("Language") & " Associations")
           Audit.Text = Application.Item(Session("Language") & " Audit")
           ClassificationLabel.Text = Application.Item(Session("Language") & " Classification")
           Assignmentlabel.Text = Application.Item(Session("Language") & " Assignment")
           ' The four tier labels use the keys "Tier 1" to "Tier 4" rather than words matching
           ' their control names, so the translation table must hold those tier keys.
           ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
           VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
           Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
           DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")
           PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
           StatustaskLabel.Text = Application.Item(Session("Language") & " Status")
           SortByLabel.Text = Application.Item(Session("Language") & " Sort By")
           SortOrderLabel.Text = Application.Item(Session("Language") & " Sort Order")
           StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
           EndDateLabel.Text = Application.Item(Session("Language") & " End Date")
           SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Freeform SQL")
           RiskLabel.Text = Application.Item(Session("Language") & " Risk")
           ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
           ImplementorLabel.Text = Application.Item(Session("Language") & " Implementor")
           ImplemenoGroupLabel.Text = Application.Item(Session("Language") & " Implementor Group")
           ImplementorManagerLabel.Text = Application.Item(Session("Language") & " Implementor Manager")
           ' StartDateLabel and EndDateLabel are set here a second time, and these later
           ' assignments win. The end date label therefore shows the "Completion Date" caption,
           ' and the "End Date" entry set above has no lasting effect.
           StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
           EndDateLabel.Text = Application.Item(Session("Language") & " Completion Date")
           MainConsole.Text = Application.Item(Session("Language") & " Main Console")
           ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
           HelpLink.Text = Application.Item(Session("Language") & " Help")
           LinkButton2.Text = Application.Item(Session("Language") & " My Change Requests")
           ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
           ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
           Logout.Text = Application.Item(Session("Language") & " Logout")
           StartNewChange.Text = Application.Item(Session("Language") & " New Change Request")
           ' QuickSearch reuses the " Search" key already read for SearchButton, so one entry
           ' changes both captions.
           QuickSearch.Text = Application.Item(Session("Language") & " Search")
           ClearButton.Text = Application.Item(Session("Language") & " Clear")
       End Sub

       ''' <summary>
       ''' The test is a plain equality against "English". For any other language, or a missing
       ''' session value, the tooltips keep whatever the markup gave them, because no branch handles
       ''' other languages.
       ''' </summary>
       Private Sub LoadToolTip()
           If Session("Language") = "English" Then
               QuickSearch.ToolTip = "Click here to perform the Search"
               SearchButton.ToolTip = "Current Page - Search Tasks"
               ' The criteria box and its label get the same text, so hovering over either one
               ' shows the hint.
               AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
               SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
               ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
               SortBy.ToolTip = "Select which field the Search Results will sort by"
               SortByLabel.ToolTip = "Select which field the Search Results will sort by"
               SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
               SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
               PriorityLabel.ToolTip = "Please select the Priority to search for"
               ImplementorLabel.ToolTip = "Please select the Implementor to search for"
               ' The date labels and the SDate and EDate inputs get matching hints. The end
               ' label's text has a trailing space that its input's text lacks.
               StartDateLabel.ToolTip = "Please select the Start date to search for"
               EndDateLabel.ToolTip = "Please select the End date to search for "
               SDate.ToolTip = "Please select the Start date to search for"
               EDate.ToolTip = "Please select the End date to search for"
               SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
               DataGrid1.ToolTip = "Click on a Task ID to go to that Task"
           End If
       End Sub

End Class
