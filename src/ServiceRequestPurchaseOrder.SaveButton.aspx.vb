' Saves the purchase-order form when its save button is clicked. It checks the numeric text fields
' and, if asked to, copies the shipping contact and address into the billing fields. It then turns
' the page's controls into a fixed-position array of "Column = value" fragments. When the hidden
' DBID field is empty, a late-bound business component inserts a new record and the returned key
' is written back into DBID; otherwise the record keyed by DBID is updated. Either way,
' notification, SLA and predefined-approval checks then run against that key, the key is stored in
' the session as the locked purchase order, and the page redirects to itself. Session values for
' language, message-box title, login ID and login type are read throughout.
Imports System.Data.SqlClient
Imports Config = System.Configuration.ConfigurationManager
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validation runs first and saves nothing: each failed check writes a client-side VBScript
    ''' MsgBox block into the ErrorMessage control and exits before the parameter array is built or
    ''' the component is called.
    ''' </summary>
    Private Sub SavePurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavePurchaseOrder.Click
        ' Only when Session("Tracing") is exactly "False" are runtime errors, such as a CDate
        ' failure on a bad date, sent to ErrorHandler, which ends the handler without any message;
        ' any other value lets errors reach the page.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by default, so none of the save logic runs for an
            ' expired session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim j, LoginID As String
        Dim Result, obj, objConfiguration, Contact As Object
        Dim Parameters() As Object

        Dim Rst As ADODB.Recordset
        Dim i, Val As Object
        Dim CurrentTime As String
        Dim ForceCategorization As Object

        'Validate numeric input

        If (Trim(RequisitionID.Text).Length <> 0 And Not IsNumeric(Trim(RequisitionID.Text))) Then
            ' The message text is looked up in Application state under the session language
            ' followed by a space and the English sentence. Only non-blank, non-numeric text is
            ' rejected, so an empty RequisitionID passes and is saved as NULL later.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The RequisitionID must be an integer.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The purchase order number is the only field that must not be blank.
        If Trim(PurchaseOrderNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Purchase Order Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The five amount checks below share one rule: blank is allowed and later saved as 0,
        ' while any other text must pass IsNumeric.
        If (Trim(ShippingCost.Text).Length <> 0 And Not IsNumeric(Trim(ShippingCost.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Shipping Cost must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If (Trim(SalesTaxRate.Text).Length <> 0 And Not IsNumeric(Trim(SalesTaxRate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Sales Tax Rate must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If (Trim(AdditionalTaxRate.Text).Length <> 0 And Not IsNumeric(Trim(AdditionalTaxRate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Additional Tax Rate must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If (Trim(PriceAdjustment.Text).Length <> 0 And Not IsNumeric(Trim(PriceAdjustment.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Price Adjustment must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If (Trim(Discount.Text).Length <> 0 And Not IsNumeric(Trim(Discount.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Discount must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A Product (Tier1) choice is required only when the session setting is exactly "Enabled";
        ' focus is moved to that list so the user can pick one.
        ForceCategorization = Session("ForceCategorization")
        If ForceCategorization = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' Each billing dropdown gets at least one item and has index 0 selected, and then that
        ' item's text is overwritten with the shipping choice. This way the billing lists show the
        ' copied values even when they hold no matching entry.
        If BillingSameCheckBox.Checked = True Then
            If BillingCompany.Items.Count < 1 Then
                BillingCompany.Items.Add("")
            End If
            If BillingAttentionTo.Items.Count < 1 Then
                BillingAttentionTo.Items.Add("")
            End If
            BillingCompany.SelectedIndex = 0
            BillingAttentionTo.SelectedIndex = 0
            If Not IsNothing(Me.Company.SelectedItem) Then
                BillingCompany.SelectedItem.Text = Me.Company.SelectedItem.Text
            End If
            If Not IsNothing(AttentionTo.SelectedItem) Then
                BillingAttentionTo.SelectedItem.Text = AttentionTo.SelectedItem.Text
            End If
            BillingPhone.Text = AttentionToPhone.Text
            BillingEMail.Text = AttentionToEmail.Text
            BillingAddress.Text = Address.Text
            BillingCity.Text = City.Text
            ' Both Text and Value of the selected billing state item are overwritten, because the
            ' billing state is saved from its Value further down. Both state lists must have a
            ' selected item here.
            BillingState.SelectedItem.Text = State.SelectedItem.Text
            BillingState.SelectedItem.Value = State.SelectedItem.Value
            BillingZip.Text = Zip.Text
            BillingNotes.Text = Notes.Text

        End If


        ' Each index always stands for the same column, and the array has 256 slots (0 to 255).
        ' Slots that are never assigned stay Nothing: a dropdown with no selection leaves its slot
        ' empty, and only one of the pairs 41-42 or 43-44 is filled, depending on insert or
        ' update.
        ReDim Parameters(255)
        Rst = New ADODB.Recordset()
        ' Text values are wrapped in single quotes with embedded quotes doubled, so a supplier
        ' named O'Hara is sent as 'O''Hara'.
        Parameters(0) = "PurchaseOrder = '" & Replace(PurchaseOrderNumber.Text, "'", "''") & "'"
        Parameters(1) = "Summary = '" & Replace(POSummary.Text, "'", "''") & "'"

        Parameters(2) = "SupplierID = '" & Replace(SupplierID.Text, "'", "''") & "'"

        ' With no status selected, the status is saved as an empty string rather than NULL.
        If Not IsNothing(POStatus.SelectedItem) Then
            Parameters(3) = "Status = '" & (Replace(POStatus.SelectedItem.Text, "'", "''")) & "'"
        Else
            Parameters(3) = "Status = ''"
        End If

        Parameters(4) = "Notes = '" & Replace(Notes.Text, "'", "''") & "'"

        ' The quantity, price and tax fields below are added unquoted only when they pass
        ' IsNumeric, and are NULL otherwise. The untrimmed text is what gets appended.
        If Trim(OrdersQuantity.Text) <> "" And IsNumeric(Trim(OrdersQuantity.Text)) Then
            Parameters(5) = "OrderQuantity = " & OrdersQuantity.Text
        Else
            Parameters(5) = "OrderQuantity = NULL"
        End If

        If Trim(ReceivedQuantity.Text) <> "" And IsNumeric(Trim(ReceivedQuantity.Text)) Then
            Parameters(6) = "ReceivedQuantity = " & ReceivedQuantity.Text
        Else
            Parameters(6) = "ReceivedQuantity = NULL"
        End If

        If Trim(OutstandingOrders.Text) <> "" And IsNumeric(Trim(OutstandingOrders.Text)) Then
            Parameters(7) = "OutStandingQuantity = " & OutstandingOrders.Text
        Else
            Parameters(7) = "OutStandingQuantity = NULL"
        End If

        If Not IsNothing(Supplier.SelectedItem) Then
            ' Dropdown rule used below: an item whose Value is a single space counts as the blank
            ' choice and is saved as ''. Otherwise the item's Text is saved, and no selection at
            ' all leaves the slot unset.
            If Supplier.SelectedItem.Value <> " " Then
                Parameters(8) = "Supplier = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(8) = "Supplier = ''"
            End If
        End If

        If Trim(UnitPrice.Text) <> "" And IsNumeric(Trim(UnitPrice.Text)) Then
            Parameters(9) = "UnitPrice = " & UnitPrice.Text
        Else
            Parameters(9) = "UnitPrice = NULL"
        End If
        If Trim(TaxRate.Text) <> "" And IsNumeric(Trim(TaxRate.Text)) Then
            Parameters(10) = "TaxRate = " & TaxRate.Text
        Else
            Parameters(10) = "TaxRate = NULL"
        End If

        If Trim(EstimatedPrice.Text) <> "" And IsNumeric(Trim(EstimatedPrice.Text)) Then
            Parameters(11) = "EstimatedTotalPrice = " & EstimatedPrice.Text
        Else
            Parameters(11) = "EstimatedTotalPrice = NULL"
        End If

        If Not IsNothing(Product.SelectedItem) Then
            If Product.SelectedItem.Value <> " " Then
                Parameters(12) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(12) = "Tier1 = ''"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value <> " " Then
                Parameters(13) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(13) = "Tier2 = ''"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value <> " " Then
                Parameters(14) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(14) = "Tier3 = ''"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value <> " " Then
                Parameters(15) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(15) = "Tier4 = ''"
            End If
        End If


        ' Unlike the supplier and tier lists, the cost center, accounting code and budget code
        ' save the selected item's Value rather than its Text.
        If Not IsNothing(CostCenter.SelectedItem) Then
            If CostCenter.SelectedItem.Value <> " " Then
                Parameters(16) = "CostCenter = '" & Replace(CostCenter.SelectedItem.Value, "'", "''") & "'"
            Else
                Parameters(16) = "CostCenter = ''"
            End If
        End If

        If Not IsNothing(AccountingCode.SelectedItem) Then
            If AccountingCode.SelectedItem.Value <> " " Then
                Parameters(17) = "AccountingCode = '" & Replace(AccountingCode.SelectedItem.Value, "'", "''") & "'"
            Else
                Parameters(17) = "AccountingCode = ''"
            End If
        End If

        If Not IsNothing(BudgetCode.SelectedItem) Then
            If BudgetCode.SelectedItem.Value <> " " Then
                Parameters(18) = "BudgetCode = '" & Replace(BudgetCode.SelectedItem.Value, "'", "''") & "'"
            Else
                Parameters(18) = "BudgetCode = ''"
            End If
        End If

        Parameters(19) = "Project = '" & (Replace(ProjectNumber.Text, "'", "''")) & "'"

        Parameters(20) = "Invoice = '" & Replace(InvoiceNumber.Text, "'", "''") & "'"
        Parameters(21) = "Cheque = '" & Replace(CheckNumber.Text, "'", "''") & "'"


        ' CDate parses the text by the current culture, and the parts are joined as year-month-day
        ' hour:minute:second without zero padding, so a month of 3 and a minute of 7 appear as "3"
        ' and "7". Text that cannot be parsed raises a runtime error.
        If Not IsNothing(OrderDate) Then
            If Trim(OrderDate.Text) <> "" Then
                CurrentTime = Year(CDate(OrderDate.Text)) & "-" & Month(CDate(OrderDate.Text)) & "-" & Day(CDate(OrderDate.Text)) & " " & Hour(CDate(OrderDate.Text)) & ":" & Minute(CDate(OrderDate.Text)) & ":" & Second(CDate(OrderDate.Text))
                Parameters(22) = "OrderDate = '" & CurrentTime & "'"
            Else
                Parameters(22) = "OrderDate = NULL"
            End If
        Else
            Parameters(22) = "OrderDate = NULL"
        End If


        If Not IsNothing(ReceivingDate) Then
            If Trim(ReceivingDate.Text) <> "" Then
                CurrentTime = Year(CDate(ReceivingDate.Text)) & "-" & Month(CDate(ReceivingDate.Text)) & "-" & Day(CDate(ReceivingDate.Text)) & " " & Hour(CDate(ReceivingDate.Text)) & ":" & Minute(CDate(ReceivingDate.Text)) & ":" & Second(CDate(ReceivingDate.Text))
                Parameters(23) = "ReceivingDate = '" & CurrentTime & "'"
            Else
                Parameters(23) = "ReceivingDate = NULL"
            End If
        Else
            Parameters(23) = "ReceivingDate = NULL"
        End If

        ' RequisitionID has already passed IsNumeric when it is non-blank, so it is appended
        ' without quotes.
        If Trim(RequisitionID.Text) <> "" Then
            Parameters(24) = "RequisitionID = " & RequisitionID.Text
        Else
            Parameters(24) = "RequisitionID = NULL"
        End If

        If Not IsNothing(SupplierContact.SelectedItem) Then
            If SupplierContact.SelectedItem.Value <> " " Then
                Parameters(25) = "SupplierContact = '" & Replace(SupplierContact.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(25) = "SupplierContact = ''"
            End If
        End If
        If Not IsNothing(SupplierState.SelectedItem) Then
            If SupplierState.SelectedItem.Value <> " " Then
                Parameters(26) = "SupplierState = '" & Replace(SupplierState.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(26) = "SupplierState = ''"
            End If
        End If
        ' The shipping state is saved from the selected item's Value (the state code), not its
        ' displayed Text.
        If Not IsNothing(State.SelectedItem) Then
            If Trim(State.SelectedItem.Value) <> " " Then
                Parameters(27) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
            Else
                Parameters(27) = "State = ''"
            End If
        End If
        If Not IsNothing(AttentionTo.SelectedItem) Then
            If AttentionTo.SelectedItem.Value <> " " Then
                Parameters(28) = "AttentionTo = '" & Replace(AttentionTo.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(28) = "AttentionTo = ''"
            End If
        End If

        ' Free-text contact and address fields store NULL when blank, whereas the dropdown fields
        ' store an empty string.
        If Trim(ContactPhone.Text) <> "" Then
            Parameters(29) = "ContactPhone =  '" & (Replace(ContactPhone.Text, "'", "''")) & "'"
        Else
            Parameters(29) = "ContactPhone = NULL"
        End If

        If Trim(ContactEmail.Text) <> "" Then
            Parameters(30) = "ContactEmail = '" & Replace(ContactEmail.Text, "'", "''") & "'"
        Else
            Parameters(30) = "ContactEmail = NULL"
        End If

        If Trim(SupplierAddress.Text) <> "" Then
            Parameters(31) = "SupplierAddress = '" & Replace(SupplierAddress.Text, "'", "''") & "'"
        Else
            Parameters(31) = "SupplierAddress = NULL"
        End If

        If Trim(SupplierCity.Text) <> "" Then
            Parameters(32) = "SupplierCity = '" & Replace(SupplierCity.Text, "'", "''") & "'"
        Else
            Parameters(32) = "SupplierCity = NULL"
        End If

        If Trim(SupplierZip.Text) <> "" Then
            Parameters(33) = "SupplierZip = '" & Replace(SupplierZip.Text, "'", "''") & "'"
        Else
            Parameters(33) = "SupplierZip = NULL"
        End If

        If Trim(AttentionToEmail.Text) <> "" Then
            Parameters(34) = "AttentionToEmail = '" & Replace(AttentionToEmail.Text, "'", "''") & "'"
        Else
            Parameters(34) = "AttentionToEmail = NULL"
        End If

        If Trim(Address.Text) <> "" Then
            Parameters(35) = " Address = '" & Replace(Address.Text, "'", "''") & "'"
        Else
            Parameters(35) = "Address = NULL"
        End If

        If Trim(City.Text) <> "" Then
            Parameters(36) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Else
            Parameters(36) = "City = NULL"
        End If

        If Trim(Zip.Text) <> "" Then
            Parameters(37) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        Else
            Parameters(37) = "Zip = NULL"
        End If

        If Trim(ShippingAccount.Text) <> "" Then
            Parameters(38) = "ShippingAccount = '" & Replace(ShippingAccount.Text, "'", "''") & "'"
        Else
            Parameters(38) = "ShippingAccount = NULL"
        End If

        If Trim(AttentionToPhone.Text) <> "" Then
            Parameters(39) = "AttentionToPhone = '" & Replace(AttentionToPhone.Text, "'", "''") & "'"
        Else
            Parameters(39) = "AttentionToPhone = NULL"
        End If

        If Not IsNothing(Me.Company.SelectedItem) Then
            If (Me.Company.SelectedItem.Value <> " ") Then
                Parameters(40) = "Company = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(40) = "Company = ''"
            End If
        End If

        ' Every purchase order saved here is tagged with the Requisition module. Slots 41-44 are
        ' filled below once the insert or update path is chosen.
        Parameters(45) = "EAModule = 'Requisition'"

        If Not IsNothing(BillingCompany.SelectedItem) Then
            If BillingCompany.SelectedItem.Value <> " " Then
                Parameters(46) = "BillingCompany = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(46) = "BillingCompany = ''"
            End If
        End If

        ' The billing contact tests its trimmed Text, not Value, because BillingSameCheckBox may
        ' have overwritten that Text on an added blank item.
        If Not IsNothing(BillingAttentionTo.SelectedItem) Then
            If Trim(BillingAttentionTo.SelectedItem.Text) <> "" Then
                Parameters(47) = "BillingContact = '" & Replace(BillingAttentionTo.SelectedItem.Text, "'", "''") & "'"
            Else
                Parameters(47) = "BillingContact = ''"
            End If
        End If

        If Trim(BillingPhone.Text) <> "" Then
            Parameters(48) = "BillingContactPhone =  '" & (Replace(BillingPhone.Text, "'", "''")) & "'"
        Else
            Parameters(48) = "BillingContactPhone = NULL"
        End If

        If Trim(BillingEMail.Text) <> "" Then
            Parameters(49) = "BillingContactEmail = '" & Replace(BillingEMail.Text, "'", "''") & "'"
        Else
            Parameters(49) = "BillingContactEmail = NULL"
        End If

        If Trim(BillingAddress.Text) <> "" Then
            Parameters(50) = "BillingAddress = '" & Replace(BillingAddress.Text, "'", "''") & "'"
        Else
            Parameters(50) = "BillingAddress = NULL"
        End If

        If Trim(BillingCity.Text) <> "" Then
            Parameters(51) = "BillingCity = '" & Replace(BillingCity.Text, "'", "''") & "'"
        Else
            Parameters(51) = "BillingCity = NULL"
        End If

        ' Here the trimmed Value is compared with "", so an item whose Value is a single space is
        ' saved as ''.
        If Not IsNothing(BillingState.SelectedItem) Then
            If Trim(BillingState.SelectedItem.Value) <> "" Then
                Parameters(52) = "BillingState = '" & Replace(BillingState.SelectedItem.Value, "'", "''") & "'"
            Else
                Parameters(52) = "BillingState = ''"
            End If
        End If

        If Trim(BillingZip.Text) <> "" Then
            Parameters(53) = "BillingZip = '" & Replace(BillingZip.Text, "'", "''") & "'"
        Else
            Parameters(53) = "BillingZip = NULL"
        End If

        If Trim(BillingNotes.Text) <> "" Then
            Parameters(54) = "BillingNotes = '" & Replace(BillingNotes.Text, "'", "''") & "'"
        Else
            Parameters(54) = "BillingNotes = NULL"
        End If


        ' Amounts have each comma replaced by a period and are sent quoted, so "12,5" becomes
        ' '12.5'. A blank amount is saved as 0, not NULL.
        If Trim(ShippingCost.Text) <> "" Then
            Parameters(55) = "ShippingCost = '" & Replace(ShippingCost.Text, ",", ".") & "'"
        Else
            Parameters(55) = "ShippingCost = 0"
        End If


        If Trim(SalesTaxRate.Text) <> "" Then
            Parameters(56) = "SalesTaxRate = '" & Replace(SalesTaxRate.Text, ",", ".") & "'"
        Else
            Parameters(56) = "SalesTaxRate = 0"
        End If


        If Trim(AdditionalTaxRate.Text) <> "" Then
            Parameters(57) = "AdditionalTaxRate = '" & Replace(AdditionalTaxRate.Text, ",", ".") & "'"
        Else
            Parameters(57) = "AdditionalTaxRate = 0"
        End If

        If Trim(PriceAdjustment.Text) <> "" Then
            Parameters(58) = "PriceAdjustment = '" & Replace(PriceAdjustment.Text, ",", ".") & "'"
        Else
            Parameters(58) = "PriceAdjustment =0"
        End If

        If Trim(Terms.Text) <> "" Then
            Parameters(59) = "Terms = '" & Replace(Terms.Text, "'", "''") & "'"
        Else
            Parameters(59) = "Terms = NULL"
        End If

        If Trim(Discount.Text) <> "" Then
            Parameters(60) = "Discount = '" & Replace(Discount.Text, ",", ".") & "'"
        Else
            Parameters(60) = "Discount = 0"
        End If

        ' The login ID is kept in j and passed to EAUpdate with its quotes doubled.
        j = Session("LoginID")

        'INSERT a new PurchaseOrder

        If DBID.Text = "" Then
            ' An empty DBID means the record has not been saved yet. Submitter and CreateDate go
            ' into slots 41 and 42, and EASave gets the table name and key column name. Its return
            ' value is taken as the new key.
            Parameters(41) = "Submitter = '" & (Replace(Session("LoginID"), "'", "''")) & "'"
            Dim dtNow As Date = Now()
            CurrentTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Parameters(42) = "CreateDate = '" & CurrentTime & "'"
            obj = CreateObject("EasyAccess.biz")
            Result = obj.EASave("PurchaseOrder", "PurchaseOrderID", Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)

            obj = Nothing
            ' Writing the new key into DBID is what sends the next save through the update path
            ' instead of inserting a duplicate.
            DBID.Text = Result
            PurchaseOrderLabel.Text = "Purchase Order " & Result
            Session.Remove("RecordLockPurchaseOrderID")
            ' The lock entry is removed before it is added, so the session holds one current
            ' purchase-order ID.
            Session.Add("RecordLockPurchaseOrderID", DBID.Text)
        Else

            Dim PurchaseOrderID As Long
            ' A DBID that is not a whole number ends the handler silently, with no save and no
            ' redirect.
            If Not Long.TryParse(DBID.Text, PurchaseOrderID) Then
                Exit Sub
            End If
            Parameters(43) = "LastModifiedBy = '" & (Replace(Session("LoginID"), "'", "''")) & "'"
            Dim dtNow As Date = Now()
            CurrentTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Parameters(44) = "LastModifiedDate = '" & CurrentTime & "'"
            ' For key 42, i is "PurchaseOrderID = 42" and Val is "42"; both, plus LastModifiedBy
            ' and LastModifiedDate in slots 43 and 44, go to EAUpdate.
            i = "PurchaseOrderID = " & PurchaseOrderID
            Val = PurchaseOrderID.ToString()
            'Update an existing PurchaseOrder
            objConfiguration = CreateObject("EasyAccess.biz")
            Result = objConfiguration.EAUpdate(Val, "PurchaseOrder", i, Replace(j, "'", "''"), Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objConfiguration = Nothing
        End If


        ' DBID holds the key on both paths (on insert it was set just above), so the checks below
        ' always refer to the record just saved.
        Contact = DBID.Text
        LoginID = Session("LoginID")
        Dim objNotification As Object
        'creation of a PO can cause email notification
        Dim bNotify As Boolean
        objNotification = CreateObject("EasyAccess.biz")
        ' The notification, SLA and predefined-approval checks run only after a save. Each uses a
        ' new component instance that is released right after the call, and all take the module
        ' name "PurchaseOrder" and the caller's session credentials.
        bNotify = objNotification.CheckNotificationCriteria(Contact, LoginID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objNotification = Nothing

        'check SLA status
        objNotification = CreateObject("EasyAccess.biz")
        Result = objNotification.checkSLA(Contact, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objNotification = Nothing

        objNotification = CreateObject("EasyAccess.biz")
        Result = objNotification.checkPreDefinedApprovals(Contact, "PurchaseOrder", LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objNotification = Nothing
        ' The button caption changes to the localized "Modify" and the actions that need a saved
        ' record are enabled.
        SavePurchaseOrder.Text = Application.Item(Session("Language") & " Modify")
        DeletePurchaseOrder.Visible = True
        Schedule.Enabled = True
        Associations.Enabled = True
        PreviewPurchaseOrderButton.Enabled = True
        Whiteboard.Enabled = True
        Session.Remove("RecordLockPurchaseOrderID")
        ' The lock entry is reset to the saved key before the redirect, so it survives into the
        ' next request for the page.
        Session.Add("RecordLockPurchaseOrderID", (Contact))
        ' The redirect ends this request and discards this response, so the page reloads from a
        ' fresh request rather than showing the control changes made above.
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")

' When Session("Tracing") is "False", errors land here and the handler ends without a redirect or
' a message.
ErrorHandler:

    End Sub

End Class
