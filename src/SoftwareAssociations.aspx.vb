' Holds the server-control references for an ASP.NET Web Forms page and has no logic of its own.
' When the page is built, ASP.NET assigns each protected field to the control in the page markup
' whose ID matches the field name. Declaring the fields WithEvents lets a method handle a
' control's events through a Handles clause instead of adding the handler by hand. Each field
' stays Nothing until that assignment happens, so code should only touch it once the control tree
' exists, in Init, Load or a postback event.
Imports System.Web
Imports System.Data.SqlClient
Imports System
Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A LinkButton renders as a hyperlink whose click triggers a postback through client script,
    ''' whereas a Button renders as a submit input, so the LinkButtons here need script enabled in
    ''' the browser to raise Click.
    ''' </summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Labels render their Text inside a span element, and view state carries their Text across
    ''' postbacks.
    ''' </summary>
    Protected WithEvents AssociationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' On a postback, a DropDownList's SelectedValue and SelectedIndex reflect the user's choice
    ''' only if its items still exist when the posted data is applied. That means the items must
    ''' come back from view state or be rebound before the selection is read.
    ''' </summary>
    Protected WithEvents EAModule As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CurrentAssocationsLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriatitleLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Search As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ClearAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AssociationTypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssociationType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents IsAssociatedToLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A TextBox's Text is refilled from the posted form data on every postback, which overwrites
    ''' any value set in code before that data is applied.
    ''' </summary>
    Protected WithEvents EAModuleID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationSummaryLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DataGrid shows rows only after its DataSource is set and DataBind is called. On later
    ''' postbacks its rows come back from view state unless it is bound again.
    ''' </summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Datagrid2 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociatedEAModule As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Description As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PreSavedCriteria As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeletePreSavedCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationDBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteCriteriaNo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaYes As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Checked is refilled from the posted form on each postback.
    ''' </summary>
    Protected WithEvents GlobalCriteria As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Components As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PrimaryDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Schedule As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewComponent As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewAssociation As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SoftwareConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewSoftware As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Software As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SoftwareIDLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Literal renders its Text with no enclosing element, unlike a Label, so it adds no span to
    ''' the output.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' ASP.NET creates a new page instance through this parameterless constructor for every
    ''' request, so none of these fields keep a value from one request to the next.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
