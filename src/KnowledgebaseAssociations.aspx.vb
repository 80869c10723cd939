' Declares the code-behind class for an ASP.NET Web Forms page and gives typed references to that
' page's server controls, with no page logic of its own. Every control field is declared
' WithEvents, so any method of this class with a Handles clause can attach to that control's
' events. The fields are Protected, so the runtime can fill each one with the markup control whose
' ID matches the field name.
Public Partial Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' The constructor only chains to the Page base constructor. It does not call
    ''' InitializeComponent, which is empty anyway, so page setup here adds no behaviour.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' A field in this block is filled only when the markup has a control whose ID equals its name.
    ''' If a field is renamed without changing that ID, or the other way round, the field stays
    ''' Nothing and any use of it throws a NullReferenceException.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is a Button, while the nearby navigation fields are LinkButtons. Each field's
    ''' declared type must match the type of its control in the markup.
    ''' </summary>
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' EAModule, AssociatedEAModule, AssociationType, Status and PreSavedCriteria are drop-down
    ''' lists. Their items come from the markup or from other code, because this class fills none of
    ''' them.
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
    ''' The two grids are plain DataGrid fields. Any columns, data binding or paging for them are
    ''' set outside this class.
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
    Protected WithEvents GlobalCriteria As System.Web.UI.WebControls.CheckBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attach As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentSearch As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ErrorMessage is a Literal rather than a Label, so whatever text is given to it renders
    ''' without a surrounding element.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    ' NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object


#End Region

    
End Class
