' Fills the page's labels, buttons and links with text in the user's chosen language. Each caption
' is looked up in application state under a key built from the session's "Language" value, a
' single space and a fixed English phrase, so the shared Application collection serves as a phrase
' table indexed by language. The method only reads state and writes control text; it saves no
' data. Assignments run top to bottom, so where a control is set more than once, the last lookup
' decides the caption it keeps.
Partial Class BusinessUnit
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' As an example of the key pattern, with Session "Language" holding "German" this method reads
    ''' Application entries such as "German Location" and "German Save". Every phrase used here
    ''' needs an entry for each language a user can choose, or the lookup returns Nothing for that
    ''' control.
    ''' </summary>
    Private Sub Translate()
        ' Session.Item returns an Object, and the & operator turns it into a string before
        ' appending the phrase. The language is therefore read again for every control rather than
        ' cached once.
        Label21.Text = Application.Item(Session.Item("Language") & " Business Unit Dates")
        Label2.Text = Application.Item(Session.Item("Language") & " Location")
        ' NameLabel is assigned again further down, first from the " Name" phrase and finally from
        ' " Business Unit". The " Company" text set here does not survive to the end of this
        ' method.
        NameLabel.Text = Application.Item(Session.Item("Language") & " Company")
        AddressLabel.Text = Application.Item(Session.Item("Language") & " Address")
        CityLabel.Text = Application.Item(Session.Item("Language") & " City")
        Label3.Text = Application.Item(Session.Item("Language") & " Phone")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        StateProvLabel.Text = Application.Item(Session.Item("Language") & " State")
        FaxLabel.Text = Application.Item(Session.Item("Language") & " Fax")
        CategoryLabel.Text = Application.Item(Session.Item("Language") & " Category")
        CountryLabel.Text = Application.Item(Session.Item("Language") & " Country")
        WebsiteLabel.Text = Application.Item(Session.Item("Language") & " Website")
        ConnectivityLabel.Text = Application.Item(Session.Item("Language") & " Connectivity")
        ZipLabel.Text = Application.Item(Session.Item("Language") & " Zip")
        ' VendorLabel gets the same " Vendor" lookup again later; both assignments read the same
        ' key, so the second gives the same result as this one.
        VendorLabel.Text = Application.Item(Session.Item("Language") & " Vendor")
        SLALabel.Text = Application.Item(Session.Item("Language") & " SLA")
        AttachmentComment.Text = Application.Item(Session.Item("Language") & " Comments")
        ' Phrases such as " Clear", " No" and " Yes" are shared keys. ClearAttribute,
        ' DeleteAttributeNo, DeleteJournalEntryNo and the No and Yes buttons read the same
        ' entries, so editing one translation changes every control that uses it.
        ClearBusinessUnitInfo.Text = Application.Item(Session.Item("Language") & " Clear")
        SaveBusinessUnit.Text = Application.Item(Session.Item("Language") & " Save")
        SearchBusinessUnit.Text = Application.Item(Session.Item("Language") & " Search")
        DeleteBusinessUnit.Text = Application.Item(Session.Item("Language") & " Delete")
        DBIDLabel.Text = Application.Item(Session.Item("Language") & " DBID")
        NameLabel.Text = Application.Item(Session.Item("Language") & " Name")
        NotesLabel.Text = Application.Item(Session.Item("Language") & " Notes")
        VendorLabel.Text = Application.Item(Session.Item("Language") & " Vendor")
        Label16.Text = Application.Item(Session.Item("Language") & " StartDate")
        Label19.Text = Application.Item(Session.Item("Language") & " EndDate")
        Label20.Text = Application.Item(Session.Item("Language") & " Renewal Date")
        Label18.Text = Application.Item(Session.Item("Language") & " Expiry Date")
        Label4.Text = Application.Item(Session.Item("Language") & " Specifics")
        ' Label1 is overwritten at the end of the method with the " Sites" phrase, so this "
        ' Business Unit Information" lookup does not remain after the call.
        Label1.Text = Application.Item(Session.Item("Language") & " Business Unit Information")
        IdentificationLabel.Text = Application.Item(Session.Item("Language") & " Identification")
        ' Label8 and Label9 are reassigned near the end to " Contacts" and " Department". The "
        ' Location" and " Specifics" values set here for them are replaced.
        Label8.Text = Application.Item(Session.Item("Language") & " Location")
        Label9.Text = Application.Item(Session.Item("Language") & " Specifics")
        JournalEntriesButton.Text = Application.Item(Session.Item("Language") & " Journal Entries")
        AttributesButton.Text = Application.Item(Session.Item("Language") & " Attributes")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ContactConsole.Text = Application.Item(Session.Item("Language") & " Contact Console")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change Password")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        GoBackButton.Text = Application.Item(Session.Item("Language") & " Go Back")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CompanyButton.Text = Application.Item(Session.Item("Language") & " Company")
        Sites.Text = Application.Item(Session.Item("Language") & " Sites")
        Organization.Text = Application.Item(Session.Item("Language") & " Organizations")
        Department.Text = Application.Item(Session.Item("Language") & " Departments")
        Button1.Text = Application.Item(Session.Item("Language") & " Contacts")
        ShowAssets.Text = Application.Item(Session.Item("Language") & " Show Assets")
        ShowAssociations.Text = Application.Item(Session.Item("Language") & " Show Associations")
        ShowAttachments.Text = Application.Item(Session.Item("Language") & " Show Attachments")
        ShowAttributes.Text = Application.Item(Session.Item("Language") & " Show Attributes")
        ShowAudit.Text = Application.Item(Session.Item("Language") & " Show Audit")
        ShowChangeRequests.Text = Application.Item(Session.Item("Language") & " Show Change Requests")
        ShowOpenIncidents.Text = Application.Item(Session.Item("Language") & " Show Open Incidents")
        ShowProjects.Text = Application.Item(Session.Item("Language") & " Show Projects")
        ShowJournalEntries.Text = Application.Item(Session.Item("Language") & " Show Journal Entries")
        SaveJournal.Text = Application.Item(Session.Item("Language") & " Save Journal Entry")
        DeleteJournalEntry.Text = Application.Item(Session.Item("Language") & " Delete Entry")
        DeleteJournalEntryNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteJournalEntryYes.Text = Application.Item(Session.Item("Language") & " Yes")
        SelectPreDefinedAttributeLabel.Text = Application.Item(Session.Item("Language") & " Select Existing Attribute")
        SaveBusinessUnitAttribute.Text = Application.Item(Session.Item("Language") & " Save Attribute")
        ClearAttribute.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteAttribute.Text = Application.Item(Session.Item("Language") & " Delete Attribute")
        DeleteAttributeNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteAttributeYes.Text = Application.Item(Session.Item("Language") & " Yes")
        AddAttachment.Text = Application.Item(Session.Item("Language") & " Add Attachment")
        DeleteAttachment.Text = Application.Item(Session.Item("Language") & " Delete Attachment")
        No.Text = Application.Item(Session.Item("Language") & " No")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        ShowAttachment.Text = Application.Item(Session.Item("Language") & " Show Attachment")
        OrLabel.Text = Application.Item(Session.Item("Language") & " Or")
        CreateNewAttributeLabel.Text = Application.Item(Session.Item("Language") & " Create New Attribute")
        BusinessUnitTabButton.Text = Application.Item(Session.Item("Language") & " Business Units")
        ' Label10 is set twice in close succession, and the " Organization" lookup three lines
        ' below wins, so this " Business Unit" value is replaced. Label12 keeps " Company".
        Label10.Text = Application.Item(Session.Item("Language") & " Business Unit")
        Label12.Text = Application.Item(Session.Item("Language") & " Company")
        ' This is the last of NameLabel's three lookups (" Company", " Name", " Business Unit"),
        ' so its result is the caption that remains.
        NameLabel.Text = Application.Item(Session.Item("Language") & " Business Unit")
        Label10.Text = Application.Item(Session.Item("Language") & " Organization")
        Label9.Text = Application.Item(Session.Item("Language") & " Department")
        Label8.Text = Application.Item(Session.Item("Language") & " Contacts")
        ' Moving any of these trailing reassignments above the earlier assignment of the same
        ' control would change which caption that control keeps.
        Label1.Text = Application.Item(Session.Item("Language") & " Sites")
    End Sub

End Class
