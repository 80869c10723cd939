' Code-behind for the software finance page that sets its visible text, handles its navigation
' buttons and resets its finance form. Translate fills button and label captions from Application
' state using the session language, and LoadToolTips adds English-only hover text. The navigation
' handlers call SaveDirtyData before redirecting to a sibling page, except Logout, which abandons
' the session first. Clear_Info empties every input, disables the delete confirmation controls and
' resets the finance grid's session paging keys. Every handler enables its error trap only when
' Session("Tracing") is the string "False".
Imports System.Data.OleDb
Imports System.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is looked up under a key made of the session language, a space and an English
    ''' phrase. For example, Language "English" reads the Application item "English Cost Date". A
    ''' missing key returns Nothing from Application state rather than raising an error.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        SoftwareButton.Text = Application.Item(Session("Language") & " Software")
        Components.Text = Application.Item(Session("Language") & " Licenses")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finance.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        SoftwareFinancingLabel.Text = Application.Item(Session("Language") & " Software Finances")
        CostInformationLabel.Text = Application.Item(Session("Language") & " Cost Information")
        CostCenterLabel.Text = Application.Item(Session("Language") & " Cost Center Code")
        CostCenterNameLabel.Text = Application.Item(Session("Language") & " Cost Center Name")
        CostDateLabel.Text = Application.Item(Session("Language") & " Cost Date")
        CostCategoryLabel.Text = Application.Item(Session("Language") & " Cost Category")
        ClearFinance.Text = Application.Item(Session("Language") & " Clear")
        CostTypeLabel.Text = Application.Item(Session("Language") & " Cost Type")
        CostTermLabel.Text = Application.Item(Session("Language") & " Cost Term")
        CurrencyLabel.Text = Application.Item(Session("Language") & " Currency")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        UnitPriceLabel.Text = Application.Item(Session("Language") & " Unit Price")
        SalesTaxLabel.Text = Application.Item(Session("Language") & " Sales Tax")
        CostLabel.Text = Application.Item(Session("Language") & " Cost Amount")
        GeneralFinancialInformationLabel.Text = Application.Item(Session("Language") & " General Financial Information")
        BudgetCodeLabel.Text = Application.Item(Session("Language") & " Budget Code")
        AccountingCodeLabel.Text = Application.Item(Session("Language") & " Accounting Code")
        PONumberLabel.Text = Application.Item(Session("Language") & " PO#")
        InvoiceNumberLabel.Text = Application.Item(Session("Language") & " Invoice #")
        PurchaseDateLabel.Text = Application.Item(Session("Language") & " Purchase Date")
        ProjectNumberLabel.Text = Application.Item(Session("Language") & " Project #")
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        SaveFinance.Text = Application.Item(Session("Language") & " Save")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SoftwareConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ' LinkButton3 is the control for the profile-change link; its caption uses the "Change My
        ' Profile" key.
        LinkButton3.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreatetNewSoftware.Text = Application.Item(Session("Language") & " Create New Software")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub


    ''' <summary>
    ''' Tooltips are assigned only when the language is exactly "English". Any other language leaves
    ''' the tooltips as they already are, untranslated.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            Schedule.ToolTip = "Click Here to Create/View Schedules for this Software"
            SearchButton.ToolTip = "Search  Softwares"
            SoftwareButton.ToolTip = "Create and View Softwares"
            Components.ToolTip = "Create and View the Components for this Software"
            Attributes.ToolTip = " Create and View the Attributes for this Software"
            Attachments.ToolTip = "Create and View the Attachments for this Software"
            Associations.ToolTip = "Create and View the Associations for this Software"
            Audit.ToolTip = "View the Audit History for this Audit"
            PurchaseDate.ToolTip = " Select the Purchase Date for this Finance Record"
            PONumber.ToolTip = "Enter in the PO#"
            ProjectNumber.ToolTip = "Enter in the Project Number"
            InvoiceNumber.ToolTip = "Enter in the Invoice Number"
            ' For the cost center, category, budget, accounting, type, cost center name and term
            ' fields, the tooltip goes on the caption label, not on the input control.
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
            DBID.ToolTip = "This is the unique database ID for the Finance Record"
            Submitter.ToolTip = "This is the login that created this record"
            SubmitDate.ToolTip = "This is the date the this record was created"
            LastModifiedDate.ToolTip = "This is the date that the record was modified"
            LastModifiedBy.ToolTip = "This is the login that last modified this record"
            SaveFinance.ToolTip = "Click here to save this record"
            ClearFinance.ToolTip = "Click here to clear this record"
            RemoveFinance.ToolTip = "Click here to remove this record"
        End If
    End Sub


    ''' <summary>
    ''' Saves any pending edits through SaveDirtyData, then sends the user to the password change
    ''' page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' The trap is enabled only when Tracing equals "False". Any other value, including an
        ' unset session entry, lets errors propagate to the page's normal error handling so they
        ' can be traced.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
