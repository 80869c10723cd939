' Fills the visible text of the asset schedule page's buttons, labels and links in the user's
' chosen language. Each caption is looked up in application state under a key made of the
' session's language name, a space and a fixed English phrase. A table keyed this way must already
' be loaded into application state before the page calls Translate. Otherwise the lookups return
' Nothing.
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Xml.XPath
Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page
#Region "Translate Page"
    ''' <summary>
    ''' Each assignment follows the same pattern and reads two shared stores: the per-user
    ''' Session("Language") value and the application-wide phrase table. The method only writes Text
    ''' properties and changes no other control state. A missing key makes the Application indexer
    ''' return Nothing, and that is what gets assigned.
    ''' </summary>
    Private Sub Translate()
        ' With Session("Language") set to "French", the key built here is "French Search". The
        ' space that starts the literal separates the language name from the phrase, so table keys
        ' must use exactly that spacing and casing.
        SearchButton.Text = Application(Session("Language") & " Search")
        AssetButton.Text = Application(Session("Language") & " Asset")
        Components.Text = Application(Session("Language") & " Components")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Finances.Text = Application(Session("Language") & " Finances")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Schedule.Text = Application(Session("Language") & " Schedule")
        AssetScheduleLabel.Text = Application(Session("Language") & " Asset Schedule")
        ScheduleLabel.Text = Application(Session("Language") & " Schedule Information")
        ScheduleTypeLabel.Text = Application(Session("Language") & " Schedule Type")
        NameLabel.Text = Application(Session("Language") & " Name")
        DescriptionLabel.Text = Application(Session("Language") & " Description")
        FrequencyLabel.Text = Application(Session("Language") & " Frequency")
        StatusLabel.Text = Application(Session("Language") & " Status")
        PeriodLabel.Text = Application(Session("Language") & " Period")
        ClassLabel.Text = Application(Session("Language") & " Class")
        CategorizationLabel.Text = Application(Session("Language") & " Categorization")
        Tier1Label.Text = Application(Session("Language") & " Tier1")
        Tier2Label.Text = Application(Session("Language") & " Tier2")
        Tier3Label.Text = Application(Session("Language") & " Tier3")
        Tier4Label.Text = Application(Session("Language") & " Tier4")
        IdentificationLabel.Text = Application(Session("Language") & " Identification")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application(Session("Language") & " Business Unit")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        ' The key is the phrase "Schedule Dates", not the control's name. To rename a control,
        ' change only the left side. To change the key, the matching entry in the phrase table
        ' must change too.
        ScheduledDatesLabel.Text = Application(Session("Language") & " Schedule Dates")
        ScheduledStartDateLabel.Text = Application(Session("Language") & " Start Date")
        ScheduledEndDateLabel.Text = Application(Session("Language") & " End Date")
        ScheduledDurationLabel.Text = Application(Session("Language") & " Duration")
        ActualDatesLabel.Text = Application(Session("Language") & " Actual Dates")
        ' The actual-date labels reuse the same " Start Date", " End Date" and " Duration" phrases
        ' as the scheduled ones. Changing one of those table entries changes both groups.
        ActualStartDateLabel.Text = Application(Session("Language") & " Start Date")
        ActualEndDateLabel.Text = Application(Session("Language") & " End Date")
        ActualDurationLabel.Text = Application(Session("Language") & " Duration")
        ClearSchedule.Text = Application(Session("Language") & " Clear")
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        CreateNewSchedule.Text = Application(Session("Language") & " Create New Schedule")
        SaveSchedule.Text = Application(Session("Language") & " Save")
        CreateNewComponent.Text = Application(Session("Language") & " Create New Component")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        AssetConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeMyProfile.Text = Application(Session("Language") & " Change My Profile")
        ' The key phrase "Change My Password" does not match the control name ChangePassword, so
        ' search by the phrase when tracing this caption.
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application(Session("Language") & " Create New Asset")
        Logout.Text = Application(Session("Language") & " Logout")
        Licenses.Text = Application(Session("Language") & " Licenses")
        ScheduleLabel.Text = Application(Session("Language") & " Schedule Information")
    End Sub
#End Region
End Class
