Imports System.Web.UI.WebControls
Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    '''<summary>
    '''About control.
    '''</summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LinkButton3 control.
    '''</summary>
    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangePassword control.
    '''</summary>
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Logout control.
    '''</summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Associations control.
    '''</summary>
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SearchButton control.
    '''</summary>
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ChangeFinanceLabel control.
    '''</summary>
    Protected WithEvents ChangeFinanceLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostCenterLabel control.
    '''</summary>
    Protected WithEvents CostCenterLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BudgetCodeLabel control.
    '''</summary>
    Protected WithEvents BudgetCodeLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AccountingCodeLabel control.
    '''</summary>
    Protected WithEvents AccountingCodeLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PONumber control.
    '''</summary>
    Protected WithEvents PONumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PurchaseDateLabel control.
    '''</summary>
    Protected WithEvents PurchaseDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''InvoiceNumberLabel control.
    '''</summary>
    Protected WithEvents InvoiceNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UnitPriceLabel control.
    '''</summary>
    Protected WithEvents UnitPriceLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SalesTaxLabel control.
    '''</summary>
    Protected WithEvents SalesTaxLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PurchaseDate control.
    '''</summary>
    Protected WithEvents PurchaseDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InvoiceNumber control.
    '''</summary>
    Protected WithEvents InvoiceNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''UnitPrice control.
    '''</summary>
    Protected WithEvents UnitPrice As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SalesTax control.
    '''</summary>
    Protected WithEvents SalesTax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Currency control.
    '''</summary>
    Protected WithEvents Currency As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BudgetCode control.
    '''</summary>
    Protected WithEvents BudgetCode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AccountingCode control.
    '''</summary>
    Protected WithEvents AccountingCode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PONumberLabel control.
    '''</summary>
    Protected WithEvents PONumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostLabel control.
    '''</summary>
    Protected WithEvents CostLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CurrencyLabel control.
    '''</summary>
    Protected WithEvents CurrencyLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DescriptionLabel control.
    '''</summary>
    Protected WithEvents DescriptionLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Description control.
    '''</summary>
    Protected WithEvents Description As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CostCategoryLabel control.
    '''</summary>
    Protected WithEvents CostCategoryLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostCategory control.
    '''</summary>
    Protected WithEvents CostCategory As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CostTypeLabel control.
    '''</summary>
    Protected WithEvents CostTypeLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostType control.
    '''</summary>
    Protected WithEvents CostType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''GeneralFinancialInformationLabel control.
    '''</summary>
    Protected WithEvents GeneralFinancialInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostInformationLabel control.
    '''</summary>
    Protected WithEvents CostInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MainConsole control.
    '''</summary>
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Attachments control.
    '''</summary>
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DataGrid1 control.
    '''</summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''NumFoundLabel control.
    '''</summary>
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Search control.
    '''</summary>
    Protected WithEvents Search As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DBID control.
    '''</summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SaveFinance control.
    '''</summary>
    Protected WithEvents SaveFinance As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''No control.
    '''</summary>
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Yes control.
    '''</summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CreatetNewChange control.
    '''</summary>
    Protected WithEvents CreatetNewChange As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Audit control.
    '''</summary>
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Submitter control.
    '''</summary>
    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SubmitterLabel control.
    '''</summary>
    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SubmitDateLabel control.
    '''</summary>
    Protected WithEvents SubmitDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SubmitDate control.
    '''</summary>
    Protected WithEvents SubmitDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedByLabel control.
    '''</summary>
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedBy control.
    '''</summary>
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedDateLabel control.
    '''</summary>
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedDate control.
    '''</summary>
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ProjectNumberLabel control.
    '''</summary>
    Protected WithEvents ProjectNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ProjectNumber control.
    '''</summary>
    Protected WithEvents ProjectNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CostAmount control.
    '''</summary>
    Protected WithEvents CostAmount As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CostDate control.
    '''</summary>
    Protected WithEvents CostDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CostDateLabel control.
    '''</summary>
    Protected WithEvents CostDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostTermLabel control.
    '''</summary>
    Protected WithEvents CostTermLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostTerm control.
    '''</summary>
    Protected WithEvents CostTerm As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CostCenterNameLabel control.
    '''</summary>
    Protected WithEvents CostCenterNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SystemInformationLabel control.
    '''</summary>
    Protected WithEvents SystemInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DBIDLabel control.
    '''</summary>
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CostCenterName control.
    '''</summary>
    Protected WithEvents CostCenterName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CostCenterCode control.
    '''</summary>
    Protected WithEvents CostCenterCode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ClearFinance control.
    '''</summary>
    Protected WithEvents ClearFinance As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Finance control.
    '''</summary>
    Protected WithEvents Finance As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''RemoveFinance control.
    '''</summary>
    Protected WithEvents RemoveFinance As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SumLabel control.
    '''</summary>
    Protected WithEvents SumLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ChangeButton control.
    '''</summary>
    Protected WithEvents ChangeButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ImpactedAreas control.
    '''</summary>
    Protected WithEvents ImpactedAreas As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Task control.
    '''</summary>
    Protected WithEvents Task As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Approvals control.
    '''</summary>
    Protected WithEvents Approvals As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Worklogs control.
    '''</summary>
    Protected WithEvents Worklogs As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ChangeFinancesLabel control.
    '''</summary>
    Protected WithEvents ChangeFinancesLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ChangeConsole control.
    '''</summary>
    Protected WithEvents ChangeConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''CreateNewTask control.
    '''</summary>
    Protected WithEvents CreateNewTask As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''CreatetNewChangeRequest control.
    '''</summary>
    Protected WithEvents CreatetNewChangeRequest As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''HelpLink control.
    '''</summary>
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''PageLabel1 control.
    '''</summary>
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Attributes control.
    '''</summary>
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The DebuggerNonUserCode attribute marks this constructor as non-user code, so with Just My
    ''' Code enabled the debugger steps over it and does not stop inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
    End Sub

End Class
