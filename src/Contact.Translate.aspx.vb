' Relabels the buttons, labels and links of the contact page in the user's language. Each caption
' is looked up in application state under a key made of the session's language value, one space
' and a fixed English phrase. The lookup result is assigned straight to the control's Text
' property, so the shared application table must already hold an entry for every language and
' phrase used here. Several controls are assigned more than once, and for each of them the last
' assignment is the one that shows.
Imports System
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Contact : Inherits System.Web.UI.Page


    ''' <summary>
    ''' Makes one pass over the page controls, reading Session("Language") and the Application
    ''' collection once per assignment. For example, with Session("Language") equal to "French", the
    ''' key built for DeleteNo is "French No". If the session holds no language, the &amp; operator
    ''' treats Nothing as an empty string, so the key becomes " No".
    ''' </summary>
    Private Sub Translate()
        '----------------------------------------------------------------------------------------------
        DeleteNo.Text = Application(Session("Language") & " No") 'No
        DeleteYes.Text = Application(Session("Language") & " Yes") 'Yes

        '----------------------------------------------------------------------------------------------
        CompanyButton.Text = Application(Session("Language") & " Company") 'Company
        ' BusinessUnit gets the plural key "Business Units" here, but the assignment further down
        ' replaces it with the singular key. Any change to its caption has to be made at the later
        ' line.
        BusinessUnit.Text = Application(Session("Language") & " Business Units") 'Business Units
        Sites.Text = Application(Session("Language") & " Sites") 'Sites
        Organization.Text = Application(Session("Language") & " Organizations") 'Organizations
        Department.Text = Application(Session("Language") & " Departments") 'Departments
        AddressLabel.Text = Application(Session("Language") & " Address") 'Address
        CityLabel.Text = Application(Session("Language") & " City") 'City
        ' Label3 uses the same "Business Units" phrase as BusinessUnit. The two captions are
        ' looked up separately, so changing one key leaves the other control unchanged.
        Label3.Text = Application(Session("Language") & " Business Units") 'Business Units
        StateProvLabel.Text = Application(Session("Language") & " State") 'State
        FaxLabel.Text = Application(Session("Language") & " Fax") 'Fax
        CountryLabel.Text = Application(Session("Language") & " Country") 'Country
        ZipLabel.Text = Application(Session("Language") & " Zip") 'Zip
        AttachmentComment.Text = Application(Session("Language") & " Comments") 'Comments

        ClearContactButton.Text = Application(Session("Language") & " Clear") 'Clear
        SaveContactButton.Text = Application(Session("Language") & " Save") 'Save
        SearchContactButton.Text = Application(Session("Language") & " Search") 'Search
        DeleteContactButton.Text = Application(Session("Language") & " Delete") 'Delete
        DBIDLabel.Text = Application(Session("Language") & " DBID") 'DBID
        Noteslabel.Text = Application(Session("Language") & " Notes") 'Notes
        ' The start and end date keys are written without a space ("StartDate", "EndDate"), while
        ' the renewal and expiry keys contain one. The application-state entries must follow the
        ' same spelling.
        Label16.Text = Application(Session("Language") & " StartDate") 'Start Date
        Label19.Text = Application(Session("Language") & " EndDate") 'EndDate
        Label20.Text = Application(Session("Language") & " Renewal Date") 'Renewal Date
        Label18.Text = Application(Session("Language") & " Expiry Date") 'Expiry Date
        Label2.Text = Application(Session("Language") & " Contact Information") 'Contact Information
        Label4.Text = Application(Session("Language") & " Sites") 'Sites
        Label1.Text = Application(Session("Language") & " Language") 'Language
        Label5.Text = Application(Session("Language") & " Department") 'Department
        SelectContact.Text = Application(Session("Language") & " Select Contact for Incident") 'Select Contact for Incident
        Label7.Text = Application(Session("Language") & " Organizations") 'Organizations
        JournalEntriesButton.Text = Application(Session("Language") & " Journal Entries") 'Journal Entries
        AttributesButton.Text = Application(Session("Language") & " Attributes") 'Attributes
        Attachments.Text = Application(Session("Language") & " Attachments") 'Attachments
        MainConsole.Text = Application(Session("Language") & " Main Console") 'Main Console
        HelpLink.Text = Application(Session("Language") & " Help") 'Help
        ContactConsole.Text = Application(Session("Language") & " Contact Console") 'Contact Console
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents") 'My Open Incidents
        LinkButton3.Text = Application(Session("Language") & " Start New Incident") 'Start New Incident
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile") 'Change My Profile
        ChangePassword.Text = Application(Session("Language") & " Change Password") 'Change Password
        Logout.Text = Application(Session("Language") & " Logout") 'Logout
        ' CompanyButton was already given this same caption above. Sites, Organization and Label20
        ' are also reassigned further down with identical keys, so each second lookup produces the
        ' same text again.
        CompanyButton.Text = Application(Session("Language") & " Company") 'Company

        CompanyLabel.Text = Application(Session("Language") & " Company") 'Company
        Sites.Text = Application(Session("Language") & " Sites") 'Sites
        Organization.Text = Application(Session("Language") & " Organizations") 'Organizations
        Button1.Text = Application(Session("Language") & " Contacts") 'Contacts

        ShowAssets.Text = Application(Session("Language") & " Show Assets") 'Show Assets
        ShowAssociations.Text = Application(Session("Language") & " Show Associations") 'Show Associations
        ShowAttachments.Text = Application(Session("Language") & " Show Attachments") 'Show Attachments
        ShowAttributes.Text = Application(Session("Language") & " Show Attributes") 'Show Attributes
        ShowAudit.Text = Application(Session("Language") & " Show Audit") 'Show Audit
        ShowChangeRequests.Text = Application(Session("Language") & " Show Change Requests") 'Show Change Requests
        ShowOpenIncidents.Text = Application(Session("Language") & " Show Open Incidents") 'Show Open Incidents
        ShowProjects.Text = Application(Session("Language") & " Show Projects") 'Show Projects

        SaveJournal.Text = Application(Session("Language") & " Save Journal Entry") 'Save Journal Entry
        ' The key here is "Delete Entry", not "Delete Journal Entry" as the trailing note
        ' suggests, so the translation table needs an entry for the shorter phrase.
        DeleteJournalEntry.Text = Application(Session("Language") & " Delete Entry") 'Delete Journal Entry
        DeleteJournalEntryNo.Text = Application(Session("Language") & " No") 'No
        DeleteJournalEntryYes.Text = Application(Session("Language") & " Yes") 'Yes
        SelectPreDefinedAttributeLabel.Text = Application(Session("Language") & " Select Existing Attribute") 'Select Existing Attribute
        SaveAttribute.Text = Application(Session("Language") & " Save Attribute") 'Save Attribute
        ' ClearAttribute shares the generic "Clear" key with ClearContactButton. The No and Yes
        ' buttons of the attribute and attachment dialogs likewise share the generic " No" and "
        ' Yes" keys, whatever their notes say.
        ClearAttribute.Text = Application(Session("Language") & " Clear") 'Clear Attribute
        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute") 'Delete Attribute
        DeleteAttributeNo.Text = Application(Session("Language") & " No") 'No Attribute
        DeleteAttributeYes.Text = Application(Session("Language") & " Yes") 'Yes Attribute

        AddAttachment.Text = Application(Session("Language") & " Add Attachment") 'Add Attachment
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment") 'Delete Attachment
        No.Text = Application(Session("Language") & " No") 'No
        Yes.Text = Application(Session("Language") & " Yes") 'Yes
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment") 'Show Attachment


        OrLabel.Text = Application(Session("Language") & " Or") 'Or
        CreateNewAttributeLabel.Text = Application(Session("Language") & " Create New Attribute") 'Create New Attribute
        SaveToDisk.Text = Application(Session("Language") & " Save To Disk") 'Save To Disk
        Label21.Text = Application(Session("Language") & " Contact Dates") 'Contact Dates
        ' Label20 gets the same "Renewal Date" key it was given above, so this line does not
        ' change the caption.
        Label20.Text = Application(Session("Language") & " Renewal Date") 'Renewal Date

        ' This later assignment is the one BusinessUnit keeps, using the singular "Business Unit"
        ' key in place of the earlier plural one.
        BusinessUnit.Text = Application(Session("Language") & " Business Unit") 'Business Unit
        ShowJournalEntries.Text = Application(Session("Language") & " Show Journal Entries") 'Show Journal Entries
        FirstNameLabel.Text = Application(Session("Language") & " First Name") 'First Name
        LastNameLabe.Text = Application(Session("Language") & " Last Name") 'Last Name
        PasswordLabel.Text = Application(Session("Language") & " Password") 'Password
        EMailLabel.Text = Application(Session("Language") & " Email") 'Email
        PhoneLabel.Text = Application(Session("Language") & " Phone") 'Phone
        PagerLabel.Text = Application(Session("Language") & " Cellular") 'Cellular
        TitleLabel.Text = Application(Session("Language") & " Title") 'Title
        ' ContactID is captioned from the "ContactID" key, written as one word like "DBID", so the
        ' table entry must use the same form.
        ContactID.Text = Application(Session("Language") & " ContactID") 'ContactID

    End Sub
End Class
