' Localizes the software schedule page by replacing the caption of its buttons, labels, tabs and
' links with a phrase read from application state. Each key is the user's language from session
' state, a space, and a fixed English phrase, so one set of application entries per language
' serves the whole page. Translate reads both stores on every assignment and changes only Text, so
' it must run after the controls exist and after the session language is set.
Imports System.Web.UI.WebControls
Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A key absent from application state yields Nothing, which leaves that control's caption
    ''' blank instead of raising an error.
    ''' </summary>
    Private Sub Translate()
        ' For example, with a session language of French the key becomes "French Search", and
        ' whatever is stored under that key becomes the button text.
        SearchButton.Text = Application(Session("Language") & " Search")
        SoftwareButton.Text = Application(Session("Language") & " Software")
        ' Keys follow the phrase shown rather than the control name: the Components control takes
        ' its caption from the Licenses entry.
        Components.Text = Application(Session("Language") & " Licenses")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Finances.Text = Application(Session("Language") & " Finances")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Schedule.Text = Application(Session("Language") & " Schedule")
        SoftwareScheduleLabel.Text = Application(Session("Language") & " Software Schedule")
        Schedule.Text = Application(Session("Language") & " Schedule")
        ' The Identification label uses the longer Owner Identification phrase as its key.
        IdentificationLabel.Text = Application(Session("Language") & " Owner Identification")
        ScheduleTypeLabel.Text = Application(Session("Language") & " Schedule Type")
        NameLabel.Text = Application(Session("Language") & " Name")
        DescriptionLabel.Text = Application(Session("Language") & " Description")
        ClearSchedule.Text = Application(Session("Language") & " Clear")
        FrequencyLabel.Text = Application(Session("Language") & " Frequency")
        StatusLabel.Text = Application(Session("Language") & " Status")
        PeriodLabel.Text = Application(Session("Language") & " Period")
        ClassLabel.Text = Application(Session("Language") & " Class")
        TypeLabel.Text = Application(Session("Language") & " Type")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application(Session("Language") & " Business Unit")
        CategorizationLabel.Text = Application(Session("Language") & " Categorization")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        ScheduledDatesLabel.Text = Application(Session("Language") & " Scheduled Dates")
        ActualDatesLabel.Text = Application(Session("Language") & " Actual Dates")
        Tier1Label.Text = Application(Session("Language") & " Tier 1")
        Tier2Label.Text = Application(Session("Language") & " Tier 2")
        Tier3Label.Text = Application(Session("Language") & " Tier 3")
        Tier4Label.Text = Application(Session("Language") & " Tier 4")
        ScheduledStartDateLabel.Text = Application(Session("Language") & " Scheduled Date")
        ScheduledStartDateLabel.Text = Application(Session("Language") & " Start Date")
        ScheduledEndDateLabel.Text = Application(Session("Language") & " End Date")
        ScheduledDurationLabel.Text = Application(Session("Language") & " Duration")
        ' The actual dates reuse the same Start Date, End Date and Duration keys as the scheduled
        ' dates, so one translation covers both groups.
        ActualStartDateLabel.Text = Application(Session("Language") & " Start Date")
        ActualEndDateLabel.Text = Application(Session("Language") & " End Date")
        ActualDurationLabel.Text = Application(Session("Language") & " Duration")
        SaveSchedule.Text = Application(Session("Language") & " Save")
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ' Navigation links read from the same store; the SoftwareConsole link takes its caption
        ' from the Asset Console entry.
        SoftwareConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeMyProfile.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewSoftware.Text = Application(Session("Language") & " Create New Software")
        Logout.Text = Application(Session("Language") & " Logout")
        CreateNewSchedule.Text = Application(Session("Language") & " Create New Schedule")
        ScheduleLabel.Text = Application(Session("Language") & " Schedule Information")
    End Sub

End Class
