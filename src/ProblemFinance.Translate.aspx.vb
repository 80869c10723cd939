' The partial page class localizes the finance tab of a problem record and handles its navigation,
' logout and clear buttons. Translate sets captions from the application-level "Item" lookup.
' LoadToolTips supplies hover text only for English. The navigation handlers call SaveDirtyData
' before redirecting, while Logout abandons the session without it. Clear_Info resets the finance
' form to a blank record and sets the session grid page back to the first page. Every handler
' swallows errors only when the session "Tracing" flag is the string "False".
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports Biz.Problems.Config
Imports Biz.Problems
Imports Biz.Problems.Tabs


Partial Public Class ProblemFinance
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills in fixed English hover text for the tab buttons, finance fields and console buttons.
    ''' </summary>
    Private Sub LoadToolTips()
        ' Only the exact value "English" matches, so for any other language this method changes no
        ' tooltip.
        If Session("Language") = "English" Then
            'Search
            SearchButton.ToolTip = "Search  Problems"
            '    Buttons
            ProblemButton.ToolTip = "Create and View Problems"
            Attachments.ToolTip = "Create and View the Attachments for this Problem"
            Associations.ToolTip = "Create and View the Associations for this Problem"
            Audit.ToolTip = "View the Audit History for this Audit"
            'Finance
            PurchaseDate.ToolTip = " Select the Purchase Date for this Finance Record"
            PONumber.ToolTip = "Enter in the PO#"
            ProjectNumber.ToolTip = "Enter in the Project Number"
            InvoiceNumber.ToolTip = "Enter in the Invoice Number"
            ' The tips for cost center code, cost category, budget code, accounting code, cost
            ' type, cost center name and cost term go on the label controls rather than the
            ' inputs, so hovering the label shows them.
            CostCenterLabel.ToolTip = "Enter in the Cost Center Code"
            Description.ToolTip = "Enter in the Description for this Finance Record"
            CostCategoryLabel.ToolTip = "Enter in the Cost Category"
            BudgetCodeLabel.ToolTip = "Enter in the Budget Code"
            AccountingCodeLabel.ToolTip = "Enter in the Accounting Code"
            CostTypeLabel.ToolTip = "Enter in the Cost Type"
            UnitPrice.ToolTip = "Enter in the Unit Price"
            SalesTax.ToolTip = "Enter in the Sales Tax"
            CostAmount.ToolTip = "Enter in the Cost Amount"
            Currency.ToolTip = "Enter in the Currency"
            CostDate.ToolTip = "Enter in the Cost Date"
            CostCenterNameLabel.ToolTip = "Enter in the Cost Center Name"
            CostTermLabel.ToolTip = "Enter in the Cost Term"
            ' The DBID, submitter and modified fields carry read-style tips because they describe
            ' audit data rather than user input.
            DBID.ToolTip = "This is the unique database ID for the Finance Record"
            Submitter.ToolTip = "This is the login that created this record"
            SubmitDate.ToolTip = "This is the date the this record was created"
            LastModifiedDate.ToolTip = "This is the date that the record was modified"
            LastModifiedBy.ToolTip = "This is the login that last modified this record"
            'Console Buttons
            SaveFinance.ToolTip = "Click here to save this record"
            ClearFinance.ToolTip = "Click here to clear this record"
            RemoveFinance.ToolTip = "Click here to remove this record"

        End If
    End Sub
    ''' <summary>
    ''' Sets each caption from Application("Item"), using a key made of the session language, a
    ''' space, then a fixed phrase, so adding a control means adding a matching key for every
    ''' language.
    ''' </summary>
    Private Sub Translate()
        ' With Session("Language") = "English" the key here becomes "English Search", and the
        ' value stored under that key becomes the button text.
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        ProblemButton.Text = Application("Item")(Session("Language") & " Problem")
        ImpactedAreas.Text = Application("Item")(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application("Item")(Session("Language") & " Worklogs")
        Finance.Text = Application("Item")(Session("Language") & " Finances")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        Resolution.Text = Application("Item")(Session("Language") & " Resolution")
        CostCenterLabel.Text = Application("Item")(Session("Language") & " Cost Center Code")
        CostCenterNameLabel.Text = Application("Item")(Session("Language") & " Cost Center Name")
        CostDateLabel.Text = Application("Item")(Session("Language") & " Cost Date")
        DescriptionLabel.Text = Application("Item")(Session("Language") & " Description")
        CostCategoryLabel.Text = Application("Item")(Session("Language") & " Cost Category")
        CostTypeLabel.Text = Application("Item")(Session("Language") & " Cost Type")
        CostTermLabel.Text = Application("Item")(Session("Language") & " Cost Term")
        CurrencyLabel.Text = Application("Item")(Session("Language") & " Currency")
        UnitPriceLabel.Text = Application("Item")(Session("Language") & " Unit Price")
        SalesTaxLabel.Text = Application("Item")(Session("Language") & " Sales Tax")
        CostLabel.Text = Application("Item")(Session("Language") & " Cost Amount")
        AccountingCodeLabel.Text = Application("Item")(Session("Language") & " Accounting Code")
        BudgetCodeLabel.Text = Application("Item")(Session("Language") & " Budget Code")
        ' Keys must match character for character, so this one is "English PO#" with no space
        ' before the '#', as are the Invoice# and Project# keys below.
        PONumberLabel.Text = Application("Item")(Session("Language") & " PO#")
        InvoiceNumberLabel.Text = Application("Item")(Session("Language") & " Invoice#")
        PurchaseDateLabel.Text = Application("Item")(Session("Language") & " Purchase Date")
        ProjectNumberLabel.Text = Application("Item")(Session("Language") & " Project#")

        CostInformationLabel.Text = Application("Item")(Session("Language") & " Cost Information")
        GeneralFinancialInformationLabel.Text = Application("Item")(Session("Language") & " General Financial Information")
        'Console Buttons
        SaveFinance.Text = Application("Item")(Session("Language") & " Save")
        ClearFinance.Text = Application("Item")(Session("Language") & " Clear")
        RemoveFinance.Text = Application("Item")(Session("Language") & " Delete")
        CreateNewProblemRequest.Text = Application("Item")(Session("Language") & " New Problem Request")
        No.Text = Application("Item")(Session("Language") & " No")
        Yes.Text = Application("Item")(Session("Language") & " Yes")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        ChangeConsole.Text = Application("Item")(Session("Language") & " Incident Console")
        LinkButton3.Text = Application("Item")(Session("Language") & " Start New Problem")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        LinkButton3.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        Logout.Text = Application("Item")(Session("Language") & " Logout")

    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' With Tracing "False", any error jumps to errorhandler at the end of the sub and is
        ' dropped, leaving the user on this page; any other value, including a missing session
        ' entry, lets errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' The save runs before the redirect because Response.Redirect ends the response, so no
        ' code after it in this handler runs.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
errorhandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' No SaveDirtyData call comes before Abandon, so pending edits on this tab are not saved
        ' on logout.
        Session.Abandon()
        Response.Redirect("Login.aspx")
errorhandler:
    End Sub


    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ProblemSearch.aspx")
errorhandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")
errorhandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")
errorhandler:
    End Sub

    Private Sub ClearFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFinance.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler

        ' Clearing is delegated so the same reset can be reached from other code in the class.
        Clear_Info()
errorhandler:
    End Sub

    ''' <summary>
    ''' Turns the finance form into an empty new-record state and resets the buttons and grid paging
    ''' to match.
    ''' </summary>
    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' The dirty-data tracking is cleared before the fields are blanked.
        ClearDirtyData()
        PONumber.Text = ""
        PurchaseDate.Text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        ' Each dropdown is reset by blanking the text of its first item and selecting it, so every
        ' list must hold at least one item; an empty list throws here, and with tracing off the
        ' fields after it stay unchanged.
        CostCategory.Items.Item(0).Text = ""
        CostCategory.SelectedIndex = 0
        Description.Text = ""
        CostCenterCode.Items.Item(0).Text = ""
        CostCenterCode.SelectedIndex = 0
        BudgetCode.Items.Item(0).Text = ""
        BudgetCode.SelectedIndex = 0
        AccountingCode.Items.Item(0).Text = ""
        AccountingCode.SelectedIndex = 0
        CostTerm.Items.Item(0).Text = ""
        CostTerm.SelectedIndex = 0
        CostType.Items.Item(0).Text = ""
        CostType.SelectedIndex = 0
        UnitPrice.Text = ""
        SalesTax.Text = ""
        Currency.Text = ""
        CostCenterName.Items.Item(0).Text = ""
        CostCenterName.SelectedIndex = 0
        CostDate.Text = ""
        CostAmount.Text = ""
        ' Clearing the database ID and audit fields leaves no record identity on the form, so the
        ' form represents a new, unsaved record.
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' Delete and its Yes/No confirmation stay disabled until something else re-enables them,
        ' because a blank form has nothing to remove.
        RemoveFinance.Text = Application("Item")(Session("Language") & " Delete")
        RemoveFinance.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        ' The save caption is restored from the same language lookup that Translate uses for this
        ' button.
        SaveFinance.Text = Application("Item")(Session("Language") & " Save")
        ' The stored grid page is dropped and then set to 0, so the finance list reopens on its
        ' first page.
        Session.Remove("ProblemFinanceDatagridPage")
        Session.Add("ProblemFinanceDataGridPage", 0)
errorhandler:
    End Sub
End Class