' Any trapped error jumps here and the sub ends quietly. Normal flow also reaches this label, but
' it does nothing more.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one does not call SaveDirtyData before leaving.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Abandon clears the session state, so the language and record keys used by the other
        ' methods are gone by the time the login page loads.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Each of the following navigation handlers repeats the same pattern: enable the trap, call
    ''' SaveDirtyData, then redirect.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub SoftwareButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Software.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The Components button opens the licenses page, matching its "Licenses" caption in Translate.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareLicenses.aspx")
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAttachments.aspx")
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Clears the form and its session paging and lock keys, then reloads this same page so it
    ''' starts again from a fresh request.
    ''' </summary>
    Private Sub ClearFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFinance.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Clear_Info()
        ' The redirect comes after Clear_Info, so the session keys are already removed when the
        ' reloaded page reads them.
        Response.Redirect("SoftwareFinance.aspx")
ErrorHandler:

    End Sub


    ''' <summary>
    ''' Resets every finance input and the audit fields to empty and disables the delete
    ''' confirmation. It also drops the session keys that remember the selected row, grid page and
    ''' record lock.
    ''' </summary>
    Private Sub Clear_Info()

        'Added 11/14/07
        ClearDirtyData()

        PONumber.Text = ""
        PurchaseDate.Text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        ' Each drop-down gets the text of its first item overwritten with an empty string, and
        ' that item is then selected, so the list shows a blank choice.
        CostCategory.Items(0).Text = ""
        CostCategory.SelectedIndex = 0
        Description.Text = ""
        CostCenterCode.Items(0).Text = ""
        CostCenterCode.SelectedIndex = 0
        BudgetCode.Items(0).Text = ""
        BudgetCode.SelectedIndex = 0
        AccountingCode.Items(0).Text = ""
        AccountingCode.SelectedIndex = 0
        CostTerm.Items(0).Text = ""
        CostTerm.SelectedIndex = 0
        CostType.Items(0).Text = ""
        CostType.SelectedIndex = 0
        UnitPrice.Text = ""
        SalesTax.Text = ""
        Currency.Text = ""
        CostCenterName.Items(0).Text = ""
        CostCenterName.SelectedIndex = 0
        CostDate.Text = ""
        CostAmount.Text = ""
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' The delete button and its Yes/No confirmation are all disabled because no record is
        ' loaded after clearing.
        RemoveFinance.Enabled = False
        ' Restores the plain Delete caption in case it was changed for a confirmation prompt.
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False


        'this resets the datagrid page_index and db so that the save datagrid will come up on page 1
        Session.Remove("HighlightedSoftwareFinanceID")
        Session.Remove("SoftwareFinancesPageIndex")
        ' Removing the lock key clears the session's record-lock marker for the finance record.
        Session.Remove("RecordLockSoftwareFinanceID")
        ' The page index is put back as 0 rather than left absent, so a later read of the key
        ' finds page 0 instead of Nothing.
        Session.Add("SoftwareFinancesPageIndex", 0)
        ' Setting the grid's page index here keeps the control in step with the session value for
        ' the current request.
        DataGrid1.CurrentPageIndex = 0
        ' Resets the Save button caption to the translated "Save" text for the session language.
        SaveFinance.Text = Application.Item(Session("Language") & " Save")
    End Sub


End Class
