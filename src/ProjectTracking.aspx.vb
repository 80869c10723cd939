' Declares the server-side fields of a page that shows a project's tracking figures: navigation
' links, a row of buttons, text boxes for counts, costs and hours of items, tasks, change
' requests, phases and incidents, and a data grid with labels beside it. Each field is Protected
' and named like a control ID. This lets the page class built from the markup, which inherits this
' one, assign every field before any event handler runs. WithEvents lets methods with a Handles
' clause receive the control's events. Option Explicit On makes every local variable need a
' declaration before use.
Option Explicit On
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports Microsoft.Win32

Partial Public Class ProjectTracking
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The link buttons from here down to Knowledgebase must keep names equal to their control IDs
    ''' in the markup; a renamed field is never assigned, stays Nothing at run time, and any Handles
    ''' clause that names it no longer fires.
    ''' </summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is typed Button, unlike the link buttons around it, so it renders as a submit input
    ''' instead of a hyperlink that posts back through script.
    ''' </summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Knowledgebase As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Panel9 holds child controls; setting its Visible to False also keeps everything inside it
    ''' from rendering.
    ''' </summary>
    Protected WithEvents Panel9 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Attachments through Tracking are buttons, and all of them except Items carry WithEvents.
    ''' </summary>
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Items lacks WithEvents, so no method can bind to its Click with a Handles clause; a handler
    ''' for it has to be attached with AddHandler or through an OnClick attribute in the markup.
    ''' </summary>
    Protected Items As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Phases As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Resources As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Project As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Tracking As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Cost figures are shown in TextBox controls, which read their Text back from the posted form
    ''' on each postback, so a value written here comes back on the next request even without view
    ''' state. Text is a String, so sums or comparisons need a numeric conversion first.
    ''' </summary>
    Protected WithEvents TotalProjectedItemCostLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TotalProjectedItemCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TotalActualItemCostsLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TotalActualItemCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TotalCurrentItemCosts As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TotalCurrentCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemsCompletedLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumberOfProjectItemsLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Item counts are strings in Text like the costs above; an empty Text converts to no number
    ''' and must be checked before parsing.
    ''' </summary>
    Protected WithEvents NumberOfProjectItems As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfCompletedProjectItems As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfLateProjectItems As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TotalNumberOfRejectedItemsLable As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumberOfRejectedItems As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Task and change-request counts follow the same TextBox pattern as the item counts, with the
    ''' same postback behaviour.
    ''' </summary>
    Protected WithEvents TasksCompleted As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfRejectedTasks As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfLateChangeRequests As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfRejectedChangeRequests As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfChangeRequests As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ChangeRequestsCompleted As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TasksCompletedOnTime As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfLateTasks As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfProjectTasks As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ProjectTrackingLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Incident, problem and known-error counts are held in text boxes of their own.
    ''' </summary>
    Protected WithEvents NumberOfProjectIncidents As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfProjectProblems As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumberOfProjectKnownErrors As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Worklog As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Hour totals are stored as text as well, so fractional hours depend on the culture used when
    ''' they are formatted and parsed.
    ''' </summary>
    Protected WithEvents TotalProjectHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TotalChangeHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TotalTaskHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DataGrid1 does not move between pages by itself; when paging is on, a PageIndexChanged
    ''' handler has to set CurrentPageIndex and bind the data again, or the grid keeps showing the
    ''' old page.
    ''' </summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ProjectConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Dependencies As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its Text straight into the page with no surrounding
    ''' element, so unlike a Label it has no CssClass of its own to style.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Resource costs use text boxes too, so their values also travel back with every form post.
    ''' </summary>
    Protected WithEvents TaskResourcesCosts As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ChangeResourcesCosts As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemResourcesCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Phase cost totals are text boxes like the other cost fields, so their Text needs converting
    ''' before use in any arithmetic.
    ''' </summary>
    Protected WithEvents TotalCurrentPhaseCosts As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TotalMaximumPhaseCosts As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TotalProjectedPhaseCosts As Global.System.Web.UI.WebControls.TextBox

#Region "  Web Form Designer Generated Code  "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Private Object field; it holds Nothing until something assigns it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' CurrentSession is an instance field, and ASP.NET creates a new page object for each request,
    ''' so a value put here lasts only for that request and has to be set again on every postback.
    ''' </summary>
    Private CurrentSession As String

End Class
