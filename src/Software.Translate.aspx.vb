' Localizes the software page by giving each of its labels, buttons, tabs and links a caption read
' from application state. Every key is built the same way: the session's language value, then a
' space, then a fixed English phrase. One table of translations held in Application can therefore
' serve every user, while each session picks its own language. The assignments do not depend on
' one another, so their order does not matter, and a control can be added by copying one line and
' changing its phrase.
Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls


Partial Class Software

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session("Language") is read again for every control rather than stored once. For example,
    ''' with a language value of "French" the search button gets whatever is stored under "French
    ''' Search".
    ''' </summary>
    Private Sub Translate()

        ' Application returns Nothing for a key it does not hold, so a missing translation leaves
        ' the control with no caption instead of raising an error. If the session has no language
        ' set, & treats Nothing as an empty string and the key becomes " Search".
        SearchButton.Text = Application(Session("Language") & " Search")

        ' These are the tab captions. The phrase in the key, not the control's name, decides the
        ' text, so Components shows the "Licenses" entry.
        Softwares.Text = Application(Session("Language") & " Software")
        Components.Text = Application(Session("Language") & " Licenses")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Financing.Text = Application(Session("Language") & " Finances")
        SoftwareAttachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Schedule.Text = Application(Session("Language") & " Schedule")

        SoftwareTrackingLabel.Text = Application(Session("Language") & " Software")
        GeneralInformationLabel.Text = Application(Session("Language") & " General Information")
        IdentificationLabel.Text = Application(Session("Language") & " Owner Identification")

        ' The purchase and install date labels take the phrases that match their meaning, while
        ' the later date labels are mapped differently.
        ReceivedDateLabel.Text = Application(Session("Language") & " Purchase Date")
        DeployedDateLabel.Text = Application(Session("Language") & " Install Date")
 
        SoftwareNameLabel.Text = Application(Session("Language") & " Software Name")

        ClearButton.Text = Application(Session("Language") & " Clear")

        Label20.Text = Application(Session("Language") & " License Quantity")
        ReasonLabel.Text = Application(Session("Language") & " Status Reason")
        Label11.Text = Application(Session("Language") & " Description")
        StatusLabel.Text = Application(Session("Language") & " Status")
        Label12.Text = Application(Session("Language") & " Download URL")

        CompanyLabel.Text = Application(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application(Session("Language") & " Business Unit")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        SiteLabel.Text = Application(Session("Language") & " Site")
        OrganizationLabel.Text = Application(Session("Language") & " Organization")
        DepartmentLabel.Text = Application(Session("Language") & " Department")
        AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        SoftwareCategorizationLabel.Text = Application(Session("Language") & " Software Categorization")

        Label16.Text = Application(Session("Language") & " Contact Information")

        Tier1Label.Text = Application(Session("Language") & " Tier 1")
        Tier2Label.Text = Application(Session("Language") & " Tier 2")
        Tier3Label.Text = Application(Session("Language") & " Tier 3")
        Tier4Label.Text = Application(Session("Language") & " Tier 4")

        ' These control names do not match their phrases: AvailabilityDateLabel shows "Received
        ' Date", ReturnDateLabel shows "Expiry Date" and DisposalDateLabel shows "Upgrade Date".
        ' When editing a translation, look up the phrase, not the name.
        AvailabilityDateLabel.Text = Application(Session("Language") & " Received Date")
        ReturnDateLabel.Text = Application(Session("Language") & " Expiry Date")
        DisposalDateLabel.Text = Application(Session("Language") & " Upgrade Date")
        AuditDateLabel.Text = Application(Session("Language") & " Audit Date")

        Label18.Text = Application(Session("Language") & " Support Expiry")

        Label19.Text = Application(Session("Language") & " Asset Information")
        TagNumberLabel.Text = Application(Session("Language") & " Tag Number")
        ModelNumberLabel.Text = Application(Session("Language") & " Model Number")
        SerialNumberLabel.Text = Application(Session("Language") & " Serial Number")
        PartNumberLabel.Text = Application(Session("Language") & " Part Number")

        ' The "#" symbol is part of the key, so the Application entry must contain it exactly,
        ' after the same single space that follows the language.
        SoftwareIDLabel.Text = Application(Session("Language") & " Software #")

        SaveSoftware.Text = Application(Session("Language") & " Save")
        DeleteSoftware.Text = Application(Session("Language") & " Delete")

        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        ' The SoftwareConsole link reads the "Asset Console" entry, not a software-specific
        ' phrase.
        SoftwareConsole.Text = Application(Session("Language") & " Asset Console")
   
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewSoftware.Text = Application(Session("Language") & " Create New Software")
        Logout.Text = Application(Session("Language") & " Logout")

        ' Numbered labels such as Label3 and Label21 carry the support and contact field captions.
        ' Only the phrase in each key identifies which caption they show.
        Label3.Text = Application(Session("Language") & " Support")
        Label21.Text = Application(Session("Language") & " Contact")
        Label10.Text = Application(Session("Language") & " Type")
        Label5.Text = Application(Session("Language") & " Website")
        Label6.Text = Application(Session("Language") & " E-mail")
        Label7.Text = Application(Session("Language") & " Phone")
        Label8.Text = Application(Session("Language") & " Support ID")
        Label9.Text = Application(Session("Language") & " Password")

        ' The section headings for the support, date, publisher and reseller blocks complete the
        ' set of captions.
        Label17.Text = Application(Session("Language") & " Support Information")
        DateInformationLabel.Text = Application(Session("Language") & " Date Information")
        Label2.Text = Application(Session("Language") & " Publisher")
        Label15.Text = Application(Session("Language") & " Publisher Contact")
        Label4.Text = Application(Session("Language") & " Reseller")
        Label14.Text = Application(Session("Language") & " Reseller Contact")

    End Sub

End Class
