' Declares the server controls of a web form: text boxes, drop-down lists, labels, buttons and
' link buttons for address, contact, date, journal, attribute and attachment fields, plus a file
' upload input, an error literal and a panel. The class holds no logic. Each field is a protected,
' event-capable reference that the ASP.NET page framework fills from the markup control with the
' same ID. Any handler in another part of this partial class can then read these controls or
' attach to their events through Handles clauses.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI

Partial Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The constructor does nothing beyond the implicit base Page constructor. DebuggerNonUserCode
    ''' makes the debugger step over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    End Sub

    ''' <summary>
    ''' WithEvents lets methods in any part of this partial class bind to a control's events with
    ''' Handles. The field name must match the control ID in the markup. If an ID is renamed on one
    ''' side only, the field is never assigned and stays Nothing at run time.
    ''' </summary>
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Status, State, Category, Connectivity and SLA are drop-down lists, so their selected values
    ''' come from the list items defined for them rather than from free text.
    ''' </summary>
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Fax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Category As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Country As System.Web.UI.WebControls.TextBox
    Protected WithEvents Website As System.Web.UI.WebControls.TextBox
    Protected WithEvents Connectivity As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Zip As System.Web.UI.WebControls.TextBox
    Protected WithEvents Vendor As System.Web.UI.WebControls.TextBox
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Every Button posts the form back to the server when clicked, so its handler runs on that
    ''' postback.
    ''' </summary>
    Protected WithEvents ClearCompanyInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCompany As System.Web.UI.WebControls.Button
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StateProvLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CountryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents FaxLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WebsiteLabel As System.Web.UI.WebControls.Label
    Protected WithEvents VendorLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DeleteYes and DeleteNo form a pair of buttons, as do the journal-entry and attribute Yes/No
    ''' pairs further down.
    ''' </summary>
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' FileInput is an HtmlInputFile, an HTML server control rather than a WebControls type, which
    ''' is why the HtmlControls namespace is imported.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    ''' <summary>
    ''' The date fields are plain text boxes, so their values arrive as strings with no date type or
    ''' format enforced by the control itself.
    ''' </summary>
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents EndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents RenewalDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ExpiryDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteJournalEntryNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntryYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntry As System.Web.UI.WebControls.Button
    Protected WithEvents SaveJournal As System.Web.UI.WebControls.Button
    Protected WithEvents JournalEntry As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each LinkButton renders as a link but posts back like a Button, raising a server-side Click
    ''' event.
    ''' </summary>
    Protected WithEvents ShowProjects As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttributes As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowJournalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAudit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttachments As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAssets As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AttachmentComments As System.Web.UI.WebControls.TextBox
    Protected WithEvents AttachmentComment As System.Web.UI.WebControls.Label
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAssociations As System.Web.UI.WebControls.LinkButton
    Protected WithEvents OrLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents JournalEntriesButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttributesButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ClearAttribute As System.Web.UI.WebControls.Button
    Protected WithEvents ValueLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ContactConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its text straight into the page output without a
    ''' wrapping element.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel

End Class
