' Fills the visible text of the company page's labels, buttons and links from per-language strings
' held in application state. Each lookup key joins the session's language value, a single space
' and a fixed phrase, so one set of controls serves every language that has entries loaded under
' matching keys. The single method touches only control text and reads shared application and
' session state without changing either.
Imports System.Data.SqlClient
Partial Class Company
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each assignment reads Session("Language") afresh and concatenates it, so every control uses
    ''' the same language prefix. If the session holds Nothing, VB's &amp; operator treats it as an
    ''' empty string and the key starts with a bare space, such as " Company".
    ''' </summary>
    Private Sub Translate()


        ' With Session("Language") set to "English", the key is "English Company".
        ' HttpApplicationState returns Nothing when no entry has that key.
        NameLabel.Text = Application.Item(Session("Language") & " Company")
        AddressLabel.Text = Application.Item(Session("Language") & " Address")
        CityLabel.Text = Application.Item(Session("Language") & " City")
        Label3.Text = Application.Item(Session("Language") & " Phone")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        StateProvLabel.Text = Application.Item(Session("Language") & " State")
        FaxLabel.Text = Application.Item(Session("Language") & " Fax")
        CategoryLabel.Text = Application.Item(Session("Language") & " Category")
        CountryLabel.Text = Application.Item(Session("Language") & " Country")
        WebsiteLabel.Text = Application.Item(Session("Language") & " Website")
        ConnectivityLabel.Text = Application.Item(Session("Language") & " Connectivity")

        ZipLabel.Text = Application.Item(Session("Language") & " Zip")

        ' VendorLabel is assigned again further down with the same key, so both assignments yield
        ' the same text.
        VendorLabel.Text = Application.Item(Session("Language") & " Vendor")
        SLALabel.Text = Application.Item(Session("Language") & " SLA")
        ' The key phrase is "Comments" while the control is AttachmentComment, so this text comes
        ' from the shared "Comments" entry.
        AttachmentComment.Text = Application.Item(Session("Language") & " Comments")
        ClearCompanyInfo.Text = Application.Item(Session("Language") & " Clear")
        SaveCompany.Text = Application.Item(Session("Language") & " Save")
        SearchCompany.Text = Application.Item(Session("Language") & " Search")
        DeleteCompany.Text = Application.Item(Session("Language") & " Delete")
        DBIDLabel.Text = Application.Item(Session("Language") & " DBID")
        ' This is the second assignment to NameLabel in the method, so the "Name" entry replaces
        ' the "Company" text set at the top.
        NameLabel.Text = Application.Item(Session("Language") & " Name")

        NotesLabel.Text = Application.Item(Session("Language") & " Notes")

        VendorLabel.Text = Application.Item(Session("Language") & " Vendor")


        ' The four date controls use phrases with and without an inner space ("StartDate" versus
        ' "Renewal Date"). The key must match the stored entry character for character.
        Label16.Text = Application.Item(Session("Language") & " StartDate")
        Label19.Text = Application.Item(Session("Language") & " EndDate")
        Label20.Text = Application.Item(Session("Language") & " Renewal Date")
        Label18.Text = Application.Item(Session("Language") & " Expiry Date")
        ' These five section labels share their keys with the navigation buttons set further down,
        ' so both show the same text for a language.
        Label2.Text = Application.Item(Session("Language") & " Business Units")
        Label4.Text = Application.Item(Session("Language") & " Sites")
        Label7.Text = Application.Item(Session("Language") & " Organizations")
        Label5.Text = Application.Item(Session("Language") & " Departments")
        Label6.Text = Application.Item(Session("Language") & " Contacts")

        ' Heading labels for the page's panels, looked up the same way as the field labels.
        Label1.Text = Application.Item(Session("Language") & " Company Information")
        IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")
        Label8.Text = Application.Item(Session("Language") & " Location")
        Label9.Text = Application.Item(Session("Language") & " Specifics")

        JournalEntriesButton.Text = Application.Item(Session("Language") & " Journal Entries")
        AttributesButton.Text = Application.Item(Session("Language") & " Attributes")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")

        ' Navigation links common to the console pages. Each reads its own phrase key under the
        ' current language.
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ContactConsole.Text = Application.Item(Session("Language") & " Contact Console")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")


        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change Password")


        LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        GoBackButton.Text = Application.Item(Session("Language") & " Go Back")


        Logout.Text = Application.Item(Session("Language") & " Logout")

        CompanyButton.Text = Application.Item(Session("Language") & " Company")
        ' BusinessUnit, Sites, Organization, Department and Button1 reuse the keys of Label2,
        ' Label4, Label7, Label5 and Label6, so each pair changes together.
        BusinessUnit.Text = Application.Item(Session("Language") & " Business Units")
        Sites.Text = Application.Item(Session("Language") & " Sites")
        Organization.Text = Application.Item(Session("Language") & " Organizations")
        Department.Text = Application.Item(Session("Language") & " Departments")
        Button1.Text = Application.Item(Session("Language") & " Contacts")


        ' Show buttons each have a distinct "Show ..." phrase, so every one needs its own entry
        ' per language.
        ShowAssets.Text = Application.Item(Session("Language") & " Show Assets")
        ShowJournalEntries.Text = Application.Item(Session("Language") & " Show Journal Entries")
        ShowAssociations.Text = Application.Item(Session("Language") & " Show Associations")
        ShowAttachments.Text = Application.Item(Session("Language") & " Show Attachments")
        ShowAttributes.Text = Application.Item(Session("Language") & " Show Attributes")
        ShowAudit.Text = Application.Item(Session("Language") & " Show Audit")
        ShowCategorizations.Text = Application.Item(Session("Language") & " Show Categorizations")
        ShowChangeRequests.Text = Application.Item(Session("Language") & " Show Change Requests")
        ShowOpenIncidents.Text = Application.Item(Session("Language") & " Show Open Incidents")
        ShowProjects.Text = Application.Item(Session("Language") & " Show Projects")
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        ' The journal, attribute and attachment delete confirmations all read the same " No" and "
        ' Yes" keys, so one pair of entries covers all three prompts.
        DeleteJournalEntryNo.Text = Application.Item(Session("Language") & " No")
        DeleteJournalEntryYes.Text = Application.Item(Session("Language") & " Yes")


        SelectPreDefinedAttributeLabel.Text = Application.Item(Session("Language") & " Select Existing Attribute")
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        ' ClearAttribute shares the " Clear" key with ClearCompanyInfo.
        ClearAttribute.Text = Application.Item(Session("Language") & " Clear")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttributeNo.Text = Application.Item(Session("Language") & " No")
        DeleteAttributeYes.Text = Application.Item(Session("Language") & " Yes")

        ' Attachment actions. The Yes and No controls here are the attachment delete confirmation
        ' and reuse the shared Yes/No entries.
        AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        No.Text = Application.Item(Session("Language") & " No")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")


        OrLabel.Text = Application.Item(Session("Language") & " Or")
        CreateNewAttributeLabel.Text = Application.Item(Session("Language") & " Create New Attribute")

        ' The last lookup sets the heading over the company date fields, after all other controls
        ' have their text.
        Label21.Text = Application.Item(Session("Language") & " Company Dates")


    End Sub

End Class
