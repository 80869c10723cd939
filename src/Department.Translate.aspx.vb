' Sets the visible text of this page's labels, buttons and links from translated strings held in
' application state, chosen by the language stored in the current session. Every caption is read
' with a key made of the session language value, one space and a fixed English phrase, so the
' translation table in Application must hold entries under exactly those keys. The method only
' reads shared state and writes control captions, so it can run again after the session language
' changes.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each assignment converts the Object returned by Application to a String implicitly, so any
    ''' stored value type is accepted. A key with no entry gives Nothing, and the control then shows
    ''' no text rather than raising an error.
    ''' </summary>
    Private Sub Translate()


        ' Key example: with Session("Language") = "Spanish" the lookup key is "Spanish Category".
        ' If the session value is Nothing, VB concatenation treats it as an empty string, so the
        ' key becomes " Category" with a leading space.
        CategoryLabel.Text = Application(Session("Language") & " Category")
        Label23.Text = Application(Session("Language") & " Business Unit")
        AddressLabel.Text = Application(Session("Language") & " Address")
        CityLabel.Text = Application(Session("Language") & " City")
        Label3.Text = Application(Session("Language") & " Phone")
        StatusLabel.Text = Application(Session("Language") & " Status")
        StateProvLabel.Text = Application(Session("Language") & " State")
        FaxLabel.Text = Application(Session("Language") & " Fax")
        CountryLabel.Text = Application(Session("Language") & " Country")
        WebsiteLabel.Text = Application(Session("Language") & " Website")
        ConnectivityLabel.Text = Application(Session("Language") & " Connectivity")
        ZipLabel.Text = Application(Session("Language") & " Zip")
        VendorLabel.Text = Application(Session("Language") & " Vendor")
        SLALabel.Text = Application(Session("Language") & " SLA")
        AttachmentComment.Text = Application(Session("Language") & " Comments")
        ClearCompanyInfo.Text = Application(Session("Language") & " Clear")
        SaveDepartment.Text = Application(Session("Language") & " Save")
        SearchCompany.Text = Application(Session("Language") & " Search")
        DeleteDepartment.Text = Application(Session("Language") & " Delete")

        ' This group sets the captions on the record's identification, dates and section headings,
        ' so the phrases here must match the ones used when the translation table is loaded.
        DBIDLabel.Text = Application(Session("Language") & " DBID")
        Label24.Text = Application(Session("Language") & " Site")
        NotesLabel.Text = Application(Session("Language") & " Notes")
        Label16.Text = Application(Session("Language") & " StartDate")
        Label19.Text = Application(Session("Language") & " EndDate")
        Label20.Text = Application(Session("Language") & " Renewal Date")
        Label18.Text = Application(Session("Language") & " Expiry Date")
        Label2.Text = Application(Session("Language") & " Business Units")
        Label25.Text = Application(Session("Language") & " Organization")
        Label1.Text = Application(Session("Language") & " Department Information")
        Label5.Text = Application(Session("Language") & " Identification")
        Label2.Text = Application(Session("Language") & " Location")
        Label4.Text = Application(Session("Language") & " Specifics")
        JournalEntriesButton.Text = Application(Session("Language") & " Journal Entries")
        AttributesButton.Text = Application(Session("Language") & " Attributes")
        Attachments.Text = Application(Session("Language") & " Attachments")

        ' Navigation links and buttons shared with other consoles are looked up with the same
        ' phrases, so one translation entry serves every page that uses that phrase.
        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ContactConsole.Text = Application(Session("Language") & " Contact Console")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change Password")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")
        Logout.Text = Application(Session("Language") & " Logout")
        CompanyButton.Text = Application(Session("Language") & " Company")
        Sites.Text = Application(Session("Language") & " Sites")
        Organization.Text = Application(Session("Language") & " Organizations")
        Button1.Text = Application(Session("Language") & " Contacts")

        ' The related-record toggle buttons each have their own "Show ..." key, separate from the
        ' shorter button captions set above.
        ShowAssets.Text = Application(Session("Language") & " Show Assets")
        ShowAssociations.Text = Application(Session("Language") & " Show Associations")
        ShowAttachments.Text = Application(Session("Language") & " Show Attachments")
        ShowAttributes.Text = Application(Session("Language") & " Show Attributes")
        ShowAudit.Text = Application(Session("Language") & " Show Audit")
        ShowChangeRequests.Text = Application(Session("Language") & " Show Change Requests")
        ShowOpenIncidents.Text = Application(Session("Language") & " Show Open Incidents")
        ShowJournalEntries.Text = Application(Session("Language") & " Show Journal Entries")
        ShowProjects.Text = Application(Session("Language") & " Show Projects")

        ' The journal delete confirmation reuses the generic " No" and " Yes" keys, as the
        ' attribute and attachment confirmations below do, so changing those entries changes every
        ' confirmation on the page.
        SaveJournal.Text = Application(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Text = Application(Session("Language") & " Delete Entry")
        DeleteJournalEntryNo.Text = Application(Session("Language") & " No")
        DeleteJournalEntryYes.Text = Application(Session("Language") & " Yes")

        ' Captions for the attribute editor and the attachment controls; " Clear" is shared with
        ' the department form's clear button.
        SelectPreDefinedAttributeLabel.Text = Application(Session("Language") & " Select Existing Attribute")
        SaveAttribute.Text = Application(Session("Language") & " Save Attribute")
        ClearAttribute.Text = Application(Session("Language") & " Clear")
        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute")
        DeleteAttributeNo.Text = Application(Session("Language") & " No")
        DeleteAttributeYes.Text = Application(Session("Language") & " Yes")
        AddAttachment.Text = Application(Session("Language") & " Add Attachment")
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        No.Text = Application(Session("Language") & " No")
        Yes.Text = Application(Session("Language") & " Yes")
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")

        OrLabel.Text = Application(Session("Language") & " Or")

        ' The phrase for the alternative to picking an existing attribute is looked up here, after
        ' the " Or" label that sits between the two choices.
        CreateNewAttributeLabel.Text = Application(Session("Language") & " Create New Attribute")
        SaveToDisk.Text = Application(Session("Language") & " Save To Disk")
        Label21.Text = Application(Session("Language") & " Department Dates")
        Label20.Text = Application(Session("Language") & " Renewal Date")
        BusinessUnit.Text = Application(Session("Language") & " Business Unit")

        ShowJournalEntries.Text = Application(Session("Language") & " Show Journal Entries")
    End Sub

End Class
