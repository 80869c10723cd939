' Relabels the purchase order page's controls in the user's language. Translate builds each lookup
' key from the language name in Session("Language"), a space, and the English caption. It reads
' the translated caption from Application state and writes it to a label, link or button. The
' Application entries must be loaded before this runs. When Session("Tracing") is "False", a
' failing lookup quietly ends the relabeling and leaves later controls with their markup text.
' Option Strict Off lets the Object values from Session and Application be compared with a string
' and assigned to Text without casts.
Option Strict Off
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic
Partial Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Translate takes no arguments and returns nothing. Its only inputs are the two session values
    ''' and the Application dictionary, so calling it again after the language changes refreshes the
    ''' captions.
    ''' </summary>
    Private Sub Translate()
        ' Error trapping is turned on only when tracing is exactly the string "False". With any
        ' other value, including a missing entry, an exception from an assignment below goes up to
        ' the caller.
        If Session("Tracing") = "False" Then
            ' Jumping to L0 abandons the remaining assignments instead of resuming, so one failing
            ' control stops all the assignments after it.
            On Error GoTo L0
        End If
        ' For example, with Session("Language") set to "Spanish" the key is "Spanish Search". If
        ' Application has no such entry, the lookup yields Nothing and the button shows no text
        ' instead of raising an error.
        SearchButton.Text = Application(Session("Language") & " Search")
        Change.Text = Application(Session("Language") & " Purchase Order")
        Schedule.Text = Application(Session("Language") & " Line Items")
        SupplierInfoLabel.Text = Application(Session("Language") & " Supplier Information")
        Categorizationlabel.Text = Application(Session("Language") & " Categorization")
        Whiteboard.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        ShippingInformationLabel.Text = Application(Session("Language") & " Shipping Information")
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
        ' The keys from here cover navigation links and account actions, then the supplier,
        ' shipping, cost and quantity fields.
        MainConsole.Text = Application(Session("Language") & " Main Console")
        Linkbutton3.Text = Application(Session("Language") & " Requisition Console")
        HelpLink.Text = Application(Session("Language") & " Help...")
        StartNewIncident.Text = Application(Session("Language") & " Start New Requisition")
        LinkButton2.Text = Application(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application(Session("Language") & " My Pending POs")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        ChangeSettings.Text = Application(Session("Language") & " Change my Profile")
        Logout.Text = Application(Session("Language") & " Logout")
        ' Some controls are assigned a second time with the same key. The later assignment gives
        ' the same text, so the order between the two has no effect.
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
        ' The action buttons are labeled near the end, so with error trapping on, a failure higher
        ' up leaves them with their markup captions.
        SavePurchaseOrder.Text = Application(Session("Language") & " Save")
        ClearPO.Text = Application(Session("Language") & " Clear")
        DeletePurchaseOrder.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        PrintPurchaseOrder.Text = Application(Session("Language") & " Print Purchase Order")
' This label is the exit point for trapped errors; reaching it through normal flow just ends the
' method.
L0:
    End Sub


End Class
