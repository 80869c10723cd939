' Declares the server controls of a search page as fields of a partial Page class, along with one
' private string field and an empty constructor. The controls are drop-down lists, text boxes,
' buttons, link buttons, labels, check boxes, a radio button list, a DataGrid, a hyperlink and a
' Literal. Nothing shown here reads or writes them. Each control is declared WithEvents, so any
' handler that names one in a Handles clause is attached whenever that field is assigned and
' detached if it is reassigned.
Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Data.SqlClient
Imports System
Imports System.Web.Mail
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class RequisitionSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Protected fields are visible to classes that inherit from this page. The shared
    ''' Global-qualified type names resolve to System.Web even if a nested namespace also uses
    ''' System.
    ''' </summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Status As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CompanyDropDown As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CompanyLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ContactName As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignToGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Statusdropdownlist As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents IncidentID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Incident As Global.System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents IncidentIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ContactLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StartDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AdvancedSearchCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SortBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SortOrder As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrderLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveSrchCheckBox As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Both date fields are plain TextBox controls, so their Text is a String. Under Option Strict
    ''' it has to be parsed explicitly, for example with Date.TryParse, before it can be compared as
    ''' a date.
    ''' </summary>
    Protected WithEvents EDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The DataGrid is the only tabular control declared. It shows nothing until a DataSource is
    ''' set and DataBind is called on it.
    ''' </summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LastNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LastName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Worklog As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' With RadioButtonList, SelectedIndex is -1 when no item is chosen, so reading SelectedItem at
    ''' that point returns Nothing.
    ''' </summary>
    Protected WithEvents LogicalOperator As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents NotOperator As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Knowledgebase As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents PreSavedCriteria As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SelectCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeletePreSavedCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents QuickTicket As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents IncidentAssociations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Resolution As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreasButton As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Literal writes its Text into the page without a surrounding span element, unlike the Label
    ''' fields above.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Dim at class level makes this field Private. It starts as Nothing. ASP.NET builds a new Page
    ''' instance for each request, so a value set here is gone on the next postback unless it is
    ''' stored elsewhere.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor. Its empty body means only
    ''' the implicit call to the base Page constructor runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    End Sub

End Class
