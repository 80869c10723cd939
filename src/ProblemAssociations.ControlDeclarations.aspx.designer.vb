Partial Public Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is bound by ASP.NET to the markup control whose ID matches its name, so renaming
    ''' one side only leaves the field Nothing and any use throws a NullReferenceException.
    ''' WithEvents is what lets Handles clauses attach handlers to these controls; a field declared
    ''' without it could still be read but not named in a Handles clause.
    ''' </summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents EAModuleID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssociationSummaryLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' When its page changes, a DataGrid raises PageIndexChanged but does not move to the new page
    ''' itself, so the handler must set CurrentPageIndex and bind the data again. A CurrentPageIndex
    ''' outside the page count raises an error when the grid is bound.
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

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' ASP.NET creates the page through a parameterless constructor, so one must remain if other
    ''' constructors are ever added.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
