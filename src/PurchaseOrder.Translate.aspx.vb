' Fills the visible text of the purchase order page's buttons, links and labels from
' application-wide strings picked by the user's session language. Translate builds each lookup key
' by joining the session's "Language" value, a space and an English phrase, then reads that key
' from Application state. The translated phrases must therefore already be loaded there under keys
' of that form before the method runs. The session's "Tracing" value decides whether a failed
' lookup or assignment stops the request or is skipped silently.
Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

    ' ************************** StartTranslate ************************************************
    Private Sub Translate()

        ' Only the exact text "False" turns on the error trap. Any other value, including a
        ' missing session entry, lets errors propagate so they surface while tracing.
        If Session("Tracing") = "False" Then
            ' With the trap on, the first error jumps straight to skip. Controls assigned before
            ' the failure keep their translated text, and every later one keeps the text it
            ' already had.
            On Error GoTo skip
        End If

        ' For example, with a session language of "French" the key read is "French Search". A key
        ' absent from Application state yields Nothing rather than an error, so the control just
        ' receives no text.
        SearchButton.Text = Application(Session("Language") & " Search")
        ' This uses the same key as PurchaseOrderLabel below, so the tab and the field label show
        ' identical wording.
        Change.Text = Application(Session("Language") & " Purchase Order")
        Approvals.Text = Application(Session("Language") & " Approvals")
        Schedule.Text = Application(Session("Language") & " Line Items")

        SupplierInfoLabel.Text = Application(Session("Language") & " Supplier Information")
        Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        Whiteboard.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        ShippingInformationLabel.Text = Application(Session("Language") & " Shipping Information")
        ' The four tier keys go to controls named for product, version, platform and database. The
        ' displayed wording comes only from the key, not from the control name.
        ProductLabel.Text = Application(Session("Language") & " Tier 1")
        VersionLabel.Text = Application(Session("Language") & " Tier 2")
        Platformlabel.Text = Application(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application(Session("Language") & " Tier 4")
        POStatusLabel.Text = Application(Session("Language") & " Status")
        PurchaseOrderLabel.Text = Application(Session("Language") & " Purchase Order")
        SupplierIDLabel.Text = Application(Session("Language") & " Supplier ID")
        SupplierNameLabel.Text = Application(Session("Language") & " Supplier Name")
        SupplierContactLabel.Text = Application(Session("Language") & " Supplier Contact")
        AttentionToLabel.Text = Application(Session("Language") & " Attention To")
        OrderDateLabel.Text = Application(Session("Language") & " Order Date")
        ReceivingDateLabel.Text = Application(Session("Language") & " Received Date")
        ContactPhoneLabel.Text = Application(Session("Language") & " Contact Phone")
        ContactEmailLabel.Text = Application(Session("Language") & " Contact Email")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        Linkbutton3.Text = Application(Session("Language") & " Requisition Console")
        HelpLink.Text = Application(Session("Language") & " Help...")
        StartNewIncident.Text = Application(Session("Language") & " Start New Requisition")

        ' The numbered link buttons are matched to phrases only by the key given here, so the key
        ' alone fixes what each one reads.
        LinkButton2.Text = Application(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application(Session("Language") & " My Pending POs")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        ChangeSettings.Text = Application(Session("Language") & " Change my Profile")
        Logout.Text = Application(Session("Language") & " Logout")

        ' Some keys here (Search, Supplier ID, Attention To) were already assigned above. Reading
        ' the same key again leaves those controls with the same text.
        SearchButton.Text = Application(Session("Language") & " Search")
        SupplierIDLabel.Text = Application(Session("Language") & " Supplier ID")
        SupplierAddressLabel.Text = Application(Session("Language") & " Address")
        SupplierCityLabel.Text = Application(Session("Language") & " City")
        SupplierStateLabel.Text = Application(Session("Language") & " State")
        SupplierZipLabel.Text = Application(Session("Language") & " Zip")
        AttentionToLabel.Text = Application(Session("Language") & " Attention To")
        AttentionToPhoneLabel.Text = Application(Session("Language") & " Phone")
        AttentionToEmailLabel.Text = Application(Session("Language") & " Email")
        AddressLabel.Text = Application(Session("Language") & " Address")
        CityLabel.Text = Application(Session("Language") & " City")
        StateLabel.Text = Application(Session("Language") & " State")
        ZipLabel.Text = Application(Session("Language") & " Zip")
        ShippingAccountLabel.Text = Application(Session("Language") & " Shipping Account")
        NotesLabel.Text = Application(Session("Language") & " Shipping Notes")
        PurchaseInformationLabel.Text = Application(Session("Language") & " Purchase Order Information")
        CostInformationLabel.Text = Application(Session("Language") & " Cost Information")
        CostCenterLabel.Text = Application(Session("Language") & " Cost Center")
        BudgetCodeLabel.Text = Application(Session("Language") & " Budget Code")
        AccountingCodeLabel.Text = Application(Session("Language") & " Accounting Code")
        EstimatedTotalPriceLabel.Text = Application(Session("Language") & " Estimated Total Price")
        InvoiceNumberLabel.Text = Application(Session("Language") & " Invoice #")
        CheckNumberLabel.Text = Application(Session("Language") & " Check #")
        OrdersQuantityLabel.Text = Application(Session("Language") & " Orders Quantity")
        ReceivedQuantityLabel.Text = Application(Session("Language") & " Received Quantity")
        OutstandingOrdersLabel.Text = Application(Session("Language") & " Outstanding Orders")
        ' The action buttons are translated the same way as labels. Only their Text changes;
        ' nothing else about the buttons is touched.
        SavePurchaseOrder.Text = Application(Session("Language") & " Save")
        ClearPO.Text = Application(Session("Language") & " Clear")
        DeletePurchaseOrder.Text = Application(Session("Language") & " Delete")
        ' Short keys such as " Yes" and " No" must exist for each language just like the longer
        ' ones, or these buttons end up with no text.
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        PrintPurchaseOrder.Text = Application(Session("Language") & " Print Purchase Order")
        PreviewPurchaseOrderButton.Text = Application(Session("Language") & " Preview Order")

skip:

    End Sub
End Class
