' Builds the purchase-order form on every request and, on a first request for a stored order,
' loads that order into it. It first checks the session and permissions, then fills each empty
' drop-down from late-bound business objects: some return DataSets and others return ADO
' recordsets. Each list keeps a blank item at index 0, and the record-loading step later
' overwrites that item's text with the stored value instead of selecting a matching entry. Loading
' a record takes a record lock through the business object and then rebuilds the Product, Version,
' Platform and Database lists in order, because each level is queried with the choices above it.
' At the end it shows either the billing or the shipping address fields and copies several order
' values into session keys for other pages.
Partial Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here

        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' A missing LoggedIn key means the session expired or was never started, so the user is
        ' sent to the login page with a flag and nothing below runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        Dim ds As DataSet = New DataSet
        Dim NewDataRow As DataRow
        Dim oBiz As Object
        Dim rsData As New ADODB.Recordset
        Dim PurchaseOrderID As Object
        Dim CategorizationID As Object

        Dim BusinessRules As Object
        Dim CheckReturn As String
        Dim LockResult As Object
        Dim UserID As String
        Dim oCategories As Object
        Dim RS As ADODB.Recordset

        ' Applies the user's stored locale so dates and numbers written into the text boxes follow
        ' it; a stored 0 leaves the current locale in place.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If

        ' Read permission on the Requisition module gates this page; single quotes in the login ID
        ' are doubled so the value can sit inside a quoted SQL literal.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") Then
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If

        ' Translation runs only on the first request; because And evaluates both sides, IsPostBack
        ' is read even for English users.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' The Count < 1 guards mean a list is queried only when it has no items, so items kept
        ' from an earlier request are neither fetched again nor duplicated.
        If State.Items.Count < 1 Then
            ' The blank first item is the slot that the record-loading code later overwrites with
            ' the stored state.
            State.Items.Add(" ")
            BillingState.Items.Add(" ")
            oBiz = CreateObject("BizClass.NET")
            ' EAGet takes the table, column list, filter, a row cap of 9999 and the sort, then the
            ' caller's login type, login ID and session ID; the filter 1=1 selects every row.
            ds = oBiz.EAGet("States", "State, ShortName", "1=1", 9999, "State Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each NewDataRow In ds.Tables(0).Rows
                ' Each state appears as "short name - full name" with the short name as value, so
                ' a row with ShortName "ON" and State "Ontario" gives text "ON - Ontario" and
                ' value "ON".
                State.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ShortName").ToString() & " - " & NewDataRow.Item("State").ToString(), NewDataRow.Item("ShortName").ToString()))
                BillingState.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ShortName").ToString() & " - " & NewDataRow.Item("State").ToString(), NewDataRow.Item("ShortName").ToString()))

            Next

            ds.Dispose()
        End If

        ' Supplier states run the same query on their own, so this list fills even when the
        ' shipping and billing lists already have items.
        If SupplierState.Items.Count < 1 Then
            SupplierState.Items.Add(" ")
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("States", "State, ShortName", "1=1", 9999, "State Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each NewDataRow In ds.Tables(0).Rows
                SupplierState.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ShortName").ToString() & " - " & NewDataRow.Item("State").ToString(), NewDataRow.Item("ShortName").ToString()))
            Next

            ds.Dispose()
        End If

        POStatus.ToolTip = "Please select the Status"
        If POStatus.Items.Count < 1 Then
            ' This business object returns an ADO recordset instead of a DataSet, so rows are
            ' walked with EOF and MoveNext.
            oBiz = CreateObject("BeldaLia.biz")
            ' getStatusList with "PurchaseOrder" supplies the status choices in a column named
            ' Status; the same call with other names feeds the cost center, budget code and
            ' accounting code lists below.
            rsData = oBiz.getStatusList("PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            POStatus.Items.Clear()
            POStatus.Items.Add(" ")
            ' MoveFirst is called only when the recordset has rows, which keeps an empty result
            ' from being repositioned; an empty result leaves just the blank item.
            If Not rsData.EOF Then rsData.MoveFirst()
            Do While Not rsData.EOF
                ' Null statuses are skipped, so every added item has text.
                If Not IsDBNull(rsData.Fields("Status").Value) Then
                    POStatus.Items.Add(rsData.Fields("Status").Value)
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()
            oBiz = Nothing
        End If

        If Supplier.Items.Count < 1 Then
            ' The blank entry here is made with an explicit empty value, unlike the text-only
            ' blanks elsewhere; this matters when its text is overwritten later.
            Supplier.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            BillingCompany.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Company", "CompanyName, CompanyID", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each NewDataRow In ds.Tables(0).Rows
                ' Supplier and billing company items show the company name but carry CompanyID as
                ' their value.
                Supplier.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("CompanyName").ToString(), NewDataRow.Item("CompanyID").ToString()))
                BillingCompany.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("CompanyName").ToString(), NewDataRow.Item("CompanyID").ToString()))
            Next
            ds.Dispose()
        End If

        If AttentionTo.Items.Count < 1 Then
            AttentionTo.Items.Add(" ")
            oBiz = CreateObject("BizClass.NET")
            ' Seeds a default match-all filter under this session key when none exists; this
            ' method does not read the key again.
            If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
                Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
            End If
            ' Contact logins, including LDAP contacts, see only their own contact ID; all other
            ' login types see every contact.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ds = oBiz.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ds = oBiz.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each NewDataRow In ds.Tables(0).Rows
                ' Null contact IDs are skipped because ToString would otherwise add an empty item.
                If Not IsDBNull(NewDataRow.Item("ContactID")) Then
                    AttentionTo.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ContactID").ToString()))
                End If
            Next

            ds.Dispose()
            oBiz = Nothing
        End If

        If Company.Items.Count < 1 Then
            ' Company items are added with text only, so each item's value is the company name
            ' itself.
            Company.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Company", "CompanyName", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each NewDataRow In ds.Tables(0).Rows
                Company.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("CompanyName").ToString()))
            Next
            ds.Dispose()
        End If

        If SupplierContact.Items.Count < 1 Then
            SupplierContact.Items.Add(" ")
            oBiz = CreateObject("BizClass.NET")
            ' Uses the same contact-login restriction as the AttentionTo list above.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ds = oBiz.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ds = oBiz.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each NewDataRow In ds.Tables(0).Rows
                If Not IsDBNull(NewDataRow.Item("ContactID")) Then
                    SupplierContact.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ContactID").ToString()))
                End If
            Next

            ds.Dispose()
            oBiz = Nothing
        End If

        If BillingAttentionTo.Items.Count < 1 Then
            BillingAttentionTo.Items.Add(" ")
            oBiz = CreateObject("BizClass.NET")
            ' Uses the same contact-login restriction for the billing contact list.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ds = oBiz.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ds = oBiz.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each NewDataRow In ds.Tables(0).Rows
                If Not IsDBNull(NewDataRow.Item("ContactID")) Then
                    BillingAttentionTo.Items.Add(New System.Web.UI.WebControls.ListItem(NewDataRow.Item("ContactID").ToString()))
                End If
            Next

            ds.Dispose()
            oBiz = Nothing
        End If

        If CostCenter.Items.Count < 1 Then
            ' Cost centers come from the same status-list call, keyed by "CostCenter", and are
            ' read from the Status column.
            oBiz = CreateObject("BeldaLia.biz")
            rsData = oBiz.getStatusList("CostCenter", Session("LoginType"), Session("LoginID"), Session.SessionID)
            CostCenter.Items.Clear()
            CostCenter.Items.Add(" ")
            If Not rsData.EOF Then rsData.MoveFirst()
            Do While Not rsData.EOF
                If Not IsDBNull(rsData.Fields("Status").Value) Then
                    CostCenter.Items.Add(rsData.Fields("Status").Value)
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()
            oBiz = Nothing
        End If

        If BudgetCode.Items.Count < 1 Then
            ' Budget codes use the same status-list pattern, keyed by "BudgetCode".
            oBiz = CreateObject("BeldaLia.biz")
            rsData = oBiz.getStatusList("BudgetCode", Session("LoginType"), Session("LoginID"), Session.SessionID)
            BudgetCode.Items.Clear()
            BudgetCode.Items.Add(" ")
            If Not rsData.EOF Then rsData.MoveFirst()
            Do While Not rsData.EOF
                If Not IsDBNull(rsData.Fields("Status").Value) Then
                    BudgetCode.Items.Add(rsData.Fields("Status").Value)
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()
            oBiz = Nothing
        End If

        If AccountingCode.Items.Count < 1 Then
            ' Accounting codes use the same status-list pattern, keyed by "AccountingCode".
            oBiz = CreateObject("BeldaLia.biz")
            rsData = oBiz.getStatusList("AccountingCode", Session("LoginType"), Session("LoginID"), Session.SessionID)
            AccountingCode.Items.Clear()
            AccountingCode.Items.Add(" ")
            If Not rsData.EOF Then rsData.MoveFirst()
            Do While Not rsData.EOF
                If Not IsDBNull(rsData.Fields("Status").Value) Then
                    AccountingCode.Items.Add(rsData.Fields("Status").Value)
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()
            oBiz = Nothing
        End If

        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")

            oBiz = CreateObject("BizClass.NET")
            ' Products are limited to categorizations for the Requisition module or no module, and
            ' to rows with no company or a company matching a group the user belongs to; the
            ' trailing Group by Product in the filter text collapses repeated product rows into
            ' one.
            ds = oBiz.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null)" _
             & " and ((Company is NULL or Company = '')" _
             & " or (Company in (select GroupName from Groups where GroupID" _
               & " in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))" _
             & "  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each NewDataRow In ds.Tables(0).Rows
                Product.Items.Add(NewDataRow.Item("Product").ToString())
            Next
            ds.Dispose()
        End If

        ' A one-shot hand-off: a requisition ID left by another page prefills RequisitionID and is
        ' removed at once, so later requests don't apply it again.
        If Session("CreatePOforRequisition") <> "" Then
            RequisitionID.Text = Session("CreatePOforRequisition")
            Session.Remove("CreatePOforRequisition")
        End If

        ' The order to show is passed in session rather than in the URL; the same key later holds
        ' the locked order's ID.
        PurchaseOrderID = Session("RecordLockPurchaseOrderID")
        ' A stored -1 stops the load after a translated licence message is written as a
        ' client-side VBScript MsgBox; when no ID is stored, Nothing compares as 0 and this test
        ' is false.
        If PurchaseOrderID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
            Application(Session("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLiaHelpDesk.com") & _
                    """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

            Exit Sub
        End If
        ' The stored order is loaded only on the first request; on postbacks the controls keep
        ' what the user has entered.
        If PurchaseOrderID IsNot Nothing And Not Page.IsPostBack Then
            UserID = Session("LoginID")
            If Not IsNothing(Session("RecordLockPurchaseOrderID")) Then
                BusinessRules = CreateObject("BeldaLia.biz")
                ' Clears any lock rows for this order in the PurchaseOrder module first; CLng
                ' turns the ID into a bare number, so ID 42 gives the filter "EAModuleID = 42 And
                ' EAModule = 'PurchaseOrder'", and a non-numeric ID raises an error.
                LockResult = BusinessRules.EADelete("RecordLock", "EAModuleID = " & CLng(Session("RecordLockPurchaseOrderID")) & " And EAModule = 'PurchaseOrder'", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
                BusinessRules = Nothing
            End If

            BusinessRules = CreateObject("BeldaLia.biz")
            ' check if already a record lock exists for this record
            CheckReturn = BusinessRules.checkRecordLock(PurchaseOrderID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            BusinessRules = Nothing
            ' A lock held by another login only produces a warning message; the record is still
            ' loaded into the form below.
            If CheckReturn <> "False" And CheckReturn <> Session("LoginID") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " The record is currently locked. You will not be able to make changes to this Record.") & _
                        """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Else
                ' A lock held by this same login is deleted and then taken afresh.
                If CheckReturn = Session("LoginID") Then
                    ' remove the existing record lock
                    BusinessRules = CreateObject("BeldaLia.biz")
                    LockResult = BusinessRules.deleteRecordLock(PurchaseOrderID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    BusinessRules = Nothing
                End If

                BusinessRules = CreateObject("BeldaLia.biz")
                ' obtain a record lock for this record
                LockResult = BusinessRules.getRecordLock(PurchaseOrderID, UserID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
                BusinessRules = Nothing
                ' getRecordLock returns False when the lock cannot be taken; on success the ID is
                ' stored again under the session key that the line-item, attachment, association
                ' and approval queries below read.
                If LockResult = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application(Session("Language") & " The record is currently locked. You will not be able to make changes to this Record.") & _
                                        """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Else
                    Session.Add("RecordLockPurchaseOrderID", PurchaseOrderID)
                End If
            End If

            ' load Her Form
            oBiz = CreateObject("BeldaLia.biz")
            ' Reads one row, capped at 1, for this order; the fields below are read from the first
            ' row without an EOF check.
            rsData = oBiz.EAGet("PurchaseOrder", "*", "PurchaseOrderID = " & CLng(PurchaseOrderID), 1, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            ' Keeps the order's database ID on the page.
            DBID.Text = PurchaseOrderID

            ' Every column below is copied only when it is not DBNull, so a null column leaves its
            ' control at its current content.
            If Not IsDBNull(rsData.Fields("PurchaseOrder").Value) Then
                PurchaseOrderNumber.Text = rsData.Fields("PurchaseOrder").Value
                PurchaseOrderLabel.Text = "Purchase Order " & rsData.Fields("PurchaseOrder").Value
            End If

            If Not IsDBNull(rsData.Fields("Summary").Value) Then
                POSummary.Text = rsData.Fields("Summary").Value
            End If

            If Not IsDBNull(rsData.Fields("ContactPhone").Value) Then
                ContactPhone.Text = rsData.Fields("ContactPhone").Value
            End If
            If Not IsDBNull(rsData.Fields("ContactEmail").Value) Then
                ContactEmail.Text = rsData.Fields("ContactEmail").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierAddress").Value) Then
                SupplierAddress.Text = rsData.Fields("SupplierAddress").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierCity").Value) Then
                SupplierCity.Text = rsData.Fields("SupplierCity").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierZip").Value) Then
                SupplierZip.Text = rsData.Fields("SupplierZip").Value
            End If
            ' Attention
            If Not IsDBNull(rsData.Fields("AttentionToPhone").Value) Then
                AttentionToPhone.Text = rsData.Fields("AttentionToPhone").Value
            End If
            If Not IsDBNull(rsData.Fields("AttentionToEmail").Value) Then
                AttentionToEmail.Text = rsData.Fields("AttentionToEmail").Value
            End If
            If Not IsDBNull(rsData.Fields("Address").Value) Then
                Address.Text = rsData.Fields("Address").Value
            End If
            If Not IsDBNull(rsData.Fields("City").Value) Then
                City.Text = rsData.Fields("City").Value
            End If
            If Not IsDBNull(rsData.Fields("Zip").Value) Then
                Zip.Text = rsData.Fields("Zip").Value
            End If
            If Not IsDBNull(rsData.Fields("ShippingAccount").Value) Then
                ShippingAccount.Text = rsData.Fields("ShippingAccount").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierID").Value) Then
                SupplierID.Text = rsData.Fields("SupplierID").Value
            End If
            If Not IsDBNull(rsData.Fields("RequisitionID").Value) Then
                RequisitionID.Text = rsData.Fields("RequisitionID").Value
            End If
            If Not IsDBNull(rsData.Fields("Status").Value) Then
                ' Rather than selecting a matching entry, the stored status replaces the text of
                ' the blank first item; since that item was added with text only, its value
                ' follows the new text.
                POStatus.Items(0).Text = rsData.Fields("Status").Value
            End If

            If Not IsDBNull(rsData.Fields("Company").Value) Then
                ' Company's first item was created with an explicit empty value, so only its text
                ' takes the stored company name.
                Company.Items(0).Text = rsData.Fields("Company").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierContact").Value) Then
                SupplierContact.Items(0).Text = rsData.Fields("SupplierContact").Value
            End If
            If Not IsDBNull(rsData.Fields("SupplierState").Value) Then
                SupplierState.Items(0).Text = rsData.Fields("SupplierState").Value
            End If
            If Not IsDBNull(rsData.Fields("AttentionTo").Value) Then
                AttentionTo.Items(0).Text = rsData.Fields("AttentionTo").Value
            End If
            If Not IsDBNull(rsData.Fields("State").Value) Then
                ' Selecting index 0 makes the overwritten first item the shown state.
                State.SelectedIndex = 0
                State.Items(0).Text = rsData.Fields("State").Value
            End If
            If Not IsDBNull(rsData.Fields("Supplier").Value) Then
                ' The first supplier item keeps its explicit empty value; only its text shows the
                ' stored supplier name.
                Supplier.Items(0).Text = rsData.Fields("Supplier").Value
                Session.Remove("PurchaseOrderSupplier")
                ' Remove then Add replaces the stored supplier name in session for other pages.
                Session.Add("PurchaseOrderSupplier", rsData.Fields("Supplier").Value)
            End If
            If Not IsDBNull(rsData.Fields("Notes").Value) Then
                Notes.Text = rsData.Fields("Notes").Value
            End If
            If Not IsDBNull(rsData.Fields("OrderQuantity").Value) Then
                OrdersQuantity.Text = rsData.Fields("OrderQuantity").Value
            End If
            If Not IsDBNull(rsData.Fields("ReceivedQuantity").Value) Then
                ReceivedQuantity.Text = rsData.Fields("ReceivedQuantity").Value
            End If
            If Not IsDBNull(rsData.Fields("OutstandingQuantity").Value) Then
                OutstandingOrders.Text = rsData.Fields("OutstandingQuantity").Value
            End If
            If Not IsDBNull(rsData.Fields("UnitPrice").Value) Then
                UnitPrice.Text = rsData.Fields("UnitPrice").Value
            End If
            If Not IsDBNull(rsData.Fields("TaxRate").Value) Then
                TaxRate.Text = rsData.Fields("TaxRate").Value
            End If
            If Not IsDBNull(rsData.Fields("EstimatedTotalPrice").Value) Then
                EstimatedPrice.Text = rsData.Fields("EstimatedTotalPrice").Value
            End If

            If Not IsDBNull(rsData.Fields("OrderDate").Value) Then
                OrderDate.Text = rsData.Fields("OrderDate").Value
            End If

            If Not IsDBNull(rsData.Fields("Project").Value) Then
                ProjectNumber.Text = rsData.Fields("Project").Value
            End If

            If Not IsDBNull(rsData.Fields("Invoice").Value) Then
                InvoiceNumber.Text = rsData.Fields("Invoice").Value
            End If
            If Not IsDBNull(rsData.Fields("Cheque").Value) Then
                CheckNumber.Text = rsData.Fields("Cheque").Value
            End If

            If Not IsDBNull(rsData.Fields("ReceivingDate").Value) Then
                ReceivingDate.Text = rsData.Fields("ReceivingDate").Value
            End If


            If Not IsDBNull(rsData.Fields("CostCenter").Value) Then
                CostCenter.Items(0).Text = rsData.Fields("CostCenter").Value
            End If
            If Not IsDBNull(rsData.Fields("BudgetCode").Value) Then
                BudgetCode.Items(0).Text = rsData.Fields("BudgetCode").Value
            End If

            If Not IsDBNull(rsData.Fields("AccountingCode").Value) Then
                AccountingCode.Items(0).Text = rsData.Fields("AccountingCode").Value
            End If

            ' Billing
            BillingSameCheckBox.Checked = False
            If Not IsDBNull(rsData.Fields("BillingCompany").Value) Then
                BillingCompany.Items(0).Text = rsData.Fields("BillingCompany").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingContact").Value) Then
                BillingAttentionTo.Items(0).Text = rsData.Fields("BillingContact").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingContactPhone").Value) Then
                BillingPhone.Text = rsData.Fields("BillingContactPhone").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingContactEMail").Value) Then
                BillingEMail.Text = rsData.Fields("BillingContactEMail").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingAddress").Value) Then
                BillingAddress.Text = rsData.Fields("BillingAddress").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingCity").Value) Then
                BillingCity.Text = rsData.Fields("BillingCity").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingState").Value) Then
                BillingState.SelectedIndex = 0
                ' After index 0 is selected, SelectedItem is the first item, so this matches the
                ' direct Items(0) pattern used above.
                BillingState.SelectedItem.Text = rsData.Fields("BillingState").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingZip").Value) Then
                BillingZip.Text = rsData.Fields("BillingZip").Value
            End If
            If Not IsDBNull(rsData.Fields("BillingNotes").Value) Then
                BillingNotes.Text = rsData.Fields("BillingNotes").Value
            End If

            If Not IsDBNull(rsData.Fields("ShippingCost").Value) Then
                ShippingCost.Text = rsData.Fields("ShippingCost").Value
            End If

            If Not IsDBNull(rsData.Fields("Terms").Value) Then
                Terms.Text = rsData.Fields("Terms").Value
            End If

            If Not IsDBNull(rsData.Fields("SalesTaxRate").Value) Then
                SalesTaxRate.Text = rsData.Fields("SalesTaxRate").Value
            End If

            If Not IsDBNull(rsData.Fields("AdditionalTaxRate").Value) Then
                AdditionalTaxRate.Text = rsData.Fields("AdditionalTaxRate").Value
            End If

            If Not IsDBNull(rsData.Fields("PriceAdjustment").Value) Then
                PriceAdjustment.Text = rsData.Fields("PriceAdjustment").Value
            End If

            If Not IsDBNull(rsData.Fields("Discount").Value) Then
                Discount.Text = rsData.Fields("Discount").Value
            End If

            RS = New ADODB.Recordset
            ' With a stored Tier1 the product list is rebuilt as the stored product, a blank, then
            ' the full product list, so the stored product sits first and is shown.
            If Not IsDBNull(rsData.Fields("Tier1").Value) Then
                Product.Items.Clear()
                Product.Items.Add(rsData.Fields("Tier1").Value)
                Product.Items.Add(" ")
                oCategories = CreateObject("BeldaLia.biz")
                RS = oCategories.getProductlist("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then RS.MoveFirst()
                Do While Not RS.EOF
                    Product.Items.Add(RS.Fields("Product").Value)
                    RS.MoveNext()
                Loop
                RS.Close()
                oCategories = Nothing
                ' Pins the first item's value to the stored product, so Value and Text agree for
                ' the lookups below.
                Product.Items(0).Value = rsData.Fields("Tier1").Value
            Else
                ' Without a stored Tier1 another blank is added after the blank from the initial
                ' product fill.
                Product.Items.Add(" ")
            End If

            ' Versions are rebuilt only when a stored Tier2 exists and the shown product is not
            ' blank.
            If Not IsDBNull(rsData.Fields("Tier2").Value) And Not Product.SelectedItem.Text = " " Then
                ' This local Product string hides the Product control inside this block, so
                ' Me.Product is needed to reach the control.
                Dim Product As String
                Product = Me.Product.SelectedItem.Text
                Version.Items.Clear()
                Version.Items.Add(rsData.Fields("Tier2").Value)
                Version.Items.Add(" ")
                oCategories = CreateObject("BeldaLia.biz")
                ' Versions are fetched for the shown product, so the list depends on the Product
                ' rebuild above.
                RS = oCategories.getVersionList("Requisition", Product, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then RS.MoveFirst()
                Do While Not RS.EOF
                    Version.Items.Add(RS.Fields("Version").Value)
                    RS.MoveNext()
                Loop
                RS.Close()
                oCategories = Nothing
            Else
                Version.Items.Add(" ")
            End If

            ' Platforms need a stored Tier3 and both a product and a version that are not blank.
            If Not IsDBNull(rsData.Fields("Tier3").Value) And Not Product.SelectedItem.Text = " " _
             And Not Version.SelectedItem.Text = " " Then
                Platform.Items.Clear()
                Platform.Items.Add(rsData.Fields("Tier3").Value)
                Platform.Items.Add(" ")
                ' A VB array declared with upper bound 4 has five slots; slots 0 to 3 carry
                ' product, version and two blanks, and slot 4 stays Nothing.
                Dim CategorizationFields(4) As Object
                ' For example, product "A" and version "B" give the fields {"A", "B", " ", " ",
                ' Nothing}.
                If Not Product.SelectedItem.Value = " " Then CategorizationFields(0) = Product.SelectedItem.Text
                If Not Version.SelectedItem.Value = " " Then CategorizationFields(1) = Version.SelectedItem.Text
                CategorizationFields(2) = " "
                CategorizationFields(3) = " "
                oCategories = CreateObject("BeldaLia.biz")
                RS = oCategories.getPlatformList("Requisition", CategorizationFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then RS.MoveFirst()
                Do While Not RS.EOF
                    Platform.Items.Add(RS.Fields("Platform").Value)
                    RS.MoveNext()
                Loop
                RS.Close()
                oCategories = Nothing
            Else
                Platform.Items.Add(" ")
            End If

            ' Databases need a stored Tier4 and all three levels above not blank.
            If Not IsDBNull(rsData.Fields("Tier4").Value) And Not Product.SelectedItem.Text = " " _
             And Not Version.SelectedItem.Text = " " And Not Platform.SelectedItem.Text = " " Then
                Database.Items.Clear()
                Database.Items.Add(rsData.Fields("Tier4").Value)
                Database.Items.Add(" ")
                Dim CategorizationFields(4) As Object
                CategorizationFields(0) = Product.SelectedItem.Text
                CategorizationFields(1) = Version.SelectedItem.Text
                CategorizationFields(2) = Platform.SelectedItem.Text
                ' Here the fourth slot is an empty string, whereas the platform lookup passes a
                ' single space.
                CategorizationFields(3) = ""
                oCategories = CreateObject("BeldaLia.biz")
                RS = oCategories.getDatabaseList("Requisition", CategorizationFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then RS.MoveFirst()
                Do While Not RS.EOF
                    ' Database names come from the recordset column named DB.
                    Database.Items.Add(RS.Fields("DB").Value)
                    RS.MoveNext()
                Loop
                RS.Close()
                oCategories = Nothing
            Else
                Database.Items.Add(" ")
            End If

            rsData.Close()
            oBiz = Nothing

            ' A loaded order changes the save button to the translated "Modify" and allows
            ' deletion.
            SavePurchaseOrder.Text = Application(Session("Language") & " Modify")
            DeletePurchaseOrder.Enabled = True

            oBiz = CreateObject("BizClass.NET")
            ' Counts line items linked to this order, capped at 999 rows; the label reads "1 "
            ' plus the translated "Line Item", or for 3 rows "3 " plus the translated "Line
            ' Items".
            ds = oBiz.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & CLng(Session("RecordLockPurchaseOrderID")), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no rows the label keeps its existing text and style.
            If ds.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Item")
                Else
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Items")
                End If
            End If

            oBiz = CreateObject("BizClass.NET")
            ' Counts attachments for this order and shows the total on the Whiteboard label in the
            ' same singular or plural form.
            ds = oBiz.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & CLng(Session("RecordLockPurchaseOrderID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Whiteboard.ForeColor = System.Drawing.Color.DarkBlue
                Whiteboard.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Whiteboard.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Whiteboard.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing

            oBiz = CreateObject("BizClass.NET")
            ' Counts associations for this order and shows the total on the Associations label.
            ds = oBiz.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & CLng(Session("RecordLockPurchaseOrderID")), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing

            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & CLng(Session("RecordLockPurchaseOrderID")), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing

            ' Printing and e-mailing the supplier become available only once a stored order has
            ' been loaded.
            PrintPurchaseOrder.Enabled = True
            EMailSupplierButton.Enabled = True
        End If
        ' Verify that it isn't an External User.

        SetLoginView()

        ' The referring URL is recorded only on the first request, because on postbacks the
        ' referrer would be this page itself.
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        ' When categorization is forced, all four category labels are bolded.
        CategorizationID = Session("ForceCategorization")
        If CategorizationID = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If

        ' Any stored value other than "Billing", including none, shows the shipping fields; the
        ' session key is then rewritten, so it ends up holding either "Billing" or "Shipping".
        If Session("ShowAddress") = "Billing" Then
            Company.Visible = False
            CompanyLabel.Visible = False
            AttentionTo.Visible = False
            AttentionToLabel.Visible = False
            AttentionToPhone.Visible = False
            AttentionToPhoneLabel.Visible = False
            AttentionToEmail.Visible = False
            AttentionToEmailLabel.Visible = False
            Address.Visible = False
            AddressLabel.Visible = False
            CityLabel.Visible = False
            City.Visible = False
            State.Visible = False
            StateLabel.Visible = False
            Zip.Visible = False
            ZipLabel.Visible = False
            Notes.Visible = False
            NotesLabel.Visible = False
            ShippingAccount.Visible = False
            ShippingAccountLabel.Visible = False
            ' The button for the section that is already shown is disabled, leaving only the other
            ' section's button active.
            ShippingInformationButton.Enabled = True
            BillingInformationButton.Enabled = False

            Session.Remove("ShowAddress")
            Session.Add("ShowAddress", "Billing")

            BillingCompany.Visible = True
            BillingCompanyLabel.Visible = True
            BillingAttentionTo.Visible = True
            BillingAttentionToLabel.Visible = True
            BillingPhone.Visible = True
            BillingPhoneLabel.Visible = True
            BillingEMail.Visible = True
            BillingEMailLabel.Visible = True
            BillingAddress.Visible = True
            BillingAddressLabel.Visible = True
            BillingCityLabel.Visible = True
            BillingCity.Visible = True
            BillingState.Visible = True
            BillingStateLabel.Visible = True
            BillingZip.Visible = True
            BillingZipLabel.Visible = True
            BillingNotes.Visible = True
            BillingNotesLabel.Visible = True
            ' In billing view the billing button is drawn taller than the shipping button.
            BillingInformationButton.Height = 19
            ShippingInformationButton.Height = 15
        Else
            Company.Visible = True
            CompanyLabel.Visible = True
            AttentionTo.Visible = True
            AttentionToLabel.Visible = True
            AttentionToPhone.Visible = True
            AttentionToPhoneLabel.Visible = True
            AttentionToEmail.Visible = True
            AttentionToEmailLabel.Visible = True
            Address.Visible = True
            AddressLabel.Visible = True
            CityLabel.Visible = True
            City.Visible = True
            State.Visible = True
            StateLabel.Visible = True
            Zip.Visible = True
            ZipLabel.Visible = True
            Notes.Visible = True
            NotesLabel.Visible = True
            ShippingAccount.Visible = True
            ShippingAccountLabel.Visible = True
            ShippingInformationButton.Enabled = False
            BillingInformationButton.Enabled = True

            Session.Remove("ShowAddress")
            ' A missing or unrecognised value is normalised to "Shipping" here.
            Session.Add("ShowAddress", "Shipping")

            BillingCompany.Visible = False
            BillingCompanyLabel.Visible = False
            BillingAttentionTo.Visible = False
            BillingAttentionToLabel.Visible = False
            BillingPhone.Visible = False
            BillingPhoneLabel.Visible = False
            BillingEMail.Visible = False
            BillingEMailLabel.Visible = False
            BillingAddress.Visible = False
            BillingAddressLabel.Visible = False
            BillingCityLabel.Visible = False
            BillingCity.Visible = False
            BillingState.Visible = False
            BillingStateLabel.Visible = False
            BillingZip.Visible = False
            BillingZipLabel.Visible = False
            BillingNotes.Visible = False
            BillingNotesLabel.Visible = False
        End If
        ' The e-mail to the supplier (EMailSupplier.aspx) reads the order shown here from these keys.
        Session("PurchaseOrderSupplierEMail") = ContactEmail.Text
        ' These keys are rewritten on every request, postbacks included, so they hold the current
        ' text box contents rather than only the loaded values.
        Session("PurchaseOrderNumber") = PurchaseOrderNumber.Text
        Session("PurchaseOrderSummary") = POSummary.Text

        ' Exit Sub keeps a normal run from falling into the error label.
        Exit Sub
' The handler has no statements, so an error caught while tracing is off ends the load with no
' message.
Err_Handler:

    End Sub

End Class
