' Declares an ASP.NET page class that holds references to its web controls, plus a string field
' and an ADODB recordset field, and a constructor that only runs the Page base constructor. Each
' control is a Protected WithEvents field. The page framework assigns each field the control from
' the markup whose ID matches the field name, and WithEvents lets Handles clauses attach handlers
' to that control's events. These control fields stay Nothing until the page framework builds the
' control tree, so code that reads them must run after that point in the page life cycle.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public Class Search
    Inherits System.Web.UI.Page
#Region "Global Variables and objects Initialization"
   ''' <summary>
   ''' Starts as Nothing, since it has no initializer, and keeps whatever string is assigned to it
   ''' only for the life of this page instance.
   ''' </summary>
   Dim CurrentSession As String
   ''' <summary>
   ''' The New initializer creates a fresh COM recordset for every page instance, and ASP.NET builds
   ''' a new instance for each request. A recordset stored here therefore does not carry over from
   ''' one postback to the next unless it is saved somewhere else and restored.
   ''' </summary>
   Dim CurrentIncidentSearchResults As New ADODB.Recordset

#End Region
   ''' <summary>
   ''' From this line on, the fields are bound by name. Renaming a field without changing the
   ''' matching control ID in the markup leaves that field Nothing, and any Handles clause on it
   ''' then never fires.
   ''' </summary>
   Protected WithEvents Priority As System.Web.UI.WebControls.DropDownList
   Protected WithEvents PriorityLabel As System.Web.UI.WebControls.Label
   Protected WithEvents Status As System.Web.UI.WebControls.TextBox
   Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
   Protected WithEvents CompanyDropDown As System.Web.UI.WebControls.DropDownList
   Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
   Protected WithEvents ContactName As System.Web.UI.WebControls.DropDownList
   Protected WithEvents AssignToGroup As System.Web.UI.WebControls.DropDownList
   ''' <summary>
   ''' This is a separate DropDownList from the Status TextBox, so each keeps its own value, and
   ''' neither one updates the other.
   ''' </summary>
   Protected WithEvents Statusdropdownlist As System.Web.UI.WebControls.DropDownList
   Protected WithEvents IncidentID As System.Web.UI.WebControls.TextBox
   Protected WithEvents AssignedToLabel As System.Web.UI.WebControls.Label
   Protected WithEvents QuickSearch As System.Web.UI.WebControls.Button
   Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
   Protected WithEvents Incident As System.Web.UI.WebControls.Button
   Protected WithEvents QuickSearchLabel As System.Web.UI.WebControls.Label
   Protected WithEvents IncidentIDLabel As System.Web.UI.WebControls.Label
   Protected WithEvents ContactLabel As System.Web.UI.WebControls.Label
   Protected WithEvents AssignedToLabel1 As System.Web.UI.WebControls.Label
   Protected WithEvents StatusLabel1 As System.Web.UI.WebControls.Label
   Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
   Protected WithEvents EndDateLabel As System.Web.UI.WebControls.Label
   Protected WithEvents AdvancedSearchCriteria As System.Web.UI.WebControls.TextBox
   Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
   Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
   Protected WithEvents SortBy As System.Web.UI.WebControls.DropDownList
   Protected WithEvents SortByLabel As System.Web.UI.WebControls.Label
   Protected WithEvents SortOrder As System.Web.UI.WebControls.DropDownList
   Protected WithEvents SortOrderLabel As System.Web.UI.WebControls.Label
   Protected WithEvents SaveSrchCheckBox As System.Web.UI.WebControls.CheckBox
   ''' <summary>
   ''' A TextBox.Text is plain text, so a date in this field or in SDate must be parsed before it
   ''' can be compared or used in a query.
   ''' </summary>
   Protected WithEvents EDate As System.Web.UI.WebControls.TextBox
   Protected WithEvents SDate As System.Web.UI.WebControls.TextBox
   Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
   Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
   ''' <summary>
   ''' Declared WithEvents, so handlers for grid events such as paging or sorting can be attached
   ''' with Handles DataGrid1.
   ''' </summary>
   Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
   Protected WithEvents Logout As System.Web.UI.WebControls.Button
   Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
   Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
   Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
   Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
   Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
   Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
   Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
   Protected WithEvents LastNameLabel As System.Web.UI.WebControls.Label
   Protected WithEvents LastName As System.Web.UI.WebControls.TextBox
   Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
   Protected WithEvents Worklog As System.Web.UI.WebControls.Button
   Protected WithEvents Attachments As System.Web.UI.WebControls.Button
   Protected WithEvents Audit As System.Web.UI.WebControls.Button
   Protected WithEvents Label1 As System.Web.UI.WebControls.Label
   ''' <summary>
   ''' A RadioButtonList allows at most one selected item, so SelectedValue gives back a single
   ''' choice, or an empty string when no item is selected.
   ''' </summary>
   Protected WithEvents LogicalOperator As System.Web.UI.WebControls.RadioButtonList
   Protected WithEvents NotOperator As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
   Protected WithEvents PreSavedCriteria As System.Web.UI.WebControls.DropDownList
   Protected WithEvents SelectCriteriaLabel As System.Web.UI.WebControls.Label
   Protected WithEvents SaveCriteria As System.Web.UI.WebControls.Button
   Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
   ''' <summary>
   ''' Yes and No are plain Buttons, and each click raises its own postback Click event.
   ''' </summary>
   Protected WithEvents Yes As System.Web.UI.WebControls.Button
   Protected WithEvents No As System.Web.UI.WebControls.Button
   Protected WithEvents QuickTicket As System.Web.UI.WebControls.LinkButton
   Protected WithEvents IncidentAssociations As System.Web.UI.WebControls.Button
   Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
   Protected WithEvents Resolution As System.Web.UI.WebControls.Button
   Protected WithEvents ImpactedAreasButton As System.Web.UI.WebControls.Button
   ''' <summary>
   ''' A Literal writes its Text with no surrounding span tag, unlike the Label fields above.
   ''' </summary>
   Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
   Protected WithEvents ValuesList As System.Web.UI.WebControls.DropDownList
   Protected WithEvents AttributesList As System.Web.UI.WebControls.DropDownList
   Protected WithEvents Label2 As System.Web.UI.WebControls.Label
   Protected WithEvents Label3 As System.Web.UI.WebControls.Label
   Protected WithEvents Database As System.Web.UI.WebControls.DropDownList
   Protected WithEvents DatabaseLabel As System.Web.UI.WebControls.Label
   Protected WithEvents Platform As System.Web.UI.WebControls.DropDownList
   Protected WithEvents Platformlabel As System.Web.UI.WebControls.Label
   Protected WithEvents Version As System.Web.UI.WebControls.DropDownList
   Protected WithEvents VersionLabel As System.Web.UI.WebControls.Label
   Protected WithEvents Product As System.Web.UI.WebControls.DropDownList
   Protected WithEvents ProductLabel As System.Web.UI.WebControls.Label
   Protected WithEvents IncidentLookup As System.Web.UI.WebControls.Button
   Protected WithEvents Attributes As System.Web.UI.WebControls.Button
   Protected WithEvents Approvals As System.Web.UI.WebControls.Button
   Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
   Protected WithEvents AssignedTo As System.Web.UI.WebControls.DropDownList
   ''' <summary>
   ''' A CheckBoxList lets the user select several items at once. Every selected item has to be read
   ''' through its own Selected flag, because SelectedValue returns only the first selected item.
   ''' </summary>
   Protected WithEvents KeywordSearchType As System.Web.UI.WebControls.CheckBoxList
   Protected WithEvents ExportToExcel As System.Web.UI.WebControls.Button

   ''' <summary>
   ''' VB runs the instance field initializers, including the New ADODB.Recordset on
   ''' CurrentIncidentSearchResults, right after MyBase.New returns. The recordset therefore exists
   ''' before any code that follows in this constructor.
   ''' </summary>
   Public Sub New()
       MyBase.New()
   End Sub

End Class
