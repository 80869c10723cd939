' Localizes a project worklog page and keeps its unsaved form input in session state. Translate
' looks up each caption in application state with a key made of the session's language name, a
' space, and an English phrase. LoadToolTips adds help text only for English. SaveDirtyData copies
' the current text fields and list selections into session keys prefixed with ProjectWorklog, so
' the values outlive the current request.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports System.Web
Imports System.Web.UI

Partial Public Class ProjectWorklog
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is read with Application.Item; with the session language set to English, the
    ''' Search button's key is "English Search". A phrase with no entry returns Nothing, and the
    ''' control then shows no text.
    ''' </summary>
    Private Sub Translate()

        Label5.Text = Application.Item(Session.Item("Language") & " WorkLog Details")
        Label1.Text = Application.Item(Session.Item("Language") & " WorkLog ID")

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
        WorkLogDateLabel.Text = Application.Item(Session.Item("Language") & " Date")
        DurationLabel1.Text = Application.Item(Session.Item("Language") & " Hours")
        Label3.Text = Application.Item(Session.Item("Language") & " Resource")
        Label4.Text = Application.Item(Session.Item("Language") & " Rate")
        AssetCategorizationLabel.Text = Application.Item(Session.Item("Language") & " Worklog Categorization")

        ' The first three tier labels reuse the singular Project, Phase and Item phrases, so they
        ' follow the project hierarchy; Tier 4 has its own key.
        Tier1Label.Text = Application.Item(Session.Item("Language") & " Project")
        Tier3Label.Text = Application.Item(Session.Item("Language") & " Item")
        Tier2Label.Text = Application.Item(Session.Item("Language") & " Phase")
        Tier4Label.Text = Application.Item(Session.Item("Language") & " Tier 4")
        CommentLabel.Text = Application.Item(Session.Item("Language") & " Worklog Details")

        ClearWorklog.Text = Application.Item(Session.Item("Language") & " Clear")
        AddWorklog.Text = Application.Item(Session.Item("Language") & " Save")
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Delete")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")

        ReverseWorklogOrder.Text = Application.Item(Session.Item("Language") & " Reverse Worklog Order")

        ' Both labels were already set above. These assignments run later, so CommentLabel ends up
        ' showing the Comment phrase and AssetCategorizationLabel shows Project Categorization;
        ' changing the earlier lines has no visible effect.
        CommentLabel.Text = Application.Item(Session.Item("Language") & " Comment")
        AssetCategorizationLabel.Text = Application.Item(Session.Item("Language") & " Project Categorization")

        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session.Item("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Projects")

    End Sub

    ''' <summary>
    ''' The tooltip text is written directly in English and is set only when the session language
    ''' equals English. Under any other language, or with no language in session, the tooltips keep
    ''' whatever the markup gave them.
    ''' </summary>
    Private Sub LoadToolTips()

        If Session.Item("Language") = "English" Then

            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"

        End If

    End Sub

    ''' <summary>
    ''' Each value is stored by removing its key and then adding it again, so the session holds only
    ''' the latest copy.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("ProjectWorklogWorklogDate")
            Session.Add("ProjectWorklogWorklogDate", WorklogDate.Text)
        End If
        If Not IsNothing(WorklogID.Text) Then
            Session.Remove("ProjectWorklogWorklogID")
            Session.Add("ProjectWorklogWorklogID", WorklogID.Text)
        End If
        If Not IsNothing(WorklogDuration.Text) Then
            Session.Remove("ProjectWorklogWorklogDuration")
            Session.Add("ProjectWorklogWorklogDuration", WorklogDuration.Text)
        End If
        ' List values are saved as the displayed text of the selected entry, not as its Value.
        ' When nothing is selected, SelectedItem is Nothing, the block is skipped, and any entry
        ' stored earlier stays unchanged.
        If Not IsNothing(Resource.SelectedItem) Then
            Session.Remove("ProjectWorklogResource")
            Session.Add("ProjectWorklogResource", Resource.SelectedItem.Text)
        End If
        If Not IsNothing(Rate.SelectedItem) Then
            Session.Remove("ProjectWorklogRate")
            Session.Add("ProjectWorklogRate", Rate.SelectedItem.Text)
        End If
        If Not IsNothing(Tier2.SelectedItem) Then
            Session.Remove("ProjectWorklogTier2")
            Session.Add("ProjectWorklogTier2", Tier2.SelectedItem.Text)
        End If
        If Not IsNothing(Tier3.SelectedItem) Then
            Session.Remove("ProjectWorklogTier3")
            Session.Add("ProjectWorklogTier3", Tier3.SelectedItem.Text)
        End If
        If Not IsNothing(Tier4.SelectedItem) Then
            Session.Remove("ProjectWorklogTier4")
            Session.Add("ProjectWorklogTier4", Tier4.SelectedItem.Text)
        End If
        If Not IsNothing(WorklogEntry.Text) Then
            Session.Remove("ProjectWorklogWorklogEntry")
            Session.Add("ProjectWorklogWorklogEntry", WorklogEntry.Text)
        End If
        ' Tier1 is read from its Text property, unlike the other tiers, which are read from a
        ' selected item.
        If Not IsNothing(Tier1.Text) Then
            Session.Remove("ProjectWorklogTier1")
            Session.Add("ProjectWorklogTier1", Tier1.Text)
        End If

    End Sub

End Class
