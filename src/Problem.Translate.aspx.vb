' Fills in the visible text of the Problem page's labels, buttons and links from translations held
' in application state, picked by the language saved in the user's session. Every lookup builds
' its key the same way: the session's language value, a space, then a fixed phrase. The single
' private method works only on controls of this page class and reads shared Application state
' without changing it. Several controls are assigned more than once, and when that happens the
' last assignment is the text that shows.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl


Partial Public Class Problem
	Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each line converts the Object returned by Application.Item to the control's String Text
    ''' implicitly. A key with no stored entry gives Nothing, so that control ends up with no text
    ''' and no error is raised.
    ''' </summary>
    Private Sub Translate()

        ' With Session("Language") set to "English", this reads Application("English Company"). If
        ' the session has no language, VB's & treats Nothing as an empty string, so the key
        ' becomes " Company" with a leading space.
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ProblemButton.Text = Application.Item(Session("Language") & " Problem")
        ImpactedAreasButton.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        FinancesButton.Text = Application.Item(Session("Language") & " Finances")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")

        ' Contact fields use keys named after the field itself, so adding a field to the page also
        ' means adding a matching key for each language in application state.
        ContactInformation.Text = Application.Item(Session("Language") & " Contact Information")
        ContactIDLabel.Text = Application.Item(Session("Language") & " Contact ID")
        FirstNameLabel.Text = Application.Item(Session("Language") & " First Name")
        LastNameLabel.Text = Application.Item(Session("Language") & " Last Name")
        PhoneLabel.Text = Application.Item(Session("Language") & " Phone")
        AddressLabel.Text = Application.Item(Session("Language") & " Address")
        CityLabel.Text = Application.Item(Session("Language") & " City")
        StateLabel.Text = Application.Item(Session("Language") & " State")
        ZipLabel.Text = Application.Item(Session("Language") & " Zip")

        ' CompanyLabel was already set from this same key at the top of the method, so this second
        ' assignment produces the same text.
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
        AssetsDropDownListLabel.Text = Application.Item(Session("Language") & " Assets")
        EMailLabel.Text = Application.Item(Session("Language") & " E-mail")
        ProblemDescriptionLabel.Text = Application.Item(Session("Language") & " Problem Description")
        SummaryLabel.Text = Application.Item(Session("Language") & " Summary")

        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        StatusReasonLabel.Text = Application.Item(Session("Language") & " Status Reason")
        TargetResolutionDateLabel.Text = Application.Item(Session("Language") & " Target Resolution Date")

        Categorizationlabel.Text = Application.Item(Session("Language") & " Categorization")
        ' Product, version and platform labels use generic tier keys rather than their own names,
        ' so their text depends on what is stored under " Tier 1", " Tier 2" and " Tier 3".
        ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
        ' The database label uses the same " Tier 3" key as the platform label, so both show the
        ' same text.
        DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 3")
        SequenceLabel.Text = Application.Item(Session("Language") & " Sequence")
        ClassificationLabel.Text = Application.Item(Session("Language") & " Classification")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        UrgencyLabel.Text = Application.Item(Session("Language") & " Urgency")
        SLALabel.Text = Application.Item(Session("Language") & " SLA")

        ' Assign is a control separate from AssignedToLabel, and its text comes from the " Group"
        ' key.
        Assignmentlabel.Text = Application.Item(Session("Language") & " Assignment")
        Assign.Text = Application.Item(Session("Language") & " Group")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        ProblemMangerLabel.Text = Application.Item(Session("Language") & " Problem Manager")

        VendorInformationLabel1.Text = Application.Item(Session("Language") & " Vendor Information")
        VendorNameLabel.Text = Application.Item(Session("Language") & " Vendor Name")
        TicketLabel.Text = Application.Item(Session("Language") & " Ticket")
        ContactVendorLabel.Text = Application.Item(Session("Language") & " Vendor Contact")
        VendorEmailLabel.Text = Application.Item(Session("Language") & " Vendor E-mail")
        AssignedDateLabel.Text = Application.Item(Session("Language") & " Assigned Date")
        VendorSLALabel.Text = Application.Item(Session("Language") & " Vendor SLA")
        VendorPhoneLabel.Text = Application.Item(Session("Language") & " Vendor Phone")
        ' The save, clear and delete controls take their captions from problem-specific keys such
        ' as " Save Problem", not from incident keys.
        SaveIncident.Text = Application.Item(Session("Language") & " Save Problem")
        StartNewProblem.Text = Application.Item(Session("Language") & " Clear")
        DeleteIncident.Text = Application.Item(Session("Language") & " Delete Problem")
        ' NoButton and YesButton share the " No" and " Yes" keys with the reproducibility controls
        ' further down, so changing either translation affects both pairs.
        NoButton.Text = Application.Item(Session("Language") & " No")
        YesButton.Text = Application.Item(Session("Language") & " Yes")
        PrintIncident.Text = Application.Item(Session("Language") & " Print Problem")
        CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge")
        CreateKnownError.Text = Application.Item(Session("Language") & " Create Known Error")
        RelateIncident.Text = Application.Item(Session("Language") & " Relate Incident")
        ResolveRelatedIncidents.Text = Application.Item(Session("Language") & " Resolve Related Incidents")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        ' LinkButton3 is set again from the same key later in this method, so both assignments
        ' produce the same text.
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Problem")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton4.Text = Application.Item(Session("Language") & " Create Quick Ticket")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Problem")
        EMailContact.Text = Application.Item(Session("Language") & " E-Mail Contact")
        AgentLookup.Text = Application.Item(Session("Language") & " Agent Lookup")
        Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")


        ' Logout and the reproducibility controls are translated last, after the navigation links.
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ' This replaces the text EMailContact received from the " E-Mail Contact" key, so the
        ' entry stored under " Email Contact" is the one the page actually shows.
        EMailContact.Text = Application.Item(Session("Language") & " Email Contact")
        NoReproduce.Text = Application.Item(Session("Language") & " No")
        YesReproduce.Text = Application.Item(Session("Language") & " Yes")
        ' The label's key is " Reproducible", while the No and Yes controls beside it reuse the
        ' general " No" and " Yes" entries.
        ReproducibleLabel.Text = Application.Item(Session("Language") & " Reproducible")


    End Sub


End Class
