Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET binds each field to the markup control whose ID matches its name. Renaming either
    ''' side alone leaves the field Nothing at run time. WithEvents lets handlers elsewhere in this
    ''' partial class attach through Handles clauses.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' LinkButton renders as a link but posts the form back, so its Click event runs on the server.
    ''' The HyperLink below navigates without a postback.
    ''' </summary>
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Button renders as a submit input. Clicking it posts the form back and raises Click on the
    ''' server, just as the LinkButtons do.
    ''' </summary>
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' HyperLink only navigates in the browser and has no server Click event, so WithEvents gives
    ''' it only the events every control inherits.
    ''' </summary>
    Protected WithEvents HelpLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SelectedIndexChanged fires at once only if AutoPostBack is set in the markup. Otherwise it
    ''' is raised during the next postback, before that postback's button Click event.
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
    ''' <summary>
    ''' TextBox Text comes back from the form on each postback, so code reading it gets whatever the
    ''' browser sent, not a value kept on the server.
    ''' </summary>
    Protected WithEvents EAModuleID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssociationSummaryLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DataGrid builds its rows from a data source only when DataBind is called. On a postback
    ''' with no new bind, its rows are rebuilt from view state.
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
    ''' No and Yes are separate buttons, and each raises its own Click. The button the user pressed
    ''' is known by which handler runs, not by any shared value.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The selected item of a DropDownList is restored from the posted form on postback. Refilling
    ''' its Items before reading SelectedValue can lose that selection.
    ''' </summary>
    Protected WithEvents PreSavedCriteria As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationDBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DeleteCriteriaNo and DeleteCriteriaYes form a second pair of buttons, apart from No and Yes.
    ''' Each button still raises only its own Click.
    ''' </summary>
    Protected WithEvents DeleteCriteriaNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaYes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' An unchecked check box sends nothing in the form, and ASP.NET reads that as Checked = False
    ''' on postback.
    ''' </summary>
    Protected WithEvents GlobalCriteria As System.Web.UI.WebControls.CheckBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Audit through Associations are plain Buttons. Each posts back and raises its own Click, and
    ''' a Handles clause in this partial class can attach to it.
    ''' </summary>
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
    ''' A Literal renders its text with no wrapping element, unlike the Label controls declared
    ''' here, so message text is placed into the page as given.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' This field is Private and typed Object, so it is not one of the control fields. A generated
    ''' class derived from this page cannot assign it, so it stays Nothing unless code in this class
    ''' sets it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The page class needs a public parameterless constructor because ASP.NET creates the page
    ''' through a generated class derived from this one. Adding required parameters would stop the
    ''' page from loading.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
