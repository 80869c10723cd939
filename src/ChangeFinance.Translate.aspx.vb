' Sets the change finance page's captions and tooltips, handles its navigation links, and resets
' its form. Translate looks up every caption in Application state under a key made of the
' session's Language value, a space and an English phrase, and LoadToolTips sets fixed English
' tooltips. The navigation handlers call SaveDirtyData (Logout instead abandons the session) and
' then redirect. When the session's Tracing value is "False", each handler sends any runtime error
' to a label that simply exits; otherwise errors reach ASP.NET's normal error handling. Clear_Info
' blanks the form, drops the page's session keys and reloads ChangeFinance.aspx.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System
Imports System.Math
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports Microsoft.VisualBasic

Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds each key by joining the language to the phrase, so Language "French" reads the entry
    ''' "French Change Finances". A missing entry makes Application.Item return Nothing, and the
    ''' control is left with no caption instead of raising an error.
    ''' </summary>
    Private Sub Translate()
        ChangeFinancesLabel.Text = Application.Item(Session.Item("Language") & " Change Finances")
        CostInformationLabel.Text = Application.Item(Session.Item("Language") & " Cost Information")
        'Menu Translation Section
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ChangeButton.Text = Application.Item(Session.Item("Language") & " Change")
        ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
        ' The Task control reads the plural key " Tasks", and Finance further down reads "
        ' Finances".
        Task.Text = Application.Item(Session.Item("Language") & " Tasks")
        Approvals.Text = Application.Item(Session.Item("Language") & " Approvals")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Finance.Text = Application.Item(Session.Item("Language") & " Finances")
        'Form Text Translation Section
        CostCenterLabel.Text = Application.Item(Session.Item("Language") & " Cost Center Code")
        CostCenterNameLabel.Text = Application.Item(Session.Item("Language") & " Cost Center Name")
        CostDateLabel.Text = Application.Item(Session.Item("Language") & " Cost Date")
        DescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        CostCategoryLabel.Text = Application.Item(Session.Item("Language") & " Cost Category")
        CostTypeLabel.Text = Application.Item(Session.Item("Language") & " Cost Type")
        CostTermLabel.Text = Application.Item(Session.Item("Language") & " Cost Term")
        CurrencyLabel.Text = Application.Item(Session.Item("Language") & " Currency")
        UnitPriceLabel.Text = Application.Item(Session.Item("Language") & " Unit Price")
        SalesTaxLabel.Text = Application.Item(Session.Item("Language") & " Sales Tax")
        CostLabel.Text = Application.Item(Session.Item("Language") & " Cost Amount")
        GeneralFinancialInformationLabel.Text = Application.Item(Session.Item("Language") & " General Financial Information")
        BudgetCodeLabel.Text = Application.Item(Session.Item("Language") & " Budget Code")
        AccountingCodeLabel.Text = Application.Item(Session.Item("Language") & " Accounting Code")
        ' Keys such as " PO#", " Invoice#" and " Project#" include the "#" sign, so the stored
        ' entries must include it as well.
        PONumberLabel.Text = Application.Item(Session.Item("Language") & " PO#")
        InvoiceNumberLabel.Text = Application.Item(Session.Item("Language") & " Invoice#")
        PurchaseDateLabel.Text = Application.Item(Session.Item("Language") & " Purchase Date")
        ProjectNumberLabel.Text = Application.Item(Session.Item("Language") & " Project#")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session.Item("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        CreatetNewChangeRequest.Text = Application.Item(Session.Item("Language") & " New Change Request")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CreateNewTask.Text = Application.Item(Session.Item("Language") & " Create Task")
        ' Clear_Info sets the Save caption again with this same key, so both places must change
        ' together.
        SaveFinance.Text = Application.Item(Session.Item("Language") & " Save")
        ClearFinance.Text = Application.Item(Session.Item("Language") & " Clear")
        RemoveFinance.Text = Application.Item(Session.Item("Language") & " Delete")
        ' The Yes and No buttons are translated with the rest of the page.
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        Attributes.Text = Application.Item(Session.Item("Language") & " Request Fields")
    End Sub

    Private Sub LoadToolTips()
        ' Tooltips are set only when Language is exactly "English"; for any other value, or no
        ' value at all, the tooltips keep the text given in markup.
        If Session.Item("Language") = "English" Then
            SearchButton.ToolTip = "Search  Changes"
            ChangeButton.ToolTip = "Create and View Changes"
            Attachments.ToolTip = "Create and View the Attachments for this Change"
            Associations.ToolTip = "Create and View the Associations for this Change"
            Audit.ToolTip = "View the Audit History for this Audit"
            PurchaseDate.ToolTip = " Select the Purchase Date for this Finance Record"
            PONumber.ToolTip = "Enter in the PO#"
            ProjectNumber.ToolTip = "Enter in the Project Number"
            InvoiceNumber.ToolTip = "Enter in the Invoice Number"
            ' For the cost center, category, budget, accounting, type and term fields, the tooltip
            ' goes on the label control, so it shows when the pointer is over the caption.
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
            ' The DBID, submitter and date fields shown here are the same ones Clear_Info blanks.
            DBID.ToolTip = "This is the unique database ID for the Finance Record"
            Submitter.ToolTip = "This is the login that created this record"
            SubmitDate.ToolTip = "This is the date the this record was created"
            LastModifiedDate.ToolTip = "This is the date that the record was modified"
            LastModifiedBy.ToolTip = "This is the login that last modified this record"
            SaveFinance.ToolTip = "Click here to save this record"
            ClearFinance.ToolTip = "Click here to clear this record"
            RemoveFinance.ToolTip = "Click here to remove this record"
            Search.ToolTip = "Click here to search finances"
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' The handler is installed only when Tracing equals "False"; for any other value, errors
        ' propagate.
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        ' SaveDirtyData runs before the redirect because Response.Redirect ends the request, so no
        ' code after it runs.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
' A successful run also falls through to this label; the label only marks where the handler jumps,
' and execution ends at Exit Sub either way.
PageError: 'we only want to exit the function no error handling required.
        Exit Sub
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        ' Logout skips SaveDirtyData and abandons the session before going to Login.aspx, so every
        ' session value, including Language, is discarded.
        Session.Abandon()
        Response.Redirect("Login.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub
    End Sub
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeSearch.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub
    End Sub
    ''' <summary>
    ''' Follows the same save-then-redirect pattern, going to ChangeComponents.aspx.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeComponents.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub

    End Sub
    ''' <summary>
    ''' Saves the current data, then opens the associations page for this change.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeAssociations.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub

    End Sub
    ''' <summary>
    ''' Saves the current data, then opens the attachments page for this change.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub

    End Sub

    ''' <summary>
    ''' All of the reset work is in Clear_Info, which installs its own error handler under the same
    ''' Tracing rule.
    ''' </summary>
    Private Sub ClearFinance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearFinance.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        Clear_Info()
PageError: 'we only want to exit the function no error handling required.
        Exit Sub
    End Sub

    ''' <summary>
    ''' Steps run in this order: ClearDirtyData, blank the fields, remove the session keys, restore
    ''' the Save caption, and redirect last, because nothing after Response.Redirect executes.
    ''' </summary>
    Private Sub Clear_Info()
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        ClearDirtyData()
        PONumber.Text = ""
        PurchaseDate.Text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        ' Each drop-down gets its first item's text blanked and that item selected, so the list
        ' shows an empty choice. A list with no items throws here; under the handler, that exits
        ' the method before the redirect.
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
        ' The free-text price, tax, currency, date and amount boxes are emptied directly.
        UnitPrice.Text = ""
        SalesTax.Text = ""
        Currency.Text = ""
        CostCenterName.Items.Item(0).Text = ""
        CostCenterName.SelectedIndex = 0
        CostDate.Text = ""
        CostAmount.Text = ""
        ' The record ID and the audit fields are blanked, so no existing record appears loaded.
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' Removes the three per-page session keys, so the next load starts without them.
        Session.Remove("ChangeFinancePageIndex")
        Session.Remove("HighlightedChangeFinanceID")
        Session.Remove("RecordLockChangeFinanceID")
        ' Puts back the translated Save caption, using the same key as Translate.
        SaveFinance.Text = Application.Item(Session.Item("Language") & " Save")
        ' Reloads the page with a fresh request, so it is built again from the cleared session
        ' state.
        Response.Redirect("ChangeFinance.aspx")
PageError: 'we only want to exit the function no error handling required.
        Exit Sub

    End Sub


End Class
