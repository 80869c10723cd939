' Sets the visible text of this page's buttons, labels, links and list items from translations
' held in application state. Each lookup key is the current session's language value, a space, and
' the control's English caption. Translate depends on the Application table already holding
' entries for that language and on the Session "Language" value being set.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.IO
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web
Imports System.Security.Cryptography
Imports Encryption.StringCipher

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

#Region " textchange() "

    ''' <summary>
    ''' Looks up each caption in application state under a composite key and assigns it straight to
    ''' the control. For example, a Session "Language" of "French" makes the first key "French
    ''' Search". Because the controls are written in place, call this after the controls exist and
    ''' whenever the language changes.
    ''' </summary>
    Public Sub Translate()
        'Translate the fields on the ServiceRequest.aspx file
        Me.SearchButton.Text = Application(Session("Language") & " Search")
        ' Each key is an exact string match, so the English part, including its capitals and
        ' spacing, must match the stored entry character for character.
        Me.IncidentButton.Text = Application(Session("Language") & " Incident")
        Me.Worklogs.Text = Application(Session("Language") & " Worklogs")
        Me.Attach.Text = Application(Session("Language") & " Attachments")
        Me.ContactInformation.Text = Application(Session("Language") & " Contact Information")
        Me.ContactIDLabel.Text = Application(Session("Language") & " Contact ID")
        Me.FirstNameLabel.Text = Application(Session("Language") & " First Name")
        Me.LastNameLabel.Text = Application(Session("Language") & " Last Name")
        Me.PhoneLabel.Text = Application(Session("Language") & " Phone")
        Me.AddressLabel.Text = Application(Session("Language") & " Address")
        Me.CityLabel.Text = Application(Session("Language") & " City")
        Me.StateLabel.Text = Application(Session("Language") & " State")
        Me.ZipLabel.Text = Application(Session("Language") & " Zip")
        Me.CompanyLabel.Text = Application(Session("Language") & " Company")
        Me.AssetsDropDownListLabel.Text = Application(Session("Language") & " Assets")
        Me.EMailLabel.Text = Application(Session("Language") & " E-mail")
        Me.IncidentDescriptionLabel.Text = Application(Session("Language") & " Incident Description")
        Me.SummaryLabel.Text = Application(Session("Language") & " Summary")
        Me.StatusLabel.Text = Application(Session("Language") & " Status")
        Me.ResolutionDateLabel.Text = Application(Session("Language") & " Resolution Date")
        Me.Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        ' The four categorization tiers use generic keys from "Tier 1" to "Tier 4" rather than
        ' keys named after the labels they fill, so the table entries carry tier wording.
        Me.ProductLabel.Text = Application(Session("Language") & " Tier 1")
        Me.VersionLabel.Text = Application(Session("Language") & " Tier 2")
        Me.Platformlabel.Text = Application(Session("Language") & " Tier 3")
        Me.DatabaseLabel.Text = Application(Session("Language") & " Tier 4")
        Me.PriorityLabel.Text = Application(Session("Language") & " Priority")
        Me.SLALabel.Text = Application(Session("Language") & " SLA")
        Me.Assignmentlabel.Text = Application(Session("Language") & " Assignment")
        ' The Assign control is captioned from the "Group" key, not from a key named after the
        ' control.
        Me.Assign.Text = Application(Session("Language") & " Group")
        Me.AssignedToLabel.Text = Application(Session("Language") & " Assigned To")
        Me.SaveIncident.Text = Application(Session("Language") & " Save")
        Me.StartNewIncident.Text = Application(Session("Language") & " Clear Incident")
        Me.PrintIncident.Text = Application(Session("Language") & " Print Incident")
        Me.MainConsole.Text = Application(Session("Language") & " Main Console")
        Me.StartNewIncident.Text = Application(Session("Language") & " Clear Incident")
        Me.HelpLink.Text = Application(Session("Language") & " Help")
        Me.ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Me.Logout.Text = Application(Session("Language") & " Logout")
        ' Button1 and LinkButton3 are matched to their captions only through these keys, so
        ' renaming a caption means changing the key here and in the translation table.
        Me.Button1.Text = Application(Session("Language") & " Try the Knowledgebase")
        Me.CopyToNew.Text = Application(Session("Language") & " Copy to New")
        Me.SubmitSurvey.Text = Application(Session("Language") & " Submit a Survey")
        Me.StartPreDefined.Text = Application(Session("Language") & " Start a Common Request")
        Me.LinkButton3.Text = Application(Session("Language") & " Start New Request")
        ' These three lines index RequestType by position, so the list must already hold at least
        ' three items in this order: incident, change, requisition.
        Me.RequestType.Items(0).Text = Application(Session("Language") & " Incident Request")
        Me.RequestType.Items(1).Text = Application(Session("Language") & " Change Request")
        Me.RequestType.Items(2).Text = Application(Session("Language") & " Requisition")
        Me.AddNewSetOfRequestFields.Text = Application(Session("Language") & " Add Request Field Set")
        ' The keys for the wizard buttons include the literal characters "<<", "&" and ">>". The
        ' stored translation keys must contain the same characters.
        Me.PreviousButton.Text = Application(Session("Language") & " << Save & Previous")
        Me.SaveAttributeButton.Text = Application(Session("Language") & " Save")
        Me.NextButton.Text = Application(Session("Language") & " Save and Next >>")
        Me.FinishRequest.Text = Application(Session("Language") & " Finish")
        ' The description and header labels read the same key, so they always show identical text.
        Me.RequestFieldDescriptionLabel.Text = Application(Session("Language") & " Request Field")
        Me.RequestFieldHeaderLabel.Text = Application(Session("Language") & " Request Field")
        Me.RequestFieldValueLabel.Text = Application(Session("Language") & " Please enter the value...")
        Me.ResolutionLabel.Text = Application(Session("Language") & " Resolution")
        ' The same key can fill more than one control. Here "Save" captions both SaveIncident and
        ' SaveAttributeButton.
        Me.RequestTypeLabel.Text = Application(Session("Language") & " Request Type")
    End Sub

#End Region

End Class
