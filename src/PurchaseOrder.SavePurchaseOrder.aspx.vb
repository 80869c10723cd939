Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.Mail

Imports ADODB 'Library for Recordset

Partial Public Class PurchaseOrder
  Inherits System.Web.UI.Page


  ''' <summary>
  ''' Validates the form and builds one "Column = value" assignment per fixed array slot. It then
  ''' inserts or updates the PurchaseOrder row, depending on whether DBID is empty. Afterwards it
  ''' runs the notification, SLA and predefined-approval checks, enables the order-dependent
  ''' controls, records the lock id and reloads the page.
  ''' </summary>
  Private Sub SavePurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavePurchaseOrder.Click

    ' With tracing off, any error jumps to NextStep and the handler ends without a message. Steps
    ' already completed, such as the save itself, are kept.
    If Session("Tracing") = "False" Then
      On Error GoTo NextStep
    End If

    ' Same session-expiry check as the dropdown handlers.
    If Session("LoggedIn") Is Nothing Then
      'Send them back to the login page
      Response.Redirect("Login.aspx?SessionTimeout=True")
    End If

    ' Each check writes a VBScript MsgBox into ErrorMessage and exits before anything is saved.
    ' The text comes from Application, keyed by the session language, a space and the English
    ' message.
    If Trim(RequisitionID.Text).Length <> 0 And Not IsNumeric(Trim(RequisitionID.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The RequisitionID must be an integer.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    ' The purchase order number is the only field that must not be blank.
    If Trim(PurchaseOrderNumber.Text) = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Purchase Order Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    ' The cost and rate fields may be blank. Any other content must pass IsNumeric, which follows
    ' the current culture's number format.
    If Trim(ShippingCost.Text).Length <> 0 And Not IsNumeric(Trim(ShippingCost.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Shipping Cost must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    If Trim(SalesTaxRate.Text).Length <> 0 And Not IsNumeric(Trim(SalesTaxRate.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Sales Tax Rate must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    If Trim(AdditionalTaxRate.Text).Length <> 0 And Not IsNumeric(Trim(AdditionalTaxRate.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Additional Tax Rate must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    If Trim(PriceAdjustment.Text).Length <> 0 And Not IsNumeric(Trim(PriceAdjustment.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Price Adjustment must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    If Trim(Discount.Text).Length <> 0 And Not IsNumeric(Trim(Discount.Text)) Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Discount must be a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    End If

    Dim myWhiteboardType As Object
    myWhiteboardType = Session("ForceCategorization")


    ' When ForceCategorization is "Enabled", a blank product text blocks the save and puts focus
    ' on the Product list.
    If myWhiteboardType = "Enabled" Then
      If Trim(Product.SelectedItem.Text) = "" Then
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        SetFocus(Product)
        Exit Sub
      End If
    End If

    ' "Billing same as shipping" makes sure each billing dropdown has at least one item and
    ' selects the first. It then overwrites that item's text with the shipping value, so the list
    ' entry itself is renamed. The state's text and value are both copied.
    If BillingSameCheckBox.Checked = True Then

      If BillingCompany.Items.Count < 1 Then
        BillingCompany.Items.Add("")
      End If

      If BillingAttentionTo.Items.Count < 1 Then
        BillingAttentionTo.Items.Add("")
      End If

      BillingCompany.SelectedIndex = 0
      BillingAttentionTo.SelectedIndex = 0

      If Not IsNothing(Company.SelectedItem) Then
        BillingCompany.SelectedItem.Text = Company.SelectedItem.Text
      End If

      If Not IsNothing(AttentionTo.SelectedItem) Then
        BillingAttentionTo.SelectedItem.Text = AttentionTo.SelectedItem.Text
      End If

      BillingPhone.Text = AttentionToPhone.Text
      BillingEMail.Text = AttentionToEmail.Text
      BillingAddress.Text = Address.Text
      BillingCity.Text = City.Text
      BillingState.SelectedItem.Text = State.SelectedItem.Text
      BillingState.SelectedItem.Value = State.SelectedItem.Value
      BillingZip.Text = Zip.Text
      BillingNotes.Text = Notes.Text
    End If

    ' Slots 0 to 60 each hold one column assignment at a fixed index. Slots 41 and 42 are filled
    ' only on insert, and 43 and 44 only on update. A dropdown slot is left Nothing when that list
    ' has no selection.
    Dim myChangedValues(255) As Object

    Dim myRst As New ADODB.Recordset

    ' Free-text values are quoted, with embedded single quotes doubled. For example, O'Neil
    ' becomes 'O''Neil'.
    myChangedValues(0) = "PurchaseOrder = '" & Replace(PurchaseOrderNumber.Text, "'", "''") & "'"
    myChangedValues(1) = "Summary = '" & Replace(POSummary.Text, "'", "''") & "'"
    myChangedValues(2) = "SupplierID = '" & Replace(SupplierID.Text, "'", "''") & "'"

    If Not IsNothing(POStatus.SelectedItem) Then
      myChangedValues(3) = "Status = '" & Replace(POStatus.SelectedItem.Text, "'", "''") & "'"
    Else
      myChangedValues(3) = "Status = ''"
    End If
    myChangedValues(4) = "Notes = '" & Replace(Notes.Text, "'", "''") & "'"

    ' Quantities and prices are written through CDbl and InvariantCulture, so the decimal
    ' separator is always a period. Under a comma culture, "1,5" becomes OrderQuantity = 1.5.
    ' Blank or non-numeric text stores NULL.
    If Trim(OrdersQuantity.Text) <> "" And IsNumeric(Trim(OrdersQuantity.Text)) Then
      myChangedValues(5) = "OrderQuantity = " & CDbl(Trim(OrdersQuantity.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(5) = "OrderQuantity = NULL"
    End If

    If Trim(ReceivedQuantity.Text) <> "" And IsNumeric(Trim(ReceivedQuantity.Text)) Then
      myChangedValues(6) = "ReceivedQuantity = " & CDbl(Trim(ReceivedQuantity.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(6) = "ReceivedQuantity = NULL"
    End If

    If Trim(OutstandingOrders.Text) <> "" And IsNumeric(Trim(OutstandingOrders.Text)) Then
      myChangedValues(7) = "OutStandingQuantity = " & CDbl(Trim(OutstandingOrders.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(7) = "OutStandingQuantity = NULL"
    End If

    ' For the dropdowns, the blank " " item stores an empty string rather than NULL.
    If Not IsNothing(Supplier.SelectedItem) Then
      If Supplier.SelectedItem.Value <> " " Then
        myChangedValues(8) = "Supplier = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(8) = "Supplier = ''"
      End If
    End If

    If Trim(UnitPrice.Text) <> "" And IsNumeric(Trim(UnitPrice.Text)) Then
      myChangedValues(9) = "UnitPrice = " & CDbl(Trim(UnitPrice.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(9) = "UnitPrice = NULL"
    End If

    If Trim(TaxRate.Text) <> "" And IsNumeric(Trim(TaxRate.Text)) Then
      myChangedValues(10) = "TaxRate = " & CDbl(Trim(TaxRate.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(10) = "TaxRate = NULL"
    End If

    If Trim(EstimatedPrice.Text) <> "" And IsNumeric(Trim(EstimatedPrice.Text)) Then
      myChangedValues(11) = "EstimatedTotalPrice = " & CDbl(Trim(EstimatedPrice.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(11) = "EstimatedTotalPrice = NULL"
    End If

    ' Tier1 to Tier4 store the texts chosen in the cascading Product, Version, Platform and
    ' Database lists.
    If Not IsNothing(Product.SelectedItem) Then
      If Product.SelectedItem.Value <> " " Then
        myChangedValues(12) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(12) = "Tier1 = ''"
      End If
    End If

    If Not IsNothing(Version.SelectedItem) Then
      If Version.SelectedItem.Value <> " " Then
        myChangedValues(13) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(13) = "Tier2 = ''"
      End If
    End If

    If Not IsNothing(Platform.SelectedItem) Then
      If Platform.SelectedItem.Value <> " " Then
        myChangedValues(14) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(14) = "Tier3 = ''"
      End If
    End If

    If Not IsNothing(Database.SelectedItem) Then
      If Database.SelectedItem.Value <> " " Then
        myChangedValues(15) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(15) = "Tier4 = ''"
      End If
    End If

    ' Cost center, accounting code and budget code store the item Value rather than its display
    ' Text.
    If Not IsNothing(CostCenter.SelectedItem) Then
      If CostCenter.SelectedItem.Value <> " " Then
        myChangedValues(16) = "CostCenter = '" & Replace(CostCenter.SelectedItem.Value, "'", "''") & "'"
      Else
        myChangedValues(16) = "CostCenter = ''"
      End If
    End If

    If Not IsNothing(AccountingCode.SelectedItem) Then
      If AccountingCode.SelectedItem.Value <> " " Then
        myChangedValues(17) = "AccountingCode = '" & Replace(AccountingCode.SelectedItem.Value, "'", "''") & "'"
      Else
        myChangedValues(17) = "AccountingCode = ''"
      End If
    End If

    If Not IsNothing(BudgetCode.SelectedItem) Then
      If BudgetCode.SelectedItem.Value <> " " Then
        myChangedValues(18) = "BudgetCode = '" & Replace(BudgetCode.SelectedItem.Value, "'", "''") & "'"
      Else
        myChangedValues(18) = "BudgetCode = ''"
      End If
    End If

    myChangedValues(19) = "Project = '" & Replace(ProjectNumber.Text, "'", "''") & "'"
    myChangedValues(20) = "Invoice = '" & Replace(InvoiceNumber.Text, "'", "''") & "'"
    myChangedValues(21) = "Cheque = '" & Replace(CheckNumber.Text, "'", "''") & "'"

    ' The date is parsed by CDate in the current culture and rebuilt as year-month-day
    ' hour:minute:second without zero padding. Month 3, day 7 at 9:05 gives "-3-7 9:5:0". Blank
    ' text stores NULL.
    If Not IsNothing(OrderDate) Then
      If Trim(OrderDate.Text) <> "" Then
        Dim myOrderDate As String
        myOrderDate = Year(CDate(OrderDate.Text)) & "-" & _
        Month(CDate(OrderDate.Text)) & "-" & _
        Day(CDate(OrderDate.Text)) & " " & _
        Hour(CDate(OrderDate.Text)) & ":" & _
        Minute(CDate(OrderDate.Text)) & ":" & _
        Second(CDate(OrderDate.Text))
        myChangedValues(22) = "OrderDate = '" & myOrderDate & "'"
      Else
        myChangedValues(22) = "OrderDate = NULL"
      End If
    Else
      myChangedValues(22) = "OrderDate = NULL"
    End If

    If Not IsNothing(ReceivingDate) Then
      If Trim(ReceivingDate.Text) <> "" Then
        Dim myReceivingDate As String
        myReceivingDate = Year(CDate(ReceivingDate.Text)) & "-" & _
        Month(CDate(ReceivingDate.Text)) & "-" & _
        Day(CDate(ReceivingDate.Text)) & " " & _
        Hour(CDate(ReceivingDate.Text)) & ":" & _
        Minute(CDate(ReceivingDate.Text)) & ":" & _
        Second(CDate(ReceivingDate.Text))
        myChangedValues(23) = "ReceivingDate = '" & myReceivingDate & "'"
      Else
        myChangedValues(23) = "ReceivingDate = NULL"
      End If
    Else
      myChangedValues(23) = "ReceivingDate = NULL"
    End If

    ' RequisitionID was checked as numeric at the top. CLng rounds any fraction to the nearest
    ' even number, so "2.5" is stored as 2.
    If Trim(RequisitionID.Text) <> "" Then
      myChangedValues(24) = "RequisitionID = " & CLng(Trim(RequisitionID.Text)).ToString(CultureInfo.InvariantCulture)
    Else
      myChangedValues(24) = "RequisitionID = NULL"
    End If

    If Not IsNothing(SupplierContact.SelectedItem) Then
      If SupplierContact.SelectedItem.Value <> " " Then
        myChangedValues(25) = "SupplierContact = '" & Replace(SupplierContact.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(25) = "SupplierContact = ''"
      End If
    End If

    If Not IsNothing(SupplierState.SelectedItem) Then
      If SupplierState.SelectedItem.Value <> " " Then
        myChangedValues(26) = "SupplierState = '" & Replace(SupplierState.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(26) = "SupplierState = ''"
      End If
    End If

    ' State stores the Value and tests it after trimming, unlike the supplier dropdowns, which
    ' test the Value against a single space.
    If Not IsNothing(State.SelectedItem) Then
      If Trim(State.SelectedItem.Value) <> "" Then
        myChangedValues(27) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
      Else
        myChangedValues(27) = "State = ''"
      End If
    End If

    If Not IsNothing(AttentionTo.SelectedItem) Then
      If AttentionTo.SelectedItem.Value <> " " Then
        myChangedValues(28) = "AttentionTo = '" & Replace(AttentionTo.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(28) = "AttentionTo = ''"
      End If
    End If

    ' Optional contact and address texts store NULL when blank or whitespace-only.
    If Trim(ContactPhone.Text) <> "" Then
      myChangedValues(29) = "ContactPhone =  '" & Replace(ContactPhone.Text, "'", "''") & "'"
    Else
      myChangedValues(29) = "ContactPhone = NULL"
    End If

    If Trim(ContactEmail.Text) <> "" Then
      myChangedValues(30) = "ContactEmail = '" & Replace(ContactEmail.Text, "'", "''") & "'"
    Else
      myChangedValues(30) = "ContactEmail = NULL"
    End If

    If Trim(SupplierAddress.Text) <> "" Then
      myChangedValues(31) = "SupplierAddress = '" & Replace(SupplierAddress.Text, "'", "''") & "'"
    Else
      myChangedValues(31) = "SupplierAddress = NULL"
    End If

    If Trim(SupplierCity.Text) <> "" Then
      myChangedValues(32) = "SupplierCity = '" & Replace(SupplierCity.Text, "'", "''") & "'"
    Else
      myChangedValues(32) = "SupplierCity = NULL"
    End If

    If Trim(SupplierZip.Text) <> "" Then
      myChangedValues(33) = "SupplierZip = '" & Replace(SupplierZip.Text, "'", "''") & "'"
    Else
      myChangedValues(33) = "SupplierZip = NULL"
    End If

    If Trim(AttentionToEmail.Text) <> "" Then
      myChangedValues(34) = "AttentionToEmail = '" & Replace(AttentionToEmail.Text, "'", "''") & "'"
    Else
      myChangedValues(34) = "AttentionToEmail = NULL"
    End If

    If Trim(Address.Text) <> "" Then
      myChangedValues(35) = " Address = '" & Replace(Address.Text, "'", "''") & "'"
    Else
      myChangedValues(35) = "Address = NULL"
    End If

    If Trim(City.Text) <> "" Then
      myChangedValues(36) = "City = '" & Replace(City.Text, "'", "''") & "'"
    Else
      myChangedValues(36) = "City = NULL"
    End If

    If Trim(Zip.Text) <> "" Then
      myChangedValues(37) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
    Else
      myChangedValues(37) = "Zip = NULL"
    End If

    If Trim(ShippingAccount.Text) <> "" Then
      myChangedValues(38) = "ShippingAccount = '" & Replace(ShippingAccount.Text, "'", "''") & "'"
    Else
      myChangedValues(38) = "ShippingAccount = NULL"
    End If

    If Trim(AttentionToPhone.Text) <> "" Then
      myChangedValues(39) = "AttentionToPhone = '" & Replace(AttentionToPhone.Text, "'", "''") & "'"
    Else
      myChangedValues(39) = "AttentionToPhone = NULL"
    End If

    If Not IsNothing(Company.SelectedItem) Then
      If Company.SelectedItem.Value <> " " Then
        myChangedValues(40) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(40) = "Company = ''"
      End If
    End If

    ' The module marker is always written as 'Requisition'.
    myChangedValues(45) = "EAModule = 'Requisition'"


    ' Billing dropdowns test the trimmed Text for blank. BillingState tests its Text but stores
    ' its Value.
    If Not IsNothing(BillingCompany.SelectedItem) Then
      If Trim(BillingCompany.SelectedItem.Text) <> "" Then
        myChangedValues(46) = "BillingCompany = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(46) = "BillingCompany = ''"
      End If
    End If

    If Not IsNothing(BillingAttentionTo.SelectedItem) Then
      If Trim(BillingAttentionTo.SelectedItem.Text) <> "" Then
        myChangedValues(47) = "BillingContact = '" & Replace(BillingAttentionTo.SelectedItem.Text, "'", "''") & "'"
      Else
        myChangedValues(47) = "BillingContact = ''"
      End If
    End If

    If Trim(BillingPhone.Text) <> "" Then
      myChangedValues(48) = "BillingContactPhone =  '" & Replace(BillingPhone.Text, "'", "''") & "'"
    Else
      myChangedValues(48) = "BillingContactPhone = NULL"
    End If

    If Trim(BillingEMail.Text) <> "" Then
      myChangedValues(49) = "BillingContactEmail = '" & Replace(BillingEMail.Text, "'", "''") & "'"
    Else
      myChangedValues(49) = "BillingContactEmail = NULL"
    End If

    If Trim(BillingAddress.Text) <> "" Then
      myChangedValues(50) = "BillingAddress = '" & Replace(BillingAddress.Text, "'", "''") & "'"
    Else
      myChangedValues(50) = "BillingAddress = NULL"
    End If

    If Trim(BillingCity.Text) <> "" Then
      myChangedValues(51) = "BillingCity = '" & Replace(BillingCity.Text, "'", "''") & "'"
    Else
      myChangedValues(51) = "BillingCity = NULL"
    End If

    If Not IsNothing(BillingState.SelectedItem) Then
      If Trim(BillingState.SelectedItem.Text) <> "" Then
        myChangedValues(52) = "BillingState = '" & Replace(BillingState.SelectedItem.Value, "'", "''") & "'"
      Else
        myChangedValues(52) = "BillingState = ''"
      End If
    End If

    If Trim(BillingZip.Text) <> "" Then
      myChangedValues(53) = "BillingZip = '" & Replace(BillingZip.Text, "'", "''") & "'"
    Else
      myChangedValues(53) = "BillingZip = NULL"
    End If

    If Trim(BillingNotes.Text) <> "" Then
      myChangedValues(54) = "BillingNotes = '" & Replace(BillingNotes.Text, "'", "''") & "'"
    Else
      myChangedValues(54) = "BillingNotes = NULL"
    End If

    ' Shipping cost, tax rates, price adjustment and discount send the raw text in quotes, with
    ' commas changed to periods, so "12,50" becomes '12.50'. Blank stores 0 rather than NULL.
    If Trim(ShippingCost.Text) <> "" Then
      myChangedValues(55) = "ShippingCost = '" & Replace(ShippingCost.Text, ",", ".") & "'"
    Else
      myChangedValues(55) = "ShippingCost = 0"
    End If

    If Trim(SalesTaxRate.Text) <> "" Then
      myChangedValues(56) = "SalesTaxRate = '" & Replace(SalesTaxRate.Text, ",", ".") & "'"
    Else
      myChangedValues(56) = "SalesTaxRate = 0"
    End If

    If Trim(AdditionalTaxRate.Text) <> "" Then
      myChangedValues(57) = "AdditionalTaxRate = '" & Replace(AdditionalTaxRate.Text, ",", ".") & "'"
    Else
      myChangedValues(57) = "AdditionalTaxRate = 0"
    End If

    If Trim(PriceAdjustment.Text) <> "" Then
      myChangedValues(58) = "PriceAdjustment = '" & Replace(PriceAdjustment.Text, ",", ".") & "'"
    Else
      myChangedValues(58) = "PriceAdjustment =0"
    End If

    If Trim(Terms.Text) <> "" Then
      myChangedValues(59) = "Terms = '" & Replace(Terms.Text, "'", "''") & "'"
    Else
      myChangedValues(59) = "Terms = NULL"
    End If

    If Trim(Discount.Text) <> "" Then
      myChangedValues(60) = "Discount = '" & Replace(Discount.Text, ",", ".") & "'"
    Else
      myChangedValues(60) = "Discount = 0"
    End If

    Dim myLogin As String
    myLogin = Session("LoginID")

    Dim myPurchaseOrderID As Object
    ' An empty DBID means the order has not been stored yet. EASave inserts it with the submitter
    ' and creation time, and returns the new id. That id fills DBID and the heading, and becomes
    ' the session lock id.
    If DBID.Text = "" Then
      myChangedValues(41) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
      Dim myCreateDate As String
      Dim dtNow As Date = Now()
      myCreateDate = Year(dtNow) & "-" & _
      Month(dtNow) & "-" & _
      Day(dtNow) & " " & _
      Hour(dtNow) & ":" & _
      Minute(dtNow) & ":" & _
      Second(dtNow)
      myChangedValues(42) = "CreateDate = '" & myCreateDate & "'"
      myPurchaseOrderID = CreateObject("EasyAccess.biz")
      myPurchaseOrderID = myPurchaseOrderID.EASave("PurchaseOrder", "PurchaseOrderID", myChangedValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
      DBID.Text = myPurchaseOrderID
      PurchaseOrderLabel.Text = "Purchase Order " & myPurchaseOrderID
      Session.Remove("RecordLockPurchaseOrderID")
      Session.Add("RecordLockPurchaseOrderID", DBID.Text)
    Else
      ' An existing order gets the modifier and time in slots 43 and 44. It is then updated by
      ' EAUpdate, matched on PurchaseOrderID built from DBID with CLng.
      myChangedValues(43) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
      Dim myModifiedDate As String
      Dim dtNow As Date = Now()
      myModifiedDate = Year(dtNow) & "-" & _
      Month(dtNow) & "-" & _
      Day(dtNow) & " " & _
      Hour(dtNow) & ":" & _
      Minute(dtNow) & ":" & _
      Second(dtNow)
      myChangedValues(44) = "LastModifiedDate = '" & myModifiedDate & "'"
      Dim myDBWhereClause As Object
      myDBWhereClause = "PurchaseOrderID = " & CLng(Trim(DBID.Text)).ToString(CultureInfo.InvariantCulture)
      Dim myDBWhereValue As Object
      myDBWhereValue = DBID.Text

      Dim myPurchaseOrderUpdate As Object
      myPurchaseOrderUpdate = CreateObject("EasyAccess.biz")
      myPurchaseOrderID = myPurchaseOrderUpdate.EAUpdate(myDBWhereValue, "PurchaseOrder", myDBWhereClause, Replace(myLogin, "'", "''"), myChangedValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
      myPurchaseOrderUpdate = Nothing
    End If
    ' After an insert, DBID already holds the new id, so both branches pass the stored order's key
    ' to the checks below.
    Dim myKey As Object
    Dim myCurrentSIC As String

    myKey = DBID.Text
    myCurrentSIC = Session("LoginID")


    '*** Call the checkNotificationCriteria method that can be found in the biz.cls
    '*** This is the actual method that triggers the creation of notifications
    Dim myNotificationCriteria As Boolean
    Dim myNotification As Object
    myNotification = CreateObject("EasyAccess.biz")
    myNotificationCriteria = myNotification.CheckNotificationCriteria(myKey, myCurrentSIC, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
    myNotification = Nothing

    Dim mySLAID As Object

    ' The SLA check and the predefined-approval check each run on a fresh business object. They
    ' run after the save, so they see the stored row.
    myNotification = CreateObject("EasyAccess.biz")
    mySLAID = myNotification.checkSLA(myKey, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
    myNotification = Nothing


    myNotification = CreateObject("EasyAccess.biz")
    Dim myCheckPreDefinedApprovals As Object

    myCheckPreDefinedApprovals = myNotification.checkPreDefinedApprovals(myKey, "PurchaseOrder", myCurrentSIC, Session("LoginType"), Session("LoginID"), Session.SessionID)
    myNotification = Nothing


    ' The button caption switches to the localized " Modify" text, and Delete is shown, because
    ' the order now exists.
    SavePurchaseOrder.Text = Application.Item(Session("Language") & " Modify")
    DeletePurchaseOrder.Visible = True

    '*** Enable Controls
    Schedule.Enabled = True
    ' These are the same controls that ClearPO_Click disables, now enabled for a saved order.
    Approvals.Enabled = True
    Associations.Enabled = True
    PreviewPurchaseOrderButton.Enabled = True
    Whiteboard.Enabled = True
    '*** Remove any current record lock and add the new lock
    Session.Remove("RecordLockPurchaseOrderID")
    ' The session lock id is reset to the saved order's key before the page reloads through the
    ' redirect.
    Session.Add("RecordLockPurchaseOrderID", myKey)
    '*** Redirect to this same page.
    Response.Redirect("PurchaseOrder.aspx")

' Reached when an error occurs while tracing is off. The handler then ends with no message.
NextStep:

  End Sub


End Class
