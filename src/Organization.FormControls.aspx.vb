' Declares the server controls of a partial Web Forms page class that inherits System.Web.UI.Page:
' text boxes, drop-down lists, labels, buttons, link buttons, one file input and one literal, plus
' an empty public constructor. Option Strict Off lets this file's code use late binding and
' implicit narrowing conversions. The fields are Protected WithEvents, so any part of the partial
' class can attach handlers to them with Handles clauses. The page framework fills each field from
' the markup control whose ID matches the field name. Until then, every field is Nothing.
Option Strict Off

Imports System
Imports System.Data.SqlClient

Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field name must match a control ID in the page markup exactly. If no control matches,
    ''' the field stays Nothing and any code that uses it throws a NullReferenceException. Renaming
    ''' a field therefore means renaming the control ID as well.
    ''' </summary>
    Protected WithEvents Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents ErrorMessageLabel As System.Web.UI.WebControls.Label
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Status, State, Category, Connectivity and SLA are DropDownLists. Code reads their choice
    ''' through SelectedValue or SelectedItem, not through Text as with the text boxes around them.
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
    ''' Buttons cause a postback when clicked. Their Click events reach handlers only after the page
    ''' has rebuilt its control tree from the markup.
    ''' </summary>
    Protected WithEvents ClearCompanyInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SaveCompany As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCompany As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCompany As System.Web.UI.WebControls.Button
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StateProvLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CountryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveAttribute As System.Web.UI.WebControls.Button
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' FileInput is the only HtmlControls field. It is driven through the HtmlInputFile members,
    ''' such as PostedFile, rather than through the WebControls API that the other fields use.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents EndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents RenewalDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ExpiryDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveJournal As System.Web.UI.WebControls.Button
    Protected WithEvents JournalEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents DeleteJournalEntryYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntry As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' LinkButtons render as anchors that post back through client script, so these Show links do
    ''' nothing in a browser with JavaScript disabled.
    ''' </summary>
    Protected WithEvents ShowProjects As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttachments As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAssets As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttributes As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowJournalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAudit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AttachmentComments As System.Web.UI.WebControls.TextBox
    Protected WithEvents AttachmentComment As System.Web.UI.WebControls.Label
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntryNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAssociations As System.Web.UI.WebControls.LinkButton
    Protected WithEvents OrLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents JournalEntriesButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttributesButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ContactConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its Text with no wrapping element and no style of
    ''' its own. ErrorMessageLabel, a Label, renders inside a span element.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ClearAttribute As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' The fields are still Nothing while the constructor runs. Any work that touches controls
    ''' belongs in page lifecycle events such as Init or Load.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
