' Declares the controls of a search page as WithEvents fields, plus one session string field, so
' that code in the class can read the controls and handle their events. At the Init stage of each
' request, Page_Init runs the designer's InitializeComponent routine, whose body is empty. The
' fields cover text boxes, drop-down lists, buttons, link buttons, check boxes, a radio button
' list, labels, a Literal and a DataGrid. Option Explicit On makes every variable in the file need
' a declaration before use.
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports RightFax.Encrypt
Imports System.Web
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class PreDefinedServiceRequestSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET matches each Protected field to the markup control with the same ID and assigns it.
    ''' If a field is renamed without also changing that control's ID, the field stays Nothing and
    ''' using it throws. WithEvents lets methods in the class subscribe to the control's events
    ''' through Handles clauses.
    ''' </summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Status As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignToGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Statusdropdownlist As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents IncidentID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Incident As Global.System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents IncidentIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AdvancedSearchCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveSrchCheckBox As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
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
    ''' A Literal writes its text with no wrapping span element, so any markup placed in it goes
    ''' straight into the page.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ValuesList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AttributesList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Database As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DatabaseLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Platform As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Platformlabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Version As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Product As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ProductLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents IncidentLookup As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As Global.System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Declaring this field after the others does not matter, because the binding is by ID and not
    ''' by position.
    ''' </summary>
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Dim at class level makes this a Private instance field. ASP.NET creates a new page object
    ''' for each request, so the value does not survive between requests unless it is stored
    ''' elsewhere. It starts as Nothing, and nothing in this class assigns it.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' ASP.NET creates the page through this public parameterless constructor on every request. The
    ''' body is empty, so the controls are not yet assigned at this point.
    ''' </summary>
    Public Sub New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Handles Me.Init runs this during the Init stage, before view state and posted values are
    ''' loaded. That is why designer setup belongs here and not in Load. Removing the Handles clause
    ''' would stop InitializeComponent from running.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
