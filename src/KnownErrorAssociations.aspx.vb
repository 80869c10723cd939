' Declares the server controls of an ASP.NET Web Forms page as protected WithEvents fields, so
' that each control in the page markup is reachable from code and handlers can attach to its
' events through Handles clauses. The fields cover navigation links, search and saved-criteria
' inputs, association inputs and buttons, two data grids and several labels. The class also holds
' an empty designer initializer and a parameterless constructor that does no work of its own.
Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each field is filled by the markup-generated page class, which derives from this one, from
    ''' the control whose ID matches the field name. Protected access is what lets that derived
    ''' class assign them, and a field with no matching control stays Nothing.
    ''' </summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is a Button, not a LinkButton like the links around it, so it renders as a submit
    ''' input rather than a hyperlink that posts back through script.
    ''' </summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each DropDownList keeps its items and selected value across postbacks through view state by
    ''' default, so lists filled on the first request need not be rebuilt on every postback.
    ''' </summary>
    Protected WithEvents EAModule As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The markup ID must match this field name as written, or the field stays Nothing.
    ''' </summary>
    Protected WithEvents CurrentAssocationsLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriatitleLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Search As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ClearAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AssociationTypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssociationType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents IsAssociatedToLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EAModuleID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssociationSummaryLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These two grids differ in name only by letter case after the first letter, and each one
    ''' binds to its own markup ID.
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
    ''' A CheckBox only reports its state to server code when the form posts back, unless
    ''' AutoPostBack is set in the markup.
    ''' </summary>
    Protected WithEvents GlobalCriteria As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents WorkLog As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MyPendingApprovals As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Resolution As Global.System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents KnownErrorButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MyKnownErrors As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewKnownError As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal renders its Text with no surrounding tag, so any markup wrapping the message must
    ''' already be in the page or in the text itself.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' The constructor does nothing beyond the base Page constructor, and every control field is
    ''' still Nothing here because the controls are assigned later, while the control tree is built.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
