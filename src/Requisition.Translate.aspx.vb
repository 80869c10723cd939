' Sets the caption of each tab, label, button and link on the requisition page from phrases held
' in application state, so the page shows in the user's chosen language. Translate reads the same
' session value for every control and changes nothing but Text properties, so calling it again
' reassigns the same captions. It relies on the application collection holding keys built as the
' session language, a space, then the English phrase.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net.Mail
Imports System.Web.Security

Partial Public Class Requisition
    Inherits System.Web.UI.Page

    '**********************************************************************
    '** Private 
    '**      Translate
    '*********************************************************************

    Private Sub Translate()
        ' ========================================================================
        ' START BODY 
        ' ========================================================================
        ' Each control's text is looked up in the application collection by
        ' the session language followed by the English phrase.
        SearchButton.Text = Application(Session("Language") & " Search")
        ' The phrase in the key decides what shows, not the control's name. This button takes the
        ' "Requisition" entry, and ImpactedAreas and Resolution below take "Purchase Orders" and
        ' "Approvals".
        IncidentButton.Text = Application(Session("Language") & " Requisition")
        ImpactedAreas.Text = Application(Session("Language") & " Purchase Orders")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Resolution.Text = Application(Session("Language") & " Approvals")
        Attach.Text = Application(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application(Session("Language") & " Associations")
        ' Application state returns Object. If no entry matches the built key, the lookup yields
        ' Nothing and the control's Text reads back as an empty string rather than raising an
        ' error.
        ContactInformation.Text = Application(Session("Language") & " Contact Information")
        ContactIDLabel.Text = Application(Session("Language") & " Contact ID")
        FirstNameLabel.Text = Application(Session("Language") & " First Name")
        LastNameLabel.Text = Application(Session("Language") & " Last Name")
        PhoneLabel.Text = Application(Session("Language") & " Phone")
        AddressLabel.Text = Application(Session("Language") & " Address")
        CityLabel.Text = Application(Session("Language") & " City")
        StateLabel.Text = Application(Session("Language") & " State")
        ZipLabel.Text = Application(Session("Language") & " Zip")
        CompanyLabel.Text = Application(Session("Language") & " Company")
        ' For example, with Session("Language") holding "Spanish", the key built here is "Spanish
        ' Business Unit". An entry stored without that separating space would not match.
        Label2.Text = Application(Session("Language") & " Business Unit")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        AssetsDropDownListLabel.Text = Application(Session("Language") & " Assets")
        EMailLabel.Text = Application(Session("Language") & " E-mail")
        IncidentDescriptionLabel.Text = Application(Session("Language") & " Requisition Description")
        SummaryLabel.Text = Application(Session("Language") & " Summary")
        StatusLabel.Text = Application(Session("Language") & " Status")
        StatusReasonLabel.Text = Application(Session("Language") & " Status Reason")
        StatusReasonLabel.Text = Application(Session("Language") & " Approval Status")
        Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        ' The four categorization tiers go to ProductLabel, VersionLabel, Platformlabel and
        ' DatabaseLabel in that order, keyed "Tier 1" through "Tier 4".
        ProductLabel.Text = Application(Session("Language") & " Tier 1")
        VersionLabel.Text = Application(Session("Language") & " Tier 2")
        Platformlabel.Text = Application(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application(Session("Language") & " Tier 4")
        SequenceLabel.Text = Application(Session("Language") & " Sequence")
        ClassificationLabel.Text = Application(Session("Language") & " Classification")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        ImpactLabel.Text = Application(Session("Language") & " Impact")
        UrgencyLabel.Text = Application(Session("Language") & " Urgency")
        ServiceTypeLabel.Text = Application(Session("Language") & " Service Type")
        SLALabel.Text = Application(Session("Language") & " SLA")
        Assignmentlabel.Text = Application(Session("Language") & " Assignment")
        Assign.Text = Application(Session("Language") & " Group")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        ManagerLabel.Text = Application(Session("Language") & " Manager")
        ' Vendor fields use their own "Vendor ..." phrases, so "Vendor SLA" and "SLA" are separate
        ' entries and can translate differently.
        VendorInformationLabel.Text = Application(Session("Language") & " Vendor Information")
        VendorName.Text = Application(Session("Language") & " Vendor Name")
        TicketLabel.Text = Application(Session("Language") & " Ticket")
        VendorContactLabel.Text = Application(Session("Language") & " Vendor Contact")
        VendorEmailLabel.Text = Application(Session("Language") & " Vendor E-mail")
        AssignedDateLabel.Text = Application(Session("Language") & " Assigned Date")
        VendorSLALabel.Text = Application(Session("Language") & " Vendor SLA")
        VendorPhoneLabel.Text = Application(Session("Language") & " Vendor Phone")

        ' The action buttons start here: SaveIncident and StartNewIncident read the "Save" and
        ' "Clear" phrases.
        SaveIncident.Text = Application(Session("Language") & " Save")
        StartNewIncident.Text = Application(Session("Language") & " Clear")
        DeleteRequisition.Text = Application(Session("Language") & " Delete")
        NoButton.Text = Application(Session("Language") & " No")
        YesButton.Text = Application(Session("Language") & " Yes")
        PrintRequisition.Text = Application(Session("Language") & " Print Incident")
        CreateKB.Text = Application(Session("Language") & " Create Knowledge")
        CreateProblem.Text = Application(Session("Language") & " Create Problem")
        ' The navigation links follow. The numbered LinkButton controls differ only by their keys,
        ' for example LinkButton2 shows "My Requisitions" and LinkButton1 "My Pending
        ' Requisitions".
        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Requisition Console")
        LinkButton2.Text = Application(Session("Language") & " My Requisitions")
        LinkButton1.Text = Application(Session("Language") & " My Pending Requisitions")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        LinkButton3.Text = Application(Session("Language") & " Start New Requisition")
        ' Each assignment stands alone, so adding a control means one more line here and an
        ' application entry under the matching key for each language the session may hold.
        Logout.Text = Application(Session("Language") & " Logout")
        ' ========================================================================
        ' End Body
        ' ========================================================================
    End Sub

End Class
