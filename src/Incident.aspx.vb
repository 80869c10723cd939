Imports System.Web.UI
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.IO.Path
Imports System.Web.Configuration
Imports System.IO.File

Partial Public Class Incident
    Inherits System.Web.UI.Page
#Region "Generated Controls"

    'This region defines controls that were created by Visual Studio

    Protected WithEvents VersionLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each field is bound at runtime to the markup control whose ID matches its name exactly, so
    ''' renaming a field without renaming that ID leaves the field as Nothing.
    ''' </summary>
    Protected WithEvents Platformlabel As System.Web.UI.WebControls.Label
    Protected WithEvents DatabaseLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Duration is free text, so any number read from it arrives as a string and has to be parsed,
    ''' with empty or non-numeric input handled.
    ''' </summary>
    Protected WithEvents Duration As System.Web.UI.WebControls.TextBox
    Protected WithEvents ContactInformation As System.Web.UI.WebControls.Label
    Protected WithEvents IncidentDescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Categorizationlabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Summary is a TextBox, not a Label, so its Text is whatever the user typed and is posted
    ''' back.
    ''' </summary>
    Protected WithEvents Summary As System.Web.UI.WebControls.TextBox

    Protected WithEvents AssignedToLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' WithEvents lets handler methods attach to these buttons' Click events with a Handles clause.
    ''' </summary>
    Protected WithEvents DeleteIncident As System.Web.UI.WebControls.Button
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.Button
    Protected WithEvents SaveIncident As System.Web.UI.WebControls.Button
    Protected WithEvents Assign As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ContactID is a DropDownList, so its SelectedValue is a string and is empty when nothing is
    ''' selected.
    ''' </summary>
    Protected WithEvents ContactID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents FirstNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents FirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents PhoneLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Phone is stored as text, so formatting and separators are kept exactly as the user entered
    ''' them.
    ''' </summary>
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents EMailLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The TextBox type does not enforce an e-mail format, so EMail.Text can hold any string.
    ''' </summary>
    Protected WithEvents EMail As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' State is a DropDownList, which limits the choice to its listed items, unlike the free-text
    ''' City and Zip fields.
    ''' </summary>
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList

    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Zip is kept as text rather than a number, so leading zeros survive.
    ''' </summary>
    Protected WithEvents Zip As System.Web.UI.WebControls.TextBox
    Protected WithEvents StateLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Both confirmation pairs are declared separately, so each Yes/No pair can carry its own click
    ''' handlers.
    ''' </summary>
    Protected WithEvents YesDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents YesButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoButton As System.Web.UI.WebControls.Button
    Protected WithEvents ContactIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Assignmentlabel As System.Web.UI.WebControls.Label
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Attachments is a ListBox, so it shows a list of items; whether more than one can be selected
    ''' depends on its SelectionMode.
    ''' </summary>
    Protected WithEvents Attachments As System.Web.UI.WebControls.ListBox
    ''' <summary>
    ''' AssetDropDownList's selected value is read as a string, the same way as ContactID's.
    ''' </summary>
    Protected WithEvents AssetDropDownList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetsDropDownListLabel As System.Web.UI.WebControls.Label
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' LinkButtons render as links that post back through client script, so they only work with
    ''' scripting enabled, while Buttons submit the form directly.
    ''' </summary>
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is a Button while the other navigation entries are LinkButtons. The declared type has
    ''' to match the control type used in the markup, or the binding fails at runtime.
    ''' </summary>
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Worklogs and Attach are Buttons, so a click causes a full postback that raises their
    ''' server-side Click events.
    ''' </summary>
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents Attach As System.Web.UI.WebControls.Button

#End Region




#Region "Standard Code"


#End Region

#Region "Event Handlers"

#End Region


End Class
