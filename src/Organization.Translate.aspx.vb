' Fills the captions of this page's labels, buttons and links with text looked up in
' application-wide state, so one page layout can be shown in whichever language the user's session
' names. Translate does all the work: it reads Session("Language") and pulls one Application entry
' per control. Both stores must already hold those values before it runs, and it has to run before
' the page renders for the new captions to appear.
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Web.mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every lookup key is built the same way: the session's language value, a space, then a fixed
    ''' English phrase. Adding a translatable control means adding one more line with a new phrase,
    ''' plus a matching Application entry for each language.
    ''' </summary>
    Private Sub Translate()
        ' If Session("Language") holds "Spanish", this reads the Application entry "Spanish
        ' Category". Application.Item returns Nothing for an absent key, so the label's markup
        ' text is replaced rather than kept. The Object result is assigned straight to Text, which
        ' relies on implicit conversion.
        CategoryLabel.Text = Application.Item(Session.Item("Language") & " Category")
        Label23.Text = Application.Item(Session.Item("Language") & " Organization")
        AddressLabel.Text = Application.Item(Session.Item("Language") & " Address")
        CityLabel.Text = Application.Item(Session.Item("Language") & " City")
        Label3.Text = Application.Item(Session.Item("Language") & " Phone")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        StateProvLabel.Text = Application.Item(Session.Item("Language") & " State")
        FaxLabel.Text = Application.Item(Session.Item("Language") & " Fax")
        CountryLabel.Text = Application.Item(Session.Item("Language") & " Country")
        WebsiteLabel.Text = Application.Item(Session.Item("Language") & " Website")
        ConnectivityLabel.Text = Application.Item(Session.Item("Language") & " Connectivity")
        ZipLabel.Text = Application.Item(Session.Item("Language") & " Zip")
        VendorLabel.Text = Application.Item(Session.Item("Language") & " Vendor")
        SLALabel.Text = Application.Item(Session.Item("Language") & " SLA")
        ' The key phrase need not match the control name; this attachment control is keyed on
        ' "Comments".
        AttachmentComment.Text = Application.Item(Session.Item("Language") & " Comments")
        ClearCompanyInfo.Text = Application.Item(Session.Item("Language") & " Clear")
        SaveCompany.Text = Application.Item(Session.Item("Language") & " Save")
        SearchOrganization.Text = Application.Item(Session.Item("Language") & " Search")
        DeleteCompany.Text = Application.Item(Session.Item("Language") & " Delete")
        DBIDLabel.Text = Application.Item(Session.Item("Language") & " DBID")
        Label22.Text = Application.Item(Session.Item("Language") & " Site")
        NotesLabel.Text = Application.Item(Session.Item("Language") & " Notes")
        Label16.Text = Application.Item(Session.Item("Language") & " StartDate")
        Label19.Text = Application.Item(Session.Item("Language") & " EndDate")
        ' Label20 is set again further down with the " Company" entry, which runs later and so is
        ' the caption that stays.
        Label20.Text = Application.Item(Session.Item("Language") & " Renewal Date")
        Label18.Text = Application.Item(Session.Item("Language") & " Expiry Date")
        ' Label2 and Label4 are reassigned below with " Location" and " Specifics". Those later
        ' values are what the user sees, because assignments run top to bottom.
        Label2.Text = Application.Item(Session.Item("Language") & " Business Units")
        Label4.Text = Application.Item(Session.Item("Language") & " Sites")
        Label24.Text = Application.Item(Session.Item("Language") & " Departments")
        Label25.Text = Application.Item(Session.Item("Language") & " Contacts")
        ' Section headings start here and continue through the Identification, Location and
        ' Specifics captions.
        Label1.Text = Application.Item(Session.Item("Language") & " Organization Information")
        IdentificationLabel.Text = Application.Item(Session.Item("Language") & " Identification")
        Label2.Text = Application.Item(Session.Item("Language") & " Location")
        Label4.Text = Application.Item(Session.Item("Language") & " Specifics")
        ' From here the captions cover the page's navigation links and buttons, each keyed by its
        ' visible phrase.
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
        OrganizationButton.Text = Application.Item(Session.Item("Language") & " Organizations")
        ' Button1 shares the " Contacts" key with Label25, so both always show the same translated
        ' word.
        Button1.Text = Application.Item(Session.Item("Language") & " Contacts")
        ShowAssets.Text = Application.Item(Session.Item("Language") & " Show Assets")
        ShowAssociations.Text = Application.Item(Session.Item("Language") & " Show Associations")
        ShowAttachments.Text = Application.Item(Session.Item("Language") & " Show Attachments")
        ShowAttributes.Text = Application.Item(Session.Item("Language") & " Show Attributes")
        ShowAudit.Text = Application.Item(Session.Item("Language") & " Show Audit")
        ShowChangeRequests.Text = Application.Item(Session.Item("Language") & " Show Change Requests")
        ShowOpenIncidents.Text = Application.Item(Session.Item("Language") & " Show Open Incidents")
        ShowProjects.Text = Application.Item(Session.Item("Language") & " Show Projects")
        ' Journal entry actions follow. The " No" and " Yes" keys are reused by the journal,
        ' attribute and attachment confirmation buttons.
        SaveJournal.Text = Application.Item(Session.Item("Language") & " Save Journal Entry")
        DeleteJournalEntry.Text = Application.Item(Session.Item("Language") & " Delete Entry")
        DeleteJournalEntryNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteJournalEntryYes.Text = Application.Item(Session.Item("Language") & " Yes")
        ' Attribute panel captions run from here through the Delete Attribute confirmation.
        SelectPreDefinedAttributeLabel.Text = Application.Item(Session.Item("Language") & " Select Existing Attribute")
        SaveAttribute.Text = Application.Item(Session.Item("Language") & " Save Attribute")
        ClearAttribute.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteAttribute.Text = Application.Item(Session.Item("Language") & " Delete Attribute")
        DeleteAttributeNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteAttributeYes.Text = Application.Item(Session.Item("Language") & " Yes")
        ' Attachment panel captions follow, including the generic No/Yes confirmation pair and the
        ' Show Attachment button.
        AddAttachment.Text = Application.Item(Session.Item("Language") & " Add Attachment")
        DeleteAttachment.Text = Application.Item(Session.Item("Language") & " Delete Attachment")
        No.Text = Application.Item(Session.Item("Language") & " No")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        ShowAttachment.Text = Application.Item(Session.Item("Language") & " Show Attachment")
        OrLabel.Text = Application.Item(Session.Item("Language") & " Or")
        CreateNewAttributeLabel.Text = Application.Item(Session.Item("Language") & " Create New Attribute")
        SaveToDisk.Text = Application.Item(Session.Item("Language") & " Save To Disk")
        ' Label21 and the BusinessUnit control both read the " Business Unit" entry.
        Label21.Text = Application.Item(Session.Item("Language") & " Business Unit")
        Label20.Text = Application.Item(Session.Item("Language") & " Company")
        BusinessUnit.Text = Application.Item(Session.Item("Language") & " Business Unit")
        Label9.Text = Application.Item(Session.Item("Language") & " Organization Dates")
        ' This is the last control set. Any control not listed in Translate keeps whatever text
        ' its markup or earlier code gave it.
        ShowJournalEntries.Text = Application.Item(Session.Item("Language") & " Show Journal Entries")
    End Sub


End Class
