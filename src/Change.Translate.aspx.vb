' Localizes the captions of a change-request web page by filling each label, button and link with
' text looked up in application state. Each lookup key is built from the language stored in the
' current session, a single space, and an English phrase. Nothing is shown in English unless the
' application table holds an entry for that language and phrase. Translate reads only application
' and session state and writes only control text, so running it again with the same two inputs
' gives the same captions.
Partial Class Change
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Every key is built the same way: Session("Language"), a space, then the phrase. For example,
    ''' if the session holds "Spanish", the search button reads the application entry "Spanish
    ''' Search". Application.Item returns Nothing for a key that was never stored, and the control's
    ''' text then reads back as blank, so a missing translation empties the caption rather than
    ''' stopping the page. If the session has no language at all, the concatenation still runs and
    ''' the key becomes the leading space followed by the phrase.
    ''' </summary>
    Private Sub Translate()
        ChangeIDLabel.Text = Application.Item(Session.Item("Language") & " Change Request ID")
        ChangeRequestLabel.Text = Application.Item(Session.Item("Language") & " Change Request")
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ChangeButton.Text = Application.Item(Session.Item("Language") & " Change")
        ' The section captions from here on follow the same key pattern as the buttons above. A
        ' caption only changes when the matching application entry for the session's language
        ' changes.
        ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
        TasksButton.Text = Application.Item(Session.Item("Language") & " Tasks")
        ApprovalsButton.Text = Application.Item(Session.Item("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        Categorizationlabel.Text = Application.Item(Session.Item("Language") & " Categorization")
        AssignedToLabel.Text = Application.Item(Session.Item("Language") & " Assigned To")
        ClassificationLabel.Text = Application.Item(Session.Item("Language") & " Classification")
        Assignmentlabel.Text = Application.Item(Session.Item("Language") & " Assignment")
        ' The four product tiers take their captions from generic keys. ProductLabel,
        ' VersionLabel, Platformlabel and DatabaseLabel show whatever the table holds for Tier 1
        ' through Tier 4, not product, version, platform or database wording.
        ProductLabel.Text = Application.Item(Session.Item("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session.Item("Language") & " Tier 2")
        PriorityLabel.Text = Application.Item(Session.Item("Language") & " Priority")
        Platformlabel.Text = Application.Item(Session.Item("Language") & " Tier 3")
        ' ChangeIDLabel receives the same key as at the start of the method, so this assignment
        ' leaves its caption as it already was.
        ChangeIDLabel.Text = Application.Item(Session.Item("Language") & " Change Request ID")
        ContactInformation.Text = Application.Item(Session.Item("Language") & " Contact Information")
        ContactIDLabel.Text = Application.Item(Session.Item("Language") & " Contact ID")
        FirstNameLabel.Text = Application.Item(Session.Item("Language") & " First Name")
        LastNameLabel.Text = Application.Item(Session.Item("Language") & " Last Name")
        DatabaseLabel.Text = Application.Item(Session.Item("Language") & " Tier 4")
        RiskLabel.Text = Application.Item(Session.Item("Language") & " Risk")
        ImpactLabel.Text = Application.Item(Session.Item("Language") & " Impact")
        SLALabel.Text = Application.Item(Session.Item("Language") & " SLA")
        Assign.Text = Application.Item(Session.Item("Language") & " Assigned To Group")
        ChangeManagerLabel.Text = Application.Item(Session.Item("Language") & " Change Manager")
        ' AssignedToLabel is set again from the same key it was given earlier, so its caption does
        ' not change here.
        AssignedToLabel.Text = Application.Item(Session.Item("Language") & " Assigned To")
        TypeLabel.Text = Application.Item(Session.Item("Language") & " Type")
        UrgencyLabel.Text = Application.Item(Session.Item("Language") & " Urgency")
        ImplementorGroupLabel.Text = Application.Item(Session.Item("Language") & " Implementor Group")
        ImplementorLabel.Text = Application.Item(Session.Item("Language") & " Implementor")
        PhoneLabel.Text = Application.Item(Session.Item("Language") & " Phone")
        EMailLabel.Text = Application.Item(Session.Item("Language") & " E-Mail")
        AssetsDropDownListLabel.Text = Application.Item(Session.Item("Language") & " Asset")
        StateLabel.Text = Application.Item(Session.Item("Language") & " State")
        ZipLabel.Text = Application.Item(Session.Item("Language") & " Zip")
        CompanyLabel.Text = Application.Item(Session.Item("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session.Item("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session.Item("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session.Item("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session.Item("Language") & " Department")
        AddressLabel.Text = Application.Item(Session.Item("Language") & " Address")
        CityLabel.Text = Application.Item(Session.Item("Language") & " City")
        ChangeDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Change Request Description")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        StatusReasonLabel.Text = Application.Item(Session.Item("Language") & " Status Reason")
        ApprovalStatusLabel.Text = Application.Item(Session.Item("Language") & " Approval Status")
        PlannedDatesLabel.Text = Application.Item(Session.Item("Language") & " Planned Dates")
        ' The Duration, End Date and Start Date keys are shared. The planned, actual and
        ' completion sections each read one entry per phrase, so editing one translation changes
        ' every caption that uses it.
        PlannedDurationLabel.Text = Application.Item(Session.Item("Language") & " Duration")
        PlannedEndDateLabel.text = Application.Item(Session.Item("Language") & " End Date")
        PlannedStartDateLabel.text = Application.Item(Session.Item("Language") & " Start Date")
        AcutalDatesLabel.Text = Application.Item(Session.Item("Language") & " Actual Dates")
        ActualDurationLabel.Text = Application.Item(Session.Item("Language") & " Duration")
        ActualEndDateLabel.Text = Application.Item(Session.Item("Language") & " End Date")
        ActualStartDateLabel.Text = Application.Item(Session.Item("Language") & " Start Date")
        CompletionLabel.Text = Application.Item(Session.Item("Language") & " Completion Information")
        CompletionDateLabel.Text = Application.Item(Session.Item("Language") & " Completion Date")
        DurationLabel.Text = Application.Item(Session.Item("Language") & " Duration")
        ' From here the page's navigation links and action buttons are captioned, using the same
        ' session-language prefix as the form fields.
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session.Item("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ' LinkButton2 and LinkButton3 are identified only by generic names. Their visible wording
        ' comes entirely from the My Change Requests and New Change Request entries.
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Change Requests")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " New Change Request")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CreateTask.Text = Application.Item(Session.Item("Language") & " Create Task")
        SaveChange.Text = Application.Item(Session.Item("Language") & " Save")
        StartNewChange.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteChange.Text = Application.Item(Session.Item("Language") & " Delete")
        YesButton.Text = Application.Item(Session.Item("Language") & " Yes")
        NoButton.text = Application.Item(Session.Item("Language") & " No")
        SequenceLabel.Text = Application.Item(Session.Item("Language") & " Sequence")
        Printchange.Text = Application.Item(Session.Item("Language") & " Print Change")
        ' Label2 shows the Resolution entry and Attributes shows the Request Fields entry, so the
        ' wording on screen follows the key rather than the control name.
        Label2.Text = Application.Item(Session.Item("Language") & " Resolution")
        ShowChangeschedule.Text = Application.Item(Session.Item("Language") & " Show Change Schedule")
        ' Worklogs is assigned again from the key it already received, so its caption matches the
        ' earlier assignment.
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Attributes.Text = Application.Item(Session.Item("Language") & " Request Fields")
    End Sub

#End Region
End Class
