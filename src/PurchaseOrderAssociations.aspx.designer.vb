Option Strict On
Option Explicit On


Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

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

    Protected WithEvents GlobalCriteria As Global.System.Web.UI.WebControls.CheckBox

    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents PrimaryDescription As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents PrimaryDescriptionLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Costs As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Tasks As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Whiteboard As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Approvals As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Schedule As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Change As Global.System.Web.UI.WebControls.Button

    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Linkbutton4 As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    Protected WithEvents PreviewPurchaseOrderButton As Global.System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
