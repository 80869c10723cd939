' Sets the display text of the project search page's labels, buttons and navigation links to the
' user's language and, for English users, adds hover tooltips. Translate builds each lookup key
' from the session's Language value, a space and an English phrase, then reads the localized
' string from application state, so those strings must already be stored there under matching
' keys. LoadToolTips uses fixed English text instead of a lookup.
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

#Region " Private Sub and Functions "

#Region " Translate "

    ''' <summary>
    ''' Each key is the session language followed by the phrase, so a Language of "English" turns "
    ''' Project Search" into the key "English Project Search"; a key absent from application state
    ''' gives Nothing rather than an error.
    ''' </summary>
    Private Sub Translate()

        ProjectSearchLabel.Text = Application.Item(Session.Item("Language") & " Project Search")
        DBIDLabel.Text = Application.Item(Session.Item("Language") & " DBID")
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Project.Text = Application.Item(Session.Item("Language") & " Project")
        Resources.Text = Application.Item(Session.Item("Language") & " Resources")
        Phases.Text = Application.Item(Session.Item("Language") & " Phases")
        Items.Text = Application.Item(Session.Item("Language") & " Items")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Dependencies.Text = Application.Item(Session.Item("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session.Item("Language") & " Tracking")
        SaveSrchCheckBox.Text = Application.Item(Session.Item("Language") & " Save as default search parameters")
        ProjectNameLabel.Text = Application.Item(Session.Item("Language") & " Project Name")
        ' The text for these two controls comes from the Project Owner and Project Manager keys,
        ' not from keys that match the control names.
        TagNumberLabel.Text = Application.Item(Session.Item("Language") & " Project Owner")
        ModelNumberLabel.Text = Application.Item(Session.Item("Language") & " Project Manager")
        Label5.Text = Application.Item(Session.Item("Language") & " Location")
        MfgLabel.Text = Application.Item(Session.Item("Language") & " Steering Committee")
        ImpactLabel.Text = Application.Item(Session.Item("Language") & " Impact")
        Label8.Text = Application.Item(Session.Item("Language") & " Priority")
        Label6.Text = Application.Item(Session.Item("Language") & " Status")
        Label2.Text = Application.Item(Session.Item("Language") & " Proposed Start") 'ProposedLabel
        AvailabilityDateLabel.Text = Application.Item(Session.Item("Language") & " Actual Start") 'ActualLabel
        Label3.Text = Application.Item(Session.Item("Language") & " Proposed End")
        ReturnDateLabel.Text = Application.Item(Session.Item("Language") & " Actual End")
        DisposalDateLabel.Text = Application.Item(Session.Item("Language") & " Deadline")
        AuditDateLabel.Text = Application.Item(Session.Item("Language") & " Audit Date")
        ImpactLabel.Text = Application.Item(Session.Item("Language") & " Impact")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Freeform SQL")
        ' QuickSearch and SearchButton share the " Search" key, so both show the same localized
        ' word.
        QuickSearch.Text = Application.Item(Session.Item("Language") & " Search")
        ClearButton.Text = Application.Item(Session.Item("Language") & " Clear")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session.Item("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Projects") 'MyOpenItemsLink

    End Sub

#End Region

#Region " LoadToolTips "

	''' <summary>
	''' Tooltips are set only when the session language is exactly "English"; for any other language
	''' the controls keep whatever tooltips they already had, because nothing here clears them.
	''' </summary>
	Private Sub LoadToolTips()

		If Session.Item("Language") = "English" Then

			' Button Tooltips
			QuickSearch.ToolTip = "Click here to perform the Search"
			' The tooltip marks this button as the current page, since the page it belongs to is
			' the project search.
			SearchButton.ToolTip = "Current Page - Search Projects"
			Attachments.ToolTip = "Click here to view Attachments"

			' Label Tooltips
			AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
			' The same hint is placed on the criteria box and on its label, so hovering over
			' either one shows it.
			SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"

			' CheckBox Tooltips
			ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
			SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"

			' DataGrid Tooltips
		    DataGrid1.ToolTip = "Click on a Project Name to view the Project details"

		End If

	End Sub

#End Region

#End Region

End Class
