' Sets the captions and tooltips of a component's finance-record page in the session's language,
' and handles its navigation, logout and clear buttons. Translate looks up each caption in
' application state under a key made of the session language, a space and an English phrase.
' LoadToolTips fills tooltips only when that language is "English". The navigation handlers call
' SaveDirtyData before redirecting, while the clear button resets the form and the finance paging,
' highlight and lock session keys through Clear_Info, then reloads the page. When session
' "Tracing" is "False", an error in a handler jumps to a label at its end, so the handler stops
' silently.
Partial Class ComponentFinances
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is read as Application(language &amp; " " &amp; phrase); with
    ''' Session("Language") = "French", SearchButton gets Application("French Search"). A missing
    ''' key yields Nothing, so that control ends up with no caption, and every phrase used here must
    ''' exist in the table for each supported language.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = CType(Application.Item(Session("Language") & " Search"), String)

        Components.Text = CType(Application.Item(Session("Language") & " Component"), String)

        AssetButton.Text = CType(Application.Item(Session("Language") & " Asset"), String)

        Attributes.Text = CType(Application.Item(Session("Language") & " Attributes"), String)

        Finance.Text = CType(Application.Item(Session("Language") & " Finances"), String)

        Attachments.Text = CType(Application.Item(Session("Language") & " Attachments"), String)

        Associations.Text = CType(Application.Item(Session("Language") & " Associations"), String)

        Audit.Text = CType(Application.Item(Session("Language") & " Audit"), String)

        ComponentFinanceLabel.Text = CType(Application.Item(Session("Language") & " Component Finances"), String)

        CostInformationLabel.Text = CType(Application.Item(Session("Language") & " Cost Information"), String)

        CostCenterLabel.Text = CType(Application.Item(Session("Language") & " Cost Center Code"), String)

        CostCenterNameLabel.Text = CType(Application.Item(Session("Language") & " Cost Center Name"), String)

        CostDateLabel.Text = CType(Application.Item(Session("Language") & " Cost Date"), String)

        DescriptionLabel.Text = CType(Application.Item(Session("Language") & " Description"), String)

        ClearFinance.Text = CType(Application.Item(Session("Language") & " Clear"), String)

        CostCategoryLabel.Text = CType(Application.Item(Session("Language") & " Cost Category"), String)

        CostTypeLabel.Text = CType(Application.Item(Session("Language") & " Cost Type"), String)

        CostTermLabel.Text = CType(Application.Item(Session("Language") & " Cost Term"), String)

        CurrencyLabel.Text = CType(Application.Item(Session("Language") & " Currency"), String)

        UnitPriceLabel.Text = CType(Application.Item(Session("Language") & " Unit Price"), String)

        SalesTaxLabel.Text = CType(Application.Item(Session("Language") & " Sales Tax"), String)

        CostLabel.Text = CType(Application.Item(Session("Language") & " Cost Amount"), String)

        GeneralFinancialInformationLabel.Text = CType(Application.Item(Session("Language") & " General Financial Information"), String)

        BudgetCodeLabel.Text = CType(Application.Item(Session("Language") & " Budget Code"), String)

        AccountingCodeLabel.Text = CType(Application.Item(Session("Language") & " Accounting Code"), String)

        ' These keys keep the '#' exactly as written, "PO#" with no space but "Invoice #" and
        ' "Project #" with one, so table entries must match character for character.
        PONumberLabel.Text = CType(Application.Item(Session("Language") & " PO#"), String)
        InvoiceNumberLabel.Text = CType(Application.Item(Session("Language") & " Invoice #"), String)
        PurchaseDateLabel.Text = CType(Application.Item(Session("Language") & " Purchase Date"), String)
        ProjectNumberLabel.Text = CType(Application.Item(Session("Language") & " Project #"), String)

        SaveFinance.Text = CType(Application.Item(Session("Language") & " Save"), String)
        ' The remove button and Clear_Info both use the " Delete" phrase, so the two places stay
        ' consistent.
        RemoveFinance.Text = CType(Application.Item(Session("Language") & " Delete"), String)
        Yes.Text = CType(Application.Item(Session("Language") & " Yes"), String)
        No.Text = CType(Application.Item(Session("Language") & " No"), String)


        CreateNewComponent.Text = CType(Application.Item(Session("Language") & " Create New Component"), String)
        MainConsole.Text = CType(Application.Item(Session("Language") & " Main Console"), String)
        AssetConsole.Text = CType(Application.Item(Session("Language") & " Asset Console"), String)
        HelpLink.Text = CType(Application.Item(Session("Language") & " Help"), String)
        ' LinkButton3 carries the change-profile link caption.
        LinkButton3.Text = CType(Application.Item(Session("Language") & " Change My Profile"), String)
        ChangePassword.Text = CType(Application.Item(Session("Language") & " Change My Password"), String)

        CreatetNewAsset.Text = CType(Application.Item(Session("Language") & " Create New Asset"), String)
        Logout.Text = CType(Application.Item(Session("Language") & " Logout"), String)
    End Sub

    ''' <summary>
    ''' For any language other than "English" nothing is assigned, so tooltips stay as set in the
    ''' page markup.
    ''' </summary>
    Private Sub LoadToolTips()
        If (Session("Language") = "English") Then
            SearchButton.ToolTip = "Search  Assets"

            AssetButton.ToolTip = "Create and View Assets"

            Components.ToolTip = "Create and View the Components for this Asset"

            Attributes.ToolTip = " Create and View the Attributes for this Asset"

            Attachments.ToolTip = "Create and View the Attachments for this Asset"
            Associations.ToolTip = "Create and View the Associations for this Asset"

            Audit.ToolTip = "View the Audit History for this Audit"

            PurchaseDate.ToolTip = " Select the Purchase Date for this Finance Record"

            PONumber.ToolTip = "Enter in the PO#"

            ProjectNumber.ToolTip = "Enter in the Project Number"

            InvoiceNumber.ToolTip = "Enter in the Invoice Number"

            ' Several tooltips, this one included, go on the caption labels rather than on the
            ' input controls beside them.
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
    ''' Navigation handlers share one pattern: optional silent error trap, save pending edits, then
    ''' redirect. SaveDirtyData runs first because Response.Redirect ends this request, so nothing
    ''' after it on this page executes.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If (Session("Tracing") = "False") Then
            ' The trap is installed only when the session value is exactly "False"; any other
            ' value, including none, lets errors surface for tracing.
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
' Normal flow never reaches here because the redirect ends the request; after an error, control
' lands here and the sub exits without showing anything.
MyErrorHandler:
    End Sub

    ''' <summary>
    ''' Logout skips SaveDirtyData; Session.Abandon discards the language, paging and record-lock
    ''' keys before the user returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
MyErrorHandler:
    End Sub

    ''' <summary>
    ''' Same pattern as ChangePassword_Click, leading to the component search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ComponentSearch.aspx")
MyErrorHandler:
    End Sub

    Private Sub AssetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetButton.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ComponentAsset.aspx")
MyErrorHandler:
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Component.aspx")
MyErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ComponentAssociations.aspx")
MyErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ComponentAttachments.aspx")
MyErrorHandler:
    End Sub

    ''' <summary>
    ''' The redirect reloads this page as a fresh request, so the lasting effect of Clear_Info is
    ''' its session changes; the blanked control values are not carried over.
    ''' </summary>
    Private Sub ClearFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFinance.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo MyErrorHandler
        End If
        Clear_Info()
        Response.Redirect("ComponentFinances.aspx")
MyErrorHandler:
    End Sub

    ''' <summary>
    ''' Resets the page to an empty new-record state: dirty tracking first, then every input, the
    ''' audit fields, button states, session keys and grid paging.
    ''' </summary>
    Private Sub Clear_Info()

        ClearDirtyData()
        'clear all the form's input fields 
        PONumber.Text = ""
        PurchaseDate.Text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        ' Each drop-down's first item is blanked and selected so it acts as the empty choice; this
        ' needs every list to hold at least one item, or Items(0) throws.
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
        ' An empty DBID together with the disabled remove and confirm buttons marks the form as
        ' holding no saved record.
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""

        SaveFinance.Text = CType(Application.Item(Session("Language") & " Save"), String)

        ' Yes and No confirm a delete, so they are disabled along with the remove button while no
        ' record is selected.
        RemoveFinance.Enabled = False
        RemoveFinance.Text = CType(Application.Item(Session("Language") & " Delete"), String)
        Yes.Enabled = False
        No.Enabled = False

        ' Removing the highlighted ID and the lock ID detaches the page from the last record
        ' chosen in the grid.
        Session.Remove("HighlightedComponentFinanceID")
        Session.Remove("ComponentFinancePageIndex")
        ' Session.Add replaces any existing value; the page index is set to 0 to agree with the
        ' grid's CurrentPageIndex reset below.
        Session.Add("ComponentFinancePageIndex", 0)
        Session.Remove("RecordLockComponentFinanceID")
        DataGrid1.CurrentPageIndex = 0

        ' This fixed English caption replaces the translated one assigned earlier, so after a
        ' clear the button reads "Save Finances" in every session language.
        SaveFinance.Text = "Save Finances"
    End Sub

End Class
