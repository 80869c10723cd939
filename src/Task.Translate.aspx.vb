Imports System.Data.SqlClient
Imports System.Security.Cryptography

Imports System.Web
Imports System.Object
Imports Microsoft.VisualBasic

Imports System.Math

Partial Class Task
    Inherits System.Web.UI.Page



#Region " Translation "
    ''' <summary>
    ''' Sets every caption on the page from translations held in application state. Each key is the
    ''' session's language followed by a space and the English caption. A missing key yields
    ''' Nothing, which leaves the control with no visible text.
    ''' </summary>
    Private Sub Translate()
        ' If Session("Language") is Nothing, the & operator treats it as an empty string, so the
        ' lookup key becomes " Task ID" with a leading space.
        CurrentTasklabel.Text = Application(Session("Language") & " Task ID")
        ' The buttons from here to Worklog read keys equal to their English captions. For example,
        ' a Session("Language") of "French" makes this line look up "French Search", so the
        ' application table must hold that exact phrase, spacing included.
        SearchButton.Text = Application(Session("Language") & " Search")
        ChangeButton.Text = Application(Session("Language") & " Change")
        TaskButton.Text = Application(Session("Language") & " Task")
        AttachmentsButton.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Worklog.Text = Application(Session("Language") & " Worklogs")
        Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        ImplementorGroupLabel.Text = Application(Session("Language") & " Implementor Group")
        ' ImplementorGroupLabel is assigned again further down from the same " Implementor Group"
        ' key, so both writes give the same text and removing either leaves the result unchanged.
        ClassificationLabel.Text = Application(Session("Language") & " Classification")
        Assignmentlabel.Text = Application(Session("Language") & " Assignment")
        ' These control names do not match their keys. ProductLabel, VersionLabel, Platformlabel
        ' and DatabaseLabel read the "Tier 1" to "Tier 4" entries, so the table needs those exact
        ' phrases.
        ProductLabel.Text = Application(Session("Language") & " Tier 1")
        VersionLabel.Text = Application(Session("Language") & " Tier 2")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        Platformlabel.Text = Application(Session("Language") & " Tier 3")
        ' ImplementorLabel is also set a second time below with the same key. Any change to its
        ' caption has to be made in both places, or the later line wins.
        ImplementorLabel.text = Application(Session("Language") & " Implementor")
        ContactInformation.Text = Application(Session("Language") & " Contact Information")
        ContactIDLabel.text = Application(Session("Language") & " Contact ID")
        FirstNameLabel.text = Application(Session("Language") & " First Name")
        LastNameLabel.text = Application(Session("Language") & " Last Name")
        DatabaseLabel.text = Application(Session("Language") & " Tier 4")
        RiskLabel.Text = Application(Session("Language") & " Risk")
        ImpactLabel.Text = Application(Session("Language") & " Impact")
        SLALabel.Text = Application(Session("Language") & " SLA")
        ImplementorManagerLabel.Text = Application(Session("Language") & " Implementor Manager")
        ' ChangeDescriptionLabel reads the "Task Description" entry, not a change-description one.
        ' The same assignment is repeated after the address labels.
        ChangeDescriptionLabel.Text = Application(Session("Language") & " Task Description")
        SequenceLabel.text = Application(Session("Language") & " Sequence")
        ' CompletionLabel gets the " Completion" entry here, but a later line overwrites it with "
        ' Completion Information". The page therefore shows only the later entry, and this
        ' lookup's result is discarded.
        CompletionLabel.text = Application(Session("Language") & " Completion")
        ImplementorGroupLabel.text = Application(Session("Language") & " Implementor Group")
        ImplementorLabel.Text = Application(Session("Language") & " Implementor")
        PhoneLabel.Text = Application(Session("Language") & " Phone")
        ' The key keeps the hyphen, so a table entry spelled "Email" or "E Mail" would not match
        ' and the label would be left blank.
        EMailLabel.Text = Application(Session("Language") & " E-Mail")
        AssetsDropDownListLabel.Text = Application(Session("Language") & " Asset")
        StateLabel.Text = Application(Session("Language") & " State")
        ZipLabel.Text = Application(Session("Language") & " Zip")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application(Session("Language") & " Business Unit")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        AddressLabel.Text = Application(Session("Language") & " Address")
        CityLabel.Text = Application(Session("Language") & " City")


        ' Lowercase .text is the same Text property, since Visual Basic ignores case in member
        ' names.
        ChangeDescriptionLabel.text = Application(Session("Language") & " Task Description")
        TaskStatusLabel.text = Application(Session("Language") & " Status")
        StatusReasonLabel.text = Application(Session("Language") & " Status Reason")
        ChangeRequestIDLabel.text = Application(Session("Language") & " Change Request ID")
        CompletionTypeLabel.text = Application(Session("Language") & " Completion Type")
        ' CompletionDateLabel and DurationLabel are each written twice in this block from
        ' identical keys, so the second writes repeat the same values.
        CompletionDateLabel.text = Application(Session("Language") & " Completion Date")
        StartDateLabel.text = Application(Session("Language") & " Start Date")
        DurationLabel.text = Application(Session("Language") & " Duration")
        CompletionLabel.Text = Application(Session("Language") & " Completion Information")
        CompletionDateLabel.Text = Application(Session("Language") & " Completion Date")
        DurationLabel.Text = Application(Session("Language") & " Duration")
        ' From here on, several links read keys that differ from their control names. LinkButton3
        ' shows "New Change Request", TaskRequests shows "My Task Requests", and StartNewTask
        ' shows "Clear".
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ChangeConsole.Text = Application(Session("Language") & " Change Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        LinkButton3.Text = Application(Session("Language") & " New Change Request")
        Logout.Text = Application(Session("Language") & " Logout")
        TaskRequests.Text = Application(Session("Language") & " My Task Requests")
        SaveTask.Text = Application(Session("Language") & " Save")
        StartNewTask.Text = Application(Session("Language") & " Clear")
        DeleteTask.Text = Application(Session("Language") & " Delete")
        ' The Yes and No captions come from single-word keys. They need entries such as "French
        ' Yes" and "French No" for each language in use, or the buttons render empty.
        YesDeleteTaskButton.Text = Application(Session("Language") & " Yes")
        NoDeleteTaskButton.Text = Application(Session("Language") & " No")
        ' SummaryLabel is set last, and nothing after it changes a caption. Each control's final
        ' text is therefore the one from its last assignment in this method.
        SummaryLabel.Text = Application(Session("Language") & " Summary")

    End Sub
#End Region


End Class
