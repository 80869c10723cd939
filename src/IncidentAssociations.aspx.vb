Option Explicit On

Imports System
Imports System.Security.Cryptography
Imports System.text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Configuration
Imports System.Web.Mail
Imports System.Web.UI.Page
Imports System.Net.Mail
Imports Biz.Incident_Management
Imports Biz.Account_Management
Imports System.Data.SqlClient
Imports Config = System.Configuration.ConfigurationManager

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each field is matched by name to the control with the same ID in the page markup, and the
    ''' page sets it to that control. Renaming one side without the other leaves the field Nothing
    ''' at run time. WithEvents lets handlers attach through Handles clauses, so removing it stops
    ''' those handlers from compiling.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' About and SiteFeedback are LinkButtons, which render as anchors that post the form back
    ''' through client script. They therefore need script enabled in the browser, unlike the Button
    ''' fields below, which render as submit inputs.
    ''' </summary>
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The numbered LinkButton fields say nothing through their names. Only the markup shows which
    ''' link each one is, so check the control with the same ID before changing any of them.
    ''' </summary>
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is a Button, not a LinkButton like its neighbours. Each declared type must match the
    ''' control tag in the markup, so changing one side without the other breaks the page when it is
    ''' compiled.
    ''' </summary>
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DropDownList's SelectedValue is always a string, so any code that treats a chosen module
    ''' as a number must parse it first.
    ''' </summary>
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CurrentAssocationsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriatitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    Protected WithEvents AddAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ClearAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents AssociationTypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssociationType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents IsAssociatedToLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EAModuleID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssociationSummaryLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DataGrid1 and Datagrid2 are separate fields, and a DataGrid renders no rows until it is
    ''' given a data source and DataBind is called on it during the request.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociatedEAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Yes and No are plain Buttons. Each one submits the whole form and raises its own Click event
    ''' on the server, so the two answers arrive as separate postbacks to a fresh page instance.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents PreSavedCriteria As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationDBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteCriteriaNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaYes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A CheckBox gets its Checked value back from the posted form on each postback, so reading
    ''' GlobalCriteria during a postback gives the state the user left it in.
    ''' </summary>
    Protected WithEvents GlobalCriteria As System.Web.UI.WebControls.CheckBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attach As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentSearch As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its Text without any wrapping element. Under the
    ''' default PassThrough mode that text goes into the HTML as it stands, unless the markup sets
    ''' Mode to Encode.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' This field is Private, typed Object and not WithEvents, so it matches no control and holds
    ''' Nothing unless code assigns it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' The page framework creates the page through a public constructor that takes no arguments.
    ''' This constructor must stay public and parameterless.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
