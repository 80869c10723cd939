' Declares the control fields of a partial Page class so that the class's other code can reach the
' page's controls by name. Each field is typed to match its server control and marked WithEvents,
' so methods in the class can attach to that control's events with Handles clauses. ASP.NET
' assigns each field while it builds the control tree from the markup, matching the field name to
' the control ID. The fields are therefore Nothing until that happens. The constructor and
' InitializeComponent do no work.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Biz.BizClass
Imports System
Imports System.Web
Imports System.ComponentModel

Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field from here on must keep the exact ID of its control in the markup. Renaming only
    ''' one side leaves the field Nothing at run time and breaks any Handles clause that names it.
    ''' </summary>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AssociationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DropDownList keeps its items across postbacks in view state. Code that refills it on every
    ''' request therefore replaces the selection the user posted.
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
    ''' After a postback, a TextBox's Text holds what the browser sent in the form, not the value
    ''' the server last set.
    ''' </summary>
    Protected WithEvents EAModuleID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssociationSummaryLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DataGrid such as this one or Datagrid2 renders rows only after DataBind is called on it.
    ''' Setting DataSource alone shows nothing.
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
    ''' <summary>
    ''' Like each Button here, a click posts the form back and raises Click on the server after the
    ''' page's Load event.
    ''' </summary>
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
    ''' An unchecked box sends nothing in the post, and the control reads that absence as Checked =
    ''' False.
    ''' </summary>
    Protected WithEvents GlobalCriteria As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Asset As Global.System.Web.UI.WebControls.Button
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
    Protected WithEvents CreateNewAsset As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewAssociation As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetConsole As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its Text with no enclosing tag. In its default mode the text goes out
    ''' as-is, so any markup in it is rendered rather than shown as text.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Licenses As Global.System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The attribute makes the debugger step over this empty constructor. The base Page constructor
    ''' still runs through the implicit base call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    '''<summary>
    '''InitializeComponent Initialization
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

End Class
