' Fills the visible text of the known error page's labels, buttons and links from strings held in
' application state. Each lookup key joins the current session's language value, a space and an
' English phrase, so one application-wide table can serve every language. Translate is the only
' method and reads Session and Application directly, so the session language must be set and the
' table loaded before it runs. The text of the controls is replaced on every call.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Net.Mail
Imports FreeTextBoxControls
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class KnownError
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds each key by concatenating Session("Language") with a phrase that begins with a space;
    ''' with a language value of "French" the first lookup reads Application.Item("French Company").
    ''' If the session has no language, VB's &amp; treats Nothing as an empty string, so the key
    ''' becomes " Company".
    ''' </summary>
    Private Sub Translate()
        ' TRANSLATE
        Me.CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        ' Button captions come from the same table as labels, so a phrase key like " Search" is
        ' shared by any control that uses it.
        Me.SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.KnownErrorButton.Text = Application.Item(Session("Language") & " Known Error")
        'LABELS CONTAINED IN THE NEW BUTTONS TAB
        Me.Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        ' These controls act as tab captions for the worklog, attachment, association and audit
        ' sections, and they take their text from the same keyed lookup.
        Me.Attach.Text = Application.Item(Session("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session("Language") & " Audit")
        Me.ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        'GENERAL INFORMATION
        Me.GeneralInformation.Text = Application.Item(Session("Language") & " General Information")
        Me.ViewAccessLabel.Text = Application.Item(Session("Language") & " View Access")
        Me.StatusLabel.Text = Application.Item(Session("Language") & " Status")
        Me.StatusReasonLabel.Text = Application.Item(Session("Language") & " Status Reason")
        'Classification Category
        Me.Categorizationlabel.Text = Application.Item(Session("Language") & " Categorization")
        Me.ClassificationLabel.Text = Application.Item(Session("Language") & " Classification")
        Me.Assignmentlabel.Text = Application.Item(Session("Language") & " Assignment")
        'LITERALS CLASSIFICATION CATEGORY DROP-DOWNS
        Me.ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        Me.CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        Me.VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        Me.Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
        Me.DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")
        Me.CategoryLabel.Text = Application.Item(Session("Language") & " Category")
        Me.PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        Me.ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
        Me.UrgencyLabel.Text = Application.Item(Session("Language") & " Urgency")
        Me.SLALabel.Text = Application.Item(Session("Language") & " SLA")
        'ASSIGNMENT DROP-DOWNS
        Me.Assignmentlabel.Text = Application.Item(Session("Language") & " Assignment")
        ' The control named Assign receives the " Group" text, so the key string, not the control
        ' name, decides what the user sees.
        Me.Assign.Text = Application.Item(Session("Language") & " Group")
        Me.AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        Me.ManagerLabel.Text = Application.Item(Session("Language") & " Manager")
        Me.SLALabel.Text = Application.Item(Session("Language") & " SLA")
        'VENDOR INFORMATION
        Me.VendorInformationLabel1.Text = Application.Item(Session("Language") & " Vendor Information")
        Me.VendorNameLabel.Text = Application.Item(Session("Language") & " Vendor Name")
        Me.TicketLabel.Text = Application.Item(Session("Language") & " Ticket")
        Me.VendorContactLabel.Text = Application.Item(Session("Language") & " Vendor Contact")
        Me.VendorEmailLabel.Text = Application.Item(Session("Language") & " Vendor E-mail")
        Me.AssignedDateLabel.Text = Application.Item(Session("Language") & " Assigned Date")
        Me.VendorSLALabel.Text = Application.Item(Session("Language") & " Vendor SLA")
        Me.VendorPhoneLabel.Text = Application.Item(Session("Language") & " Vendor Phone")
        'BUTTONS
        Me.SaveIncident.Text = Application.Item(Session("Language") & " Save")
        Me.StartNewIncident.Text = Application.Item(Session("Language") & " Clear")
        Me.DeleteIncident.Text = Application.Item(Session("Language") & " Delete")
        ' The No and Yes captions are looked up like any other text, so a confirmation using these
        ' buttons shows them in the session's language.
        Me.NoButton.Text = Application.Item(Session("Language") & " No")
        Me.YesButton.Text = Application.Item(Session("Language") & " Yes")
        Me.PrintIncident.Text = Application.Item(Session("Language") & " Print Known Error")
        Me.CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge")
        'Links
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        Me.LinkButton3.Text = Application.Item(Session("Language") & " Create Known Error")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        ' The summary label is set last, but it has no dependency on the earlier assignments.
        Me.SummaryLabel.Text = Application.Item(Session("Language") & " Summary")

    End Sub

End Class
