' Declares the server controls of an ASP.NET page as protected fields, plus one private string
' field and an empty constructor. The page framework assigns each field to the markup control
' whose ID matches its name, so the fields are set only once the control tree is built. The
' WithEvents fields let event handlers in other parts of this partial class bind to them with
' Handles clauses. Option Explicit On makes every variable in the class need a declaration before
' use.
Option Explicit On
Imports System.Data.SqlClient
Imports System
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets a method name this control in a Handles clause. When the framework assigns
    ''' the field, Visual Basic reattaches those handlers, so the field must keep the same name as
    ''' the control ID in the markup.
    ''' </summary>
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AdvancedSearchCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveSrchCheckBox As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The DataGrid keeps its rows in view state across postbacks. Code that rebinds it on every
    ''' request replaces the rows, which resets paging or selection unless they are restored.
    ''' </summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewAsset As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GoBack As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ProjectSearchLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Project As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Resources As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Phases As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Items is the only control field here declared without WithEvents. A Handles clause naming it
    ''' would not compile, so its events need AddHandler or an event attribute in the markup.
    ''' </summary>
    Protected Items As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Tracking As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ActualStart As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ProposedStart As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AvailabilityDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ProposedEnd As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualEnd As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReturnDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Deadline As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AuditDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AuditDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DisposalDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ProjectID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ProjectNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The DropDownList fields Impact, Owner, Manager, Status, Priority, Commitee and Members keep
    ''' their items in view state. Reading SelectedValue on a postback depends on the lists not
    ''' being rebound before the posted selection is applied.
    ''' </summary>
    Protected WithEvents Impact As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ImpactLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MfgLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ModelNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TagNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Owner As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Manager As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Location As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ProjectName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Commitee As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Members As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Worklog As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ProjectConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Dependencies As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Literal renders only its Text, with no surrounding span element, so it cannot take styling
    ''' the way a Label can.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Dim at class level makes this field Private. A new page instance is created for each
    ''' request, so the value does not survive between postbacks unless it is set again on each
    ''' request.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' ASP.NET creates the page through a public parameterless constructor. This one does nothing,
    ''' because the control fields are still Nothing at this point and all setup belongs in
    ''' lifecycle events such as Init or Load.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
