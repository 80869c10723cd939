' Puts localized captions on the incident page's tabs, labels, buttons and links. Each caption is
' looked up in application state under a key built from the session's language value, a single
' space and an English phrase. The lookup table must already be in application state before
' Translate runs, and Session("Language") must hold the prefix its keys use. Translate only
' assigns Text properties and reads no other page state, so it can run again whenever the language
' changes.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports System.Web.HttpRequest
Imports System.Web.HttpApplicationState
Imports System.Net.Mail
Imports Microsoft.VisualBasic
Imports SharedFunctions
Imports Valuelabels
Imports Dropdowns
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI.Page
Imports System.Data.SqlClient
Imports System.DirectoryServices


Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every step has the form Application.Item(Session("Language") &amp; " Phrase"). For example,
    ''' a language value of "French" gives the key "French Search". If the session value is Nothing,
    ''' the &amp; operator treats it as an empty string and the key becomes " Search". If a key is
    ''' missing, Application.Item returns Nothing and the control is left without a caption.
    ''' </summary>
    Sub Translate()

        ' The application item is an Object, and it reaches the String Text property through
        ' Visual Basic's implicit conversion.
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        IncidentButton.Text = Application.Item(Session("Language") & " Incident")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Attach.Text = Application.Item(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        ' A later step assigns this same control again using the key " E-Mail Contact", so this
        ' result does not reach the rendered page.
        EMailContact.Text = Application.Item(Session("Language") & " EMail Contact")
        ContactInformation.Text = Application.Item(Session("Language") & " Contact Information")
        ContactIDLabel.Text = Application.Item(Session("Language") & " Contact ID")
        FirstNameLabel.Text = Application.Item(Session("Language") & " First Name")
        LastNameLabel.Text = Application.Item(Session("Language") & " Last Name")
        PhoneLabel.Text = Application.Item(Session("Language") & " Phone")
        AddressLabel.Text = Application.Item(Session("Language") & " Address")
        CityLabel.Text = Application.Item(Session("Language") & " City")
        StateLabel.Text = Application.Item(Session("Language") & " State")
        ZipLabel.Text = Application.Item(Session("Language") & " Zip")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
        AssetsDropDownListLabel.Text = Application.Item(Session("Language") & " Assets")
        EMailLabel.Text = Application.Item(Session("Language") & " E-mail")
        IncidentDescriptionLabel.Text = Application.Item(Session("Language") & " Incident Description")
        SummaryLabel.Text = Application.Item(Session("Language") & " Summary")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        StatusReasonLabel.Text = Application.Item(Session("Language") & " Status Reason")
        ' StartDateLabel2 gets the " Start Date" phrase, while StartDateLabel further down gets "
        ' Create Date". The two keys are separate, so each can be localized on its own.
        StartDateLabel2.Text = Application.Item(Session("Language") & " Start Date")
        ResolutionDateLabel.Text = Application.Item(Session("Language") & " Resolution Date")
        Categorizationlabel.Text = Application.Item(Session("Language") & " Categorization")
        ' The four categorization labels take generic tier phrases rather than phrases matching
        ' their control names. The shown text therefore comes only from the " Tier 1" to " Tier 4"
        ' entries.
        ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")
        SequenceLabel.Text = Application.Item(Session("Language") & " Sequence")
        ClassificationLabel.Text = Application.Item(Session("Language") & " Classification")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        UrgencyLabel.Text = Application.Item(Session("Language") & " Urgency")
        ServiceTypeLabel.Text = Application.Item(Session("Language") & " Service Type")
        SLALabel.Text = Application.Item(Session("Language") & " SLA")
        Assignmentlabel.Text = Application.Item(Session("Language") & " Assignment")
        ' The control named Assign takes the " Group" phrase, so its caption depends on that key
        ' and not on an "Assign" entry.
        Assign.Text = Application.Item(Session("Language") & " Group")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        ManagerLabel.Text = Application.Item(Session("Language") & " Manager")
        DefaultGroup.Text = Application.Item(Session("Language") & " My Default Group")
        VendorInformationLabel.Text = Application.Item(Session("Language") & " Vendor Information")
        VendorName.Text = Application.Item(Session("Language") & " Vendor Name")
        TicketLabel.Text = Application.Item(Session("Language") & " Ticket")
        VendorContactLabel.Text = Application.Item(Session("Language") & " Vendor Contact")
        VendorEmailLabel.Text = Application.Item(Session("Language") & " Vendor E-mail")
        AssignedDateLabel.Text = Application.Item(Session("Language") & " Assigned Date")
        VendorSLALabel.Text = Application.Item(Session("Language") & " Vendor SLA")
        VendorPhoneLabel.Text = Application.Item(Session("Language") & " Vendor Phone")
        ' The action buttons use full command phrases as keys, so each needs its own entry in the
        ' table, such as " Save Incident".
        SaveIncident.Text = Application.Item(Session("Language") & " Save Incident")
        StartNewIncident.Text = Application.Item(Session("Language") & " Clear Incident")
        DeleteIncident.Text = Application.Item(Session("Language") & " Delete Incident")
        ' The No and Yes buttons are translated like every other control. A missing " No" or "
        ' Yes" key leaves them without captions.
        NoButton.Text = Application.Item(Session("Language") & " No")
        YesButton.Text = Application.Item(Session("Language") & " Yes")
        PrintIncident.Text = Application.Item(Session("Language") & " Print Incident")
        CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge")
        CreateProblem.Text = Application.Item(Session("Language") & " Create Problem")
        CreateChange.Text = Application.Item(Session("Language") & " Create Change")
        RelateToProblem.Text = Application.Item(Session("Language") & " Relate to Problem")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        ' This repeats the earlier assignment to StartNewIncident with the same key, so the
        ' caption is unchanged.
        StartNewIncident.Text = Application.Item(Session("Language") & " Clear Incident")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ' The numbered link buttons are identified only by the phrases they are given here: " My
        ' Open Incidents", " Priority 1 Incidents", " Create Quick Ticket" and " Start New
        ' Incident".
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        QuickTicket.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        LinkButton4.Text = Application.Item(Session("Language") & " Create Quick Ticket")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        ' This overwrites the earlier EMailContact assignment that used " EMail Contact". Because
        ' it runs last, this " E-Mail Contact" entry decides the displayed caption.
        EMailContact.Text = Application.Item(Session("Language") & " E-Mail Contact")
        AgentLookup.Text = Application.Item(Session("Language") & " Agent Lookup")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Button2.Text = Application.Item(Session("Language") & " Try the Knowledgebase")
        SearchSimilarProblems.Text = Application.Item(Session("Language") & " Search Similar Problems")
        SystemInformationLabel.Text = Application.Item(Session("Language") & " System Information")
        ' The key phrase is " IncidentID" with no inner space, so an entry stored as " Incident
        ' ID" would not match.
        IncidentIDLabel.Text = Application.Item(Session("Language") & " IncidentID")
        SubmitterLabel.Text = Application.Item(Session("Language") & " Submitter")
        StartDateLabel.Text = Application.Item(Session("Language") & " Create Date")
        LastModifiedByLabel.Text = Application.Item(Session("Language") & " Last Modified By")
        LastModifiedDateLabel.Text = Application.Item(Session("Language") & " Last Modified Date")
        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        ' The Attributes control shows the " Request Fields" phrase. A key named after the control
        ' would not be found.
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")
        ' CreateChange was already set from the same key earlier, so this assignment leaves the
        ' caption as it was.
        CreateChange.Text = Application.Item(Session("Language") & " Create Change")
    End Sub

End Class
