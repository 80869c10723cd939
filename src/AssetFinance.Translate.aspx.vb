' Localizes the asset finance page and handles its navigation buttons. Translate fills each button
' and label caption from application-wide text looked up by the session language, and LoadToolTips
' adds fixed English hover text only when that language is English. Each navigation click handler
' calls SaveDirtyData before redirecting, except Logout, which ends the session first. Every
' handler turns on silent error trapping only when the session's tracing flag is exactly "False".
' Otherwise errors propagate normally.
Imports System.Web.UI
Imports Microsoft.VisualBasic

Partial Public Class AssetFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption comes from Application state under a key made of the session language, a space
    ''' and an English phrase. A key with no entry yields Nothing, which leaves that control's Text
    ''' empty rather than failing.
    ''' </summary>
    Private Sub Translate()
        ' For example, with Session("Language") set to "English" this reads the entry "English
        ' Search". If the language is unset, the key becomes just " Search".
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        AssetButton.Text = Application.Item(Session("Language") & " Asset")
        Components.Text = Application.Item(Session("Language") & " Components")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finance.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        AssetFinancingLabel.Text = Application.Item(Session("Language") & " Asset Finances")
        CostInformationLabel.Text = Application.Item(Session("Language") & " Cost Information")
        CostCenterLabel.Text = Application.Item(Session("Language") & " Cost Center Code")
        CostCenterNameLabel.Text = Application.Item(Session("Language") & " Cost Center Name")
        CostDateLabel.Text = Application.Item(Session("Language") & " Cost Date")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        CostTypeLabel.Text = Application.Item(Session("Language") & " Cost Type")
        CostCategoryLabel.Text = Application.Item(Session("Language") & " Cost Category")
        CostTermLabel.Text = Application.Item(Session("Language") & " Cost Term")
        CurrencyLabel.Text = Application.Item(Session("Language") & " Currency")
        UnitPriceLabel.Text = Application.Item(Session("Language") & " Unit Price")
        SalesTaxLabel.Text = Application.Item(Session("Language") & " Sales Tax")
        CostLabel.Text = Application.Item(Session("Language") & " Cost Amount")
        GeneralFinancialInformationLabel.Text = Application.Item(Session("Language") & " General Financial Information")
        BudgetCodeLabel.Text = Application.Item(Session("Language") & " Budget Code")
        AccountingCodeLabel.Text = Application.Item(Session("Language") & " Accounting Code")
        PONumberLabel.Text = Application.Item(Session("Language") & " PO#")
        ProjectNumberLabel.Text = Application.Item(Session("Language") & " Project #")
        InvoiceNumberLabel.Text = Application.Item(Session("Language") & " Invoice #")
        PurchaseDateLabel.Text = Application.Item(Session("Language") & " Purchase Date")
        AccountingCodeLabel.Text = Application.Item(Session("Language") & " Accounting Code")
        ClearFinance.Text = Application.Item(Session("Language") & " Clear")
        CostCategoryLabel.Text = Application.Item(Session("Language") & " Cost Category")
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        SaveFinance.Text = Application.Item(Session("Language") & " Save")
        No.Text = Application.Item(Session("Language") & " No")
        CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ' LinkButton3 is the profile link and takes the "Change My Profile" text.
        LinkButton3.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreatetNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Licenses.Text = Application.Item(Session("Language") & " Licenses")
    End Sub

    ''' <summary>
    ''' Tooltips are hard-coded English strings rather than Application lookups. For any other
    ''' language the controls keep whatever tooltips the page markup gives them.
    ''' </summary>
    Private Sub LoadToolTips()
        ' The comparison is an exact, case-sensitive string match on the session value, so
        ' "english" does not qualify.
        If Session("Language") = "English" Then
            Schedule.ToolTip = "Click Here to Create/View Schedules for this Asset"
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
            ' Several fields get their tooltip on the caption label and others on the input
            ' control, so hover text appears over whichever of the two is named here.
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
            ' These read-only fields describe record metadata, and their text explains where each
            ' value comes from.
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
    ''' Saves pending page data before moving to the password page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' The session value is compared as a string, and an unset value compares as an empty
        ' string. Error trapping is therefore enabled only when tracing is explicitly "False". In
        ' every other case, exceptions surface to ASP.NET.
        If Session("Tracing") = "False" Then
            ' With trapping on, any error jumps to L0 at the end of the handler, so the click
            ' quietly does nothing further.
            On Error GoTo L0
        End If
        ' SaveDirtyData runs before the redirect so its work happens while this page's state is
        ' still available. The redirect ends processing of this request.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
' L0 is the common exit target for trapped errors. Nothing after it runs.
L0:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, Logout does not call SaveDirtyData, so nothing is
    ''' saved on the way out.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' The session is abandoned before redirecting, so the login page starts without this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Saves pending data, then goes to the asset search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Saves pending data, then returns to the main asset page.
    ''' </summary>
    Private Sub AssetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Saves pending data, then moves to the asset's component page.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Saves pending data, then moves to the asset's associations page.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Saves pending data, then moves to the asset's attachments page.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Clears the finance form instead of saving it, then reloads this page.
    ''' </summary>
    Private Sub ClearFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFinance.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Clear_Info runs before the redirect, so whatever state it resets is already changed when
        ' the page loads again.
        Clear_Info()
        ' Redirecting to the same page issues a fresh request rather than a postback, so the form
        ' is rebuilt from scratch.
        Response.Redirect("AssetFinance.aspx")
L0:
    End Sub

End Class
