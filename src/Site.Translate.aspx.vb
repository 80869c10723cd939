' Localizes the Site page's captions by giving each label, button and link the text found in
' application state under a key made of the session's language name, a space and an English
' phrase. Translate only reads Application and Session("Language"), so the phrase entries must
' already be loaded into Application and the language set in the session before it runs, or the
' captions come out empty. Several controls share one key, such as the Yes, No and Clear entries.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.xml
Imports System.Xml.XPath
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web
Imports System.Math
Imports System.Web.Mail
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Drawing

Partial Class Site
    Inherits System.Web.UI.Page

#Region "Translate"

    ''' <summary>
    ''' Each caption is built by concatenation. For example, with Session("Language") holding
    ''' Spanish, the city label's key becomes "Spanish City". If the session value is Nothing, the
    ''' &amp; operator treats it as an empty string and the key becomes " City". A key with no
    ''' Application entry yields Nothing, which leaves that control's Text empty.
    ''' </summary>
    Private Sub Translate()
        'Start to translate here

        ''translation for the navbar buttons
        Me.BusinessUnit.Text = Application.Item(Session("Language") & " Business Units")
        Me.Label21.Text = Application.Item(Session("Language") & " Business Unit")

        ' Keys follow the English field names rather than the control names, so Label3, for
        ' instance, draws on the Phone entry. Adding a field means adding one Application entry
        ' per supported language.
        Me.AddressLabel.Text = Application.Item(Session("Language") & " Address")
        Me.CityLabel.Text = Application.Item(Session("Language") & " City")
        Me.Label3.Text = Application.Item(Session("Language") & " Phone")
        Me.StatusLabel.Text = Application.Item(Session("Language") & " Status")
        Me.StateProvLabel.Text = Application.Item(Session("Language") & " State")
        Me.FaxLabel.Text = Application.Item(Session("Language") & " Fax")
        Me.CountryLabel.Text = Application.Item(Session("Language") & " Country")
        Me.ZipLabel.Text = Application.Item(Session("Language") & " Zip")
        Me.SLALabel.Text = Application.Item(Session("Language") & " SLA")
        Me.AttachmentComment.Text = Application.Item(Session("Language") & " Comments")
        Me.ClearOfficeInfo.Text = Application.Item(Session("Language") & " Clear")
        Me.SaveOffice.Text = Application.Item(Session("Language") & " Save")
        Me.SearchOffice.Text = Application.Item(Session("Language") & " Search")
        Me.DeleteOffice.Text = Application.Item(Session("Language") & " Delete")
        ' Label16 is given the StartDate entry here and is assigned again at the end of the
        ' routine. Because the later assignment runs last, the Site Dates entry is what Label16
        ' finally displays.
        Me.DBIDLabel.Text = Application.Item(Session("Language") & " DBID")
        Me.Label22.Text = Application.Item(Session("Language") & " Site")
        Me.NotesLabel.Text = Application.Item(Session("Language") & " Notes")
        Me.Label16.Text = Application.Item(Session("Language") & " StartDate")
        Me.Label19.Text = Application.Item(Session("Language") & " EndDate")
        Me.Label20.Text = Application.Item(Session("Language") & " Company")
        Me.Label18.Text = Application.Item(Session("Language") & " Expiry Date")
        Me.Label2.Text = Application.Item(Session("Language") & " Location")
        Me.Label4.Text = Application.Item(Session("Language") & " Specifics")
        Me.Label24.Text = Application.Item(Session("Language") & " Departments")
        Me.Label23.Text = Application.Item(Session("Language") & " Organization")
        Me.Label5.Text = Application.Item(Session("Language") & " Renewal Date")
        Me.Label1.Text = Application.Item(Session("Language") & " Site Information")
        Me.IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")

        ' These are the navigation and section-toggle captions. They follow the same lookup
        ' pattern, so each phrase here also needs an entry for every language the session can
        ' hold.
        Me.JournalEntriesButton.Text = Application.Item(Session("Language") & " Journal Entries")
        Me.AttributesButton.Text = Application.Item(Session("Language") & " Attributes")
        Me.Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.ContactConsole.Text = Application.Item(Session("Language") & " Contact Console")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change Password")
        Me.LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.CompanyButton.Text = Application.Item(Session("Language") & " Company")
        Me.Sites.Text = Application.Item(Session("Language") & " Sites")
        Me.Organization.Text = Application.Item(Session("Language") & " Organizations")
        Me.Button1.Text = Application.Item(Session("Language") & " Contacts")
        Me.ShowAssets.Text = Application.Item(Session("Language") & " Show Assets")
        Me.ShowAssociations.Text = Application.Item(Session("Language") & " Show Associations")
        Me.ShowAttachments.Text = Application.Item(Session("Language") & " Show Attachments")
        Me.ShowAttributes.Text = Application.Item(Session("Language") & " Show Attributes")
        Me.ShowAudit.Text = Application.Item(Session("Language") & " Show Audit")
        Me.ShowChangeRequests.Text = Application.Item(Session("Language") & " Show Change Requests")
        Me.ShowOpenIncidents.Text = Application.Item(Session("Language") & " Show Open Incidents")
        Me.ShowProjects.Text = Application.Item(Session("Language") & " Show Projects")

        ' These captions belong to the journal, attribute and attachment panels. The No and Yes
        ' confirmation buttons of all three panels read the same two entries, so editing either
        ' entry changes every one of those buttons at once.
        Me.SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        Me.DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        Me.DeleteJournalEntryNo.Text = Application.Item(Session("Language") & " No")
        Me.DeleteJournalEntryYes.Text = Application.Item(Session("Language") & " Yes")
        Me.SelectPreDefinedAttributeLabel.Text = Application.Item(Session("Language") & " Select Existing Attribute")
        Me.SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        ' This reuses the Clear entry already applied to the office form's clear button, so both
        ' buttons always show identical text.
        Me.ClearAttribute.Text = Application.Item(Session("Language") & " Clear")
        Me.DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        Me.DeleteAttributeNo.Text = Application.Item(Session("Language") & " No")
        Me.DeleteAttributeYes.Text = Application.Item(Session("Language") & " Yes")
        Me.AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        Me.DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        Me.No.Text = Application.Item(Session("Language") & " No")
        Me.Yes.Text = Application.Item(Session("Language") & " Yes")
        Me.ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        Me.OrLabel.Text = Application.Item(Session("Language") & " Or")
        Me.CreateNewAttributeLabel.Text = Application.Item(Session("Language") & " Create New Attribute")
        ' The session key is written in lower case here. ASP.NET session keys compare without
        ' regard to case, so this resolves to the same language value as the other lines.
        Me.SaveToDisk.Text = Application.Item(Session("language") & " Save To Disk")
        Me.Label16.Text = Application.Item(Session("Language") & " Site Dates")


    End Sub


#End Region

End Class
