' Builds the purchase-order edit page on each request. It first turns away contact logins and
' users who are timed out or lack permission. It then fills the lookup drop-downs from business
' objects. On the first request for an order whose ID is held in session, it takes the record lock
' and copies the stored order into the form. Each lookup list starts with a blank item 0, which
' the record load later renames so the stored value shows as the default choice. Product, version,
' platform and database are refilled in that order, each fetched with the choices above it, and
' session keys carry state in and out.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Steps run in a fixed order: guards and redirects, locale, list filling, record load, address
    ''' layout, then the session outputs. The record load depends on the lists already holding their
    ''' blank first items, because it renames item 0 rather than adding entries.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the session's Tracing value is the string "False", any run-time error jumps to
        ' ErrorHandler at the end of the method. With any other value, or no value at all, errors
        ' are raised as usual.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'Basic Redirect Logic
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact logins never reach the form. Response.Redirect with one argument ends the
            ' response, so nothing below runs for them.
            Response.Redirect(Session("ConsolePage"))
        End If

        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn key is read as an expired session, and the login page is told so
            ' through the query string.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not IsNothing(Session("LCID")) Then
            ' Zero is skipped, so only a nonzero locale ID from session changes Session.LCID. That
            ' setting then governs how dates and numbers are formatted and parsed for this
            ' session.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        ' Apostrophes in the login ID are doubled before it is passed, the same escaping used
        ' wherever the ID is spliced into a filter string further down. A user without Read on
        ' Requisition goes back to the console page.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Translation runs only on the first request and only for a language other than English.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        Dim rstRecords As New ADODB.Recordset
        Dim dsRecords As New DataSet, drRecords As DataRow
        ' These are untyped, so every call on them is late-bound. The BizClass.NET object returns
        ' DataSets, and the BeldaLia.biz object returns ADODB recordsets. Each result is read to
        ' match.
        Dim objBizRequest, ObjBizUpdate

        ' Each list is filled only while it holds no items, so a list that already has items on a
        ' postback is not fetched again. The leading blank entry is the slot that the record load
        ' later renames to the stored value.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            BillingState.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            ' The filter "1=1" is always true, so every State row up to the 9999 cap comes back,
            ' sorted by state name. The last three arguments pass the caller's login type, login
            ' ID and session ID, as in every call below.
            dsRecords = objBizRequest.EAGet("States", "State, ShortName", "1=1", 9999, "State Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each drRecords In dsRecords.Tables(0).Rows
                ' The display text joins both columns, while the value keeps only the short name.
                ' A row with ShortName "TX" and State "Texas" becomes text "TX - Texas" with value
                ' "TX"; the billing list gets an identical item.
                State.Items.Add(New ListItem(drRecords("ShortName").ToString & " - " & drRecords("State").ToString, drRecords("ShortName").ToString))
                BillingState.Items.Add(New ListItem(drRecords("ShortName").ToString & " - " & drRecords("State").ToString, drRecords("ShortName").ToString))
            Next
            dsRecords.Dispose()
        End If

        ' The supplier state list has its own emptiness check and its own query, so it can be
        ' filled even when the other two state lists already hold items.
        If SupplierState.Items.Count < 1 Then
            SupplierState.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            dsRecords = objBizRequest.EAGet("States", "State, ShortName", "1=1", 9999, "State Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each drRecords In dsRecords.Tables(0).Rows
                SupplierState.Items.Add(New ListItem(drRecords("ShortName").ToString & " - " & drRecords("State").ToString, drRecords("ShortName").ToString))
            Next
            dsRecords.Dispose()
        End If

        POStatus.ToolTip = "Please select the Status"

        If POStatus.Items.Count < 1 Then
            ObjBizUpdate = CreateObject("BeldaLia.biz")
            rstRecords = ObjBizUpdate.getStatusList("PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            POStatus.Items.Clear()
            POStatus.Items.Add(" ")

            ' The guard keeps MoveFirst off an empty recordset. The loop then adds each non-null
            ' Status as an item whose value equals its text, and skips nulls.
            If Not rstRecords.EOF Then rstRecords.MoveFirst()
            Do While Not rstRecords.EOF()
                If Not IsDBNull(rstRecords.Fields("Status").Value) Then POStatus.Items.Add(rstRecords.Fields("Status").Value)
                rstRecords.MoveNext()
            Loop
            ' The recordset is closed once its rows are copied, since the list items are all the
            ' page keeps.
            rstRecords.Close()

            ObjBizUpdate = Nothing
        End If

        If Supplier.Items.Count < 1 Then
            ' Unlike the lists built with Add(" "), this blank item has an explicit empty value.
            ' When the record load later changes its text, its value therefore stays empty.
            Supplier.Items.Add(New ListItem("", ""))
            BillingCompany.Items.Add(New ListItem("", ""))

            objBizRequest = CreateObject("BizClass.NET")

            dsRecords = objBizRequest.EAGet("Company", "CompanyName, CompanyID", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each drRecords In dsRecords.Tables(0).Rows
                ' Supplier and billing company show the company name but post back the CompanyID.
                Supplier.Items.Add(New ListItem(drRecords("CompanyName").ToString(), drRecords("CompanyID").ToString()))
                BillingCompany.Items.Add(New ListItem(drRecords("CompanyName").ToString(), drRecords("CompanyID").ToString()))
            Next
            dsRecords.Dispose()
        End If

        If AttentionTo.Items.Count < 1 Then

            AttentionTo.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            ' Makes sure the session key exists, defaulting it to the always-true filter "1=1".
            If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
                Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
            End If

            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ' For a contact login the query is narrowed to the row whose ContactID equals the
                ' login ID, so the list holds at most that one contact. Other logins get every
                ' contact up to the cap.
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each drRecords In dsRecords.Tables(0).Rows
                ' Null contact IDs are skipped, and each item's value is the ID itself.
                If Not IsDBNull(drRecords("ContactID")) Then AttentionTo.Items.Add(New ListItem(drRecords("ContactID").ToString()))
            Next
            dsRecords.Dispose()

            ObjBizUpdate = Nothing
        End If


        If Company.Items.Count < 1 Then
            Company.Items.Add(New ListItem("", ""))

            objBizRequest = CreateObject("BizClass.NET")

            ' Unlike the supplier query, this one takes only CompanyName, so each item's value is
            ' its name.
            dsRecords = objBizRequest.EAGet("Company", "CompanyName", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each drRecords In dsRecords.Tables(0).Rows
                Company.Items.Add(New ListItem(drRecords("CompanyName").ToString()))
            Next
            dsRecords.Dispose()
        End If

        If SupplierContact.Items.Count < 1 Then
            SupplierContact.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ' Same contact narrowing as the Attention To list, applied to the supplier contact
                ' choices.
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each drRecords In dsRecords.Tables(0).Rows
                If Not IsDBNull(drRecords("ContactID")) Then SupplierContact.Items.Add(New ListItem(drRecords("ContactID").ToString()))
            Next
            dsRecords.Dispose()

            ObjBizUpdate = Nothing
        End If

        If BillingAttentionTo.Items.Count < 1 Then

            BillingAttentionTo.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ' Same contact narrowing again, for the billing contact list.
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                dsRecords = objBizRequest.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each drRecords In dsRecords.Tables(0).Rows
                If Not IsDBNull(drRecords("ContactID")) Then BillingAttentionTo.Items.Add(New ListItem(drRecords("ContactID").ToString()))
            Next
            dsRecords.Dispose()

            ObjBizUpdate = Nothing
        End If

        If CostCenter.Items.Count < 1 Then
            ObjBizUpdate = CreateObject("BeldaLia.biz")
            ' Cost centre choices come from the same status-list call used for order statuses,
            ' keyed "CostCenter", and are read row by row the same way.
            rstRecords = ObjBizUpdate.getStatusList("CostCenter", Session("LoginType"), Session("LoginID"), Session.SessionID)
            CostCenter.Items.Clear()
            CostCenter.Items.Add(" ")

            If Not rstRecords.EOF Then rstRecords.MoveFirst()
            Do While Not rstRecords.EOF()
                If Not IsDBNull(rstRecords.Fields("Status").Value) Then CostCenter.Items.Add(rstRecords.Fields("Status").Value)
                rstRecords.MoveNext()
            Loop
            rstRecords.Close()

            ObjBizUpdate = Nothing
        End If

        If BudgetCode.Items.Count < 1 Then
            ObjBizUpdate = CreateObject("BeldaLia.biz")
            ' Budget codes follow the identical pattern, keyed "BudgetCode"; accounting codes
            ' below use "AccountingCode".
            rstRecords = ObjBizUpdate.getStatusList("BudgetCode", Session("LoginType"), Session("LoginID"), Session.SessionID)
            BudgetCode.Items.Clear()
            BudgetCode.Items.Add(" ")

            If Not rstRecords.EOF Then rstRecords.MoveFirst()
            Do While Not rstRecords.EOF()
                If Not IsDBNull(rstRecords.Fields("Status").Value) Then BudgetCode.Items.Add(rstRecords.Fields("Status").Value)
                rstRecords.MoveNext()
            Loop
            rstRecords.Close()

            ObjBizUpdate = Nothing
        End If

        If AccountingCode.Items.Count < 1 Then
            ObjBizUpdate = CreateObject("BeldaLia.biz")
            rstRecords = ObjBizUpdate.getStatusList("AccountingCode", Session("LoginType"), Session("LoginID"), Session.SessionID)
            AccountingCode.Items.Clear()
            AccountingCode.Items.Add(" ")

            If Not rstRecords.EOF Then rstRecords.MoveFirst()
            Do While Not rstRecords.EOF()
                If Not IsDBNull(rstRecords.Fields("Status").Value) Then AccountingCode.Items.Add(rstRecords.Fields("Status").Value)
                rstRecords.MoveNext()
            Loop
            rstRecords.Close()

            ObjBizUpdate = Nothing
        End If

        If Product.Items.Count < 1 Then

            Product.Items.Add(" ")

            objBizRequest = CreateObject("BizClass.NET")

            ' The filter keeps categorisation rows whose module is Requisition or unset. Their
            ' Company must also be blank, null, or the name of a group that lists this login as a
            ' member. The trailing Group by sits inside the filter string and collapses repeated
            ' products, so each name appears once.
            dsRecords = objBizRequest.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each drRecords In dsRecords.Tables(0).Rows
                Product.Items.Add(drRecords("Product").ToString())
            Next
            dsRecords.Dispose()
        End If

        ' A requisition ID passed through session fills the field once and is then removed, so
        ' later requests do not refill it. A missing key reads as Nothing, which VB compares as
        ' equal to "", so the branch is skipped.
        If Session("CreatePOforRequisition") <> "" Then
            RequisitionID.Text = Session("CreatePOforRequisition")
            Session.Remove("CreatePOforRequisition")
        End If

        Dim POIDsv As Object
        ' strRemoveLockCheck is an Object because it receives both the delete result and the
        ' getRecordLock result that is tested against False below.
        Dim strLockCheck As String, strRemoveLockCheck As Object, strMyID As String
        Dim rstPurchaseOrder As New ADODB.Recordset


        POIDsv = Session("RecordLockPurchaseOrderID")
        ' A stored ID of -1 triggers the license message, written into ErrorMessage as a
        ' client-side script. The method then ends before any record is loaded, the address layout
        ' is set or the session outputs are written.
        If POIDsv = -1 Then
            ' Application holds localized texts keyed by the language name, a space and the
            ' English text. For Language "French", the key is "French" followed by a space and the
            ' English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 555-0100 or 555-0199, or visit our web site at http://www.BeldaLiaHelpDesk.example") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' The record is loaded only on the first request and only when an ID is stored. On
        ' postbacks the controls keep what the user posted, and with no ID the form stays empty
        ' apart from its lists.
        If Not (POIDsv Is Nothing) And Page.IsPostBack = False Then
            strMyID = Session("LoginID")

            ' The label first shows the numeric ID and is replaced by the order number if the
            ' record has one.
            PurchaseOrderLabel.Text = "Purchase Order " & Session("RecordLockPurchaseOrderID")

            'This will remove all record locks which were set by the logged on user with an older Session
            If Not IsNothing(Session("RecordLockPurchaseOrderID")) Then
                ObjBizUpdate = CreateObject("BeldaLia.biz")
                ' The filter names only the order ID and the module, so it matches every
                ' RecordLock row for this order, whoever set it. Because this runs first, the lock
                ' check below sees the table after that delete.
                strRemoveLockCheck = ObjBizUpdate.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockPurchaseOrderID") & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ObjBizUpdate = Nothing
            End If

            ObjBizUpdate = CreateObject("BeldaLia.biz")
            ' A result of "False" means the order is free. Any other result is compared with the
            ' login ID to tell this user's own lock from someone else's.
            strLockCheck = ObjBizUpdate.checkRecordLock(POIDsv, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ObjBizUpdate = Nothing

            ' Another user's lock only sets the warning; the record is still read into the form
            ' below.
            If strLockCheck <> "False" And strLockCheck <> Session("LoginID") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The record is currently locked. You will not be able to make changes to this Record.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Else
                If strLockCheck = Session("LoginID") Then
                    ObjBizUpdate = CreateObject("BeldaLia.biz")
                    ' This user's existing lock is dropped first, so that getRecordLock can take a
                    ' fresh one.
                    strRemoveLockCheck = ObjBizUpdate.deleteRecordLock(POIDsv, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    ObjBizUpdate = Nothing
                End If

                ObjBizUpdate = CreateObject("BeldaLia.biz")
                strRemoveLockCheck = ObjBizUpdate.getRecordLock(POIDsv, strMyID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ObjBizUpdate = Nothing

                ' A False result shows the same locked warning. Otherwise the ID is written back
                ' to session, where Add replaces the existing value.
                If strRemoveLockCheck = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The record is currently locked. You will not be able to make changes to this Record.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Else
                    Session.Add("RecordLockPurchaseOrderID", POIDsv)
                End If
            End If

            ' This object returns an ADO recordset, so the fields below are read through
            ' Fields(...).Value rather than DataRows.
            objBizRequest = CreateObject("BeldaLia.biz")

            ' The ID is spliced without quotes, so it is matched as a number. The row cap is 1,
            ' and the field reads below expect that row to exist.
            rstRecords = objBizRequest.EAGet("PurchaseOrder", "*", "PurchaseOrderID = " & POIDsv, 1, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' DBID keeps the numeric key even when the label shows the order number.
            DBID.Text = POIDsv

            ' Each field is copied only when it is not DBNull. A null column leaves the control as
            ' built above: blank text, or the list's blank first item.
            If Not IsDBNull(rstRecords.Fields("PurchaseOrder").Value) Then
                PurchaseOrderNumber.Text = rstRecords.Fields("PurchaseOrder").Value
                PurchaseOrderLabel.Text = "Purchase Order " & rstRecords.Fields("PurchaseOrder").Value
            End If

            If Not IsDBNull(rstRecords.Fields("Summary").Value) Then POSummary.Text = rstRecords.Fields("Summary").Value

            If Not IsDBNull(rstRecords.Fields("ContactPhone").Value) Then ContactPhone.Text = rstRecords.Fields("ContactPhone").Value
            If Not IsDBNull(rstRecords.Fields("ContactEmail").Value) Then ContactEmail.Text = rstRecords.Fields("ContactEmail").Value

            If Not IsDBNull(rstRecords.Fields("SupplierAddress").Value) Then SupplierAddress.Text = rstRecords.Fields("SupplierAddress").Value
            If Not IsDBNull(rstRecords.Fields("SupplierCity").Value) Then SupplierCity.Text = rstRecords.Fields("SupplierCity").Value
            If Not IsDBNull(rstRecords.Fields("SupplierZip").Value) Then SupplierZip.Text = rstRecords.Fields("SupplierZip").Value

            If Not IsDBNull(rstRecords.Fields("AttentionToPhone").Value) Then AttentionToPhone.Text = rstRecords.Fields("AttentionToPhone").Value
            If Not IsDBNull(rstRecords.Fields("AttentionToEmail").Value) Then AttentionToEmail.Text = rstRecords.Fields("AttentionToEmail").Value

            If Not IsDBNull(rstRecords.Fields("Address").Value) Then Address.Text = rstRecords.Fields("Address").Value
            If Not IsDBNull(rstRecords.Fields("City").Value) Then City.Text = rstRecords.Fields("City").Value
            If Not IsDBNull(rstRecords.Fields("Zip").Value) Then Zip.Text = rstRecords.Fields("Zip").Value
            If Not IsDBNull(rstRecords.Fields("ShippingAccount").Value) Then ShippingAccount.Text = rstRecords.Fields("ShippingAccount").Value
            If Not IsDBNull(rstRecords.Fields("SupplierID").Value) Then SupplierID.Text = rstRecords.Fields("SupplierID").Value
            If Not IsDBNull(rstRecords.Fields("RequisitionID").Value) Then RequisitionID.Text = rstRecords.Fields("RequisitionID").Value

            ' Renaming item 0, rather than selecting a matching entry, shows the stored status as
            ' the default choice. Because that item was added from a string with no explicit
            ' value, its Value follows the new text, so the stored status is also what posts back.
            If Not IsDBNull(rstRecords.Fields("Status").Value) Then POStatus.Items.Item(0).Text = rstRecords.Fields("Status").Value


            ' Item 0 here was built with an explicit empty value. Only the shown text becomes the
            ' stored company; the posted value stays "".
            If Not IsDBNull(rstRecords.Fields("Company").Value) Then Company.Items.Item(0).Text = rstRecords.Fields("Company").Value

            If Not IsDBNull(rstRecords.Fields("SupplierContact").Value) Then SupplierContact.Items.Item(0).Text = rstRecords.Fields("SupplierContact").Value

            If Not IsDBNull(rstRecords.Fields("SupplierState").Value) Then SupplierState.Items.Item(0).Text = rstRecords.Fields("SupplierState").Value

            If Not IsDBNull(rstRecords.Fields("AttentionTo").Value) Then AttentionTo.Items.Item(0).Text = rstRecords.Fields("AttentionTo").Value

            If Not IsDBNull(rstRecords.Fields("State").Value) Then
                ' Selection is forced to index 0, so the renamed item is the one shown.
                State.SelectedIndex = 0
                State.Items.Item(0).Text = rstRecords.Fields("State").Value
            End If

            If Not IsDBNull(rstRecords.Fields("Supplier").Value) Then
                Supplier.Items.Item(0).Text = rstRecords.Fields("Supplier").Value
                ' Remove before Add replaces any supplier left in session by an earlier order.
                Session.Remove("PurchaseOrderSupplier")
                Session.Add("PurchaseOrderSupplier", rstRecords.Fields("Supplier").Value)
            End If

            If Not IsDBNull(rstRecords.Fields("Notes").Value) Then Notes.Text = rstRecords.Fields("Notes").Value

            If Not IsDBNull(rstRecords.Fields("OrderQuantity").Value) Then OrdersQuantity.Text = rstRecords.Fields("OrderQuantity").Value
            If Not IsDBNull(rstRecords.Fields("ReceivedQuantity").Value) Then ReceivedQuantity.Text = rstRecords.Fields("ReceivedQuantity").Value
            If Not IsDBNull(rstRecords.Fields("OutstandingQuantity").Value) Then OutstandingOrders.Text = rstRecords.Fields("OutstandingQuantity").Value
            If Not IsDBNull(rstRecords.Fields("UnitPrice").Value) Then UnitPrice.Text = rstRecords.Fields("UnitPrice").Value
            If Not IsDBNull(rstRecords.Fields("TaxRate").Value) Then TaxRate.Text = rstRecords.Fields("TaxRate").Value
            If Not IsDBNull(rstRecords.Fields("EstimatedTotalPrice").Value) Then EstimatedPrice.Text = rstRecords.Fields("EstimatedTotalPrice").Value
            If Not IsDBNull(rstRecords.Fields("OrderDate").Value) Then OrderDate.Text = rstRecords.Fields("OrderDate").Value
            If Not IsDBNull(rstRecords.Fields("Project").Value) Then ProjectNumber.Text = rstRecords.Fields("Project").Value
            If Not IsDBNull(rstRecords.Fields("Invoice").Value) Then InvoiceNumber.Text = rstRecords.Fields("Invoice").Value
            If Not IsDBNull(rstRecords.Fields("Cheque").Value) Then CheckNumber.Text = rstRecords.Fields("Cheque").Value
            If Not IsDBNull(rstRecords.Fields("ReceivingDate").Value) Then ReceivingDate.Text = rstRecords.Fields("ReceivingDate").Value
            ' Cost centre, budget code and accounting code use the same item 0 rename as the
            ' status list.
            If Not IsDBNull(rstRecords.Fields("CostCenter").Value) Then CostCenter.Items.Item(0).Text = rstRecords.Fields("CostCenter").Value
            If Not IsDBNull(rstRecords.Fields("BudgetCode").Value) Then BudgetCode.Items.Item(0).Text = rstRecords.Fields("BudgetCode").Value
            If Not IsDBNull(rstRecords.Fields("AccountingCode").Value) Then AccountingCode.Items.Item(0).Text = rstRecords.Fields("AccountingCode").Value

            ' The billing-same option starts cleared whenever a record loads, so the separate
            ' billing fields below are shown as stored.
            BillingSameCheckBox.Checked = False

            If Not IsDBNull(rstRecords.Fields("BillingCompany").Value) Then BillingCompany.Items.Item(0).Text = rstRecords.Fields("BillingCompany").Value
            If Not IsDBNull(rstRecords.Fields("BillingContact").Value) Then BillingAttentionTo.Items.Item(0).Text = rstRecords.Fields("BillingContact").Value
            If Not IsDBNull(rstRecords.Fields("BillingContactPhone").Value) Then BillingPhone.Text = rstRecords.Fields("BillingContactPhone").Value
            If Not IsDBNull(rstRecords.Fields("BillingContactEMail").Value) Then BillingEMail.Text = rstRecords.Fields("BillingContactEMail").Value
            If Not IsDBNull(rstRecords.Fields("BillingAddress").Value) Then BillingAddress.Text = rstRecords.Fields("BillingAddress").Value
            If Not IsDBNull(rstRecords.Fields("BillingCity").Value) Then BillingCity.Text = rstRecords.Fields("BillingCity").Value
            If Not IsDBNull(rstRecords.Fields("BillingState").Value) Then
                BillingState.SelectedIndex = 0
                ' After SelectedIndex is set to 0, SelectedItem is item 0, so this is the same
                ' rename used for State.
                BillingState.SelectedItem.Text = rstRecords.Fields("BillingState").Value
            End If
            If Not IsDBNull(rstRecords.Fields("BillingZip").Value) Then BillingZip.Text = rstRecords.Fields("BillingZip").Value
            If Not IsDBNull(rstRecords.Fields("BillingNotes").Value) Then BillingNotes.Text = rstRecords.Fields("BillingNotes").Value

            If Not IsDBNull(rstRecords.Fields("ShippingCost").Value) Then ShippingCost.Text = rstRecords.Fields("ShippingCost").Value
            If Not IsDBNull(rstRecords.Fields("Terms").Value) Then Terms.Text = rstRecords.Fields("Terms").Value
            If Not IsDBNull(rstRecords.Fields("SalesTaxRate").Value) Then SalesTaxRate.Text = rstRecords.Fields("SalesTaxRate").Value
            If Not IsDBNull(rstRecords.Fields("AdditionalTaxRate").Value) Then AdditionalTaxRate.Text = rstRecords.Fields("AdditionalTaxRate").Value
            If Not IsDBNull(rstRecords.Fields("PriceAdjustment").Value) Then PriceAdjustment.Text = rstRecords.Fields("PriceAdjustment").Value
            If Not IsDBNull(rstRecords.Fields("Discount").Value) Then Discount.Text = rstRecords.Fields("Discount").Value

            Dim rstProducts As New ADODB.Recordset
            ' With a stored product, the list is rebuilt in this order: the stored value first (so
            ' it is the default selection), then a blank, then the full Requisition product list.
            ' Item 0's value is set last, so it posts the stored product.
            If Not IsDBNull(rstRecords.Fields("Tier1").Value) Then
                Product.Items.Clear()
                Product.Items.Add(rstRecords.Fields("Tier1").Value)
                Product.Items.Add(" ")

                objBizRequest = CreateObject("BeldaLia.biz")
                rstProducts = objBizRequest.getProductlist("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rstProducts.EOF Then rstProducts.MoveFirst()
                Do While Not rstProducts.EOF()
                    Product.Items.Add(rstProducts.Fields("Product").Value)
                    rstProducts.MoveNext()
                Loop
                rstProducts.Close()
                objBizRequest = Nothing
                Product.Items(0).Value = rstRecords.Fields("Tier1").Value
            Else
                ' Without a stored product, the list keeps its categorisation entries and gets one
                ' more blank entry.
                Product.Items.Add(" ")
            End If

            Dim rstVersion As New ADODB.Recordset
            Dim strProduct As String
            ' VB's And evaluates both sides, so Product.SelectedItem is read even when Tier2 is
            ' null. The list is never empty here, because every branch above adds to it. With a
            ' Tier1 of "Laptop", the selected text is "Laptop" and that product's versions are
            ' fetched.
            If Not IsDBNull(rstRecords.Fields("Tier2").Value) And Not Product.SelectedItem.Text = " " Then
                strProduct = Product.SelectedItem.Text

                Version.Items.Clear()
                ' Same layout as Product: the stored version first, then a blank, then the fetched
                ' list.
                Version.Items.Add(rstRecords.Fields("Tier2").Value)
                Version.Items.Add(" ")

                objBizRequest = CreateObject("BeldaLia.biz")
                rstVersion = objBizRequest.getVersionList("Requisition", strProduct, Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rstVersion.EOF Then rstVersion.MoveFirst()
                Do While Not rstVersion.EOF()
                    Version.Items.Add(rstVersion.Fields("Version").Value)
                    rstVersion.MoveNext()
                Loop
                rstVersion.Close()
                objBizRequest = Nothing
            Else
                ' With no stored version, Version holds only a blank. Its SelectedItem text is
                ' then " ", so the platform and database steps below take their else branches.
                Version.Items.Add(" ")
            End If

            Dim rstPlatform As New ADODB.Recordset
            Dim arrPlatform()
            If Not IsDBNull(rstRecords.Fields("Tier3").Value) And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = " " Then
                Platform.Items.Clear()
                Platform.Items.Add(rstRecords.Fields("Tier3").Value)
                Platform.Items.Add(" ")

                ' ReDim gives five slots, 0 to 4: product, version, two single-space placeholders,
                ' and slot 4 left unset. The product and version slots are filled only when the
                ' selected value is not a single space.
                ReDim arrPlatform(4)
                ' Product item 0's value was set to the stored product, so this test passes
                ' whenever the stored product is selected.
                If Not Product.SelectedItem.Value = " " Then arrPlatform(0) = Product.SelectedItem.Text
                If Not Version.SelectedItem.Value = " " Then arrPlatform(1) = Version.SelectedItem.Text
                arrPlatform(2) = " "
                arrPlatform(3) = " "

                objBizRequest = CreateObject("BeldaLia.biz")

                ' The platform list is requested for the Requisition module with the array of
                ' choices made so far.
                rstPlatform = objBizRequest.getPlatformList("Requisition", arrPlatform, Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rstPlatform.EOF Then rstPlatform.MoveFirst()
                Do While Not rstPlatform.EOF()
                    Platform.Items.Add(rstPlatform.Fields("Platform").Value)
                    rstPlatform.MoveNext()
                Loop
                rstPlatform.Close()
                objBizRequest = Nothing
            Else
                Platform.Items.Add(" ")
            End If

            Dim rstDatabase As New ADODB.Recordset
            Dim arrDatabase()
            ' Database needs all three choices above to be non-blank, as well as a stored Tier4.
            If Not IsDBNull(rstRecords.Fields("Tier4").Value) And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = " " And Not Platform.SelectedItem.Text = " " Then
                Database.Items.Clear()
                Database.Items.Add(rstRecords.Fields("Tier4").Value)
                Database.Items.Add(" ")

                ' Here slot 3 is an empty string rather than a space. The first three slots are
                ' copied without checks, since the condition above already excluded blank texts.
                ReDim arrDatabase(4)
                arrDatabase(0) = Product.SelectedItem.Text
                arrDatabase(1) = Version.SelectedItem.Text
                arrDatabase(2) = Platform.SelectedItem.Text
                arrDatabase(3) = ""

                objBizRequest = CreateObject("BeldaLia.biz")

                rstDatabase = objBizRequest.getDatabaseList("Requisition", arrDatabase, Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rstDatabase.EOF Then rstDatabase.MoveFirst()
                Do While Not rstDatabase.EOF()
                    Database.Items.Add(rstDatabase.Fields("DB").Value)
                    rstDatabase.MoveNext()
                Loop
                rstDatabase.Close()
                objBizRequest = Nothing
            Else
                Database.Items.Add(" ")
            End If

            rstRecords.Close()
            objBizRequest = Nothing

            ' The save button's caption becomes the localized "Modify", and Delete is enabled only
            ' once a record has been loaded.
            SavePurchaseOrder.Text = Application.Item(Session("Language") & " Modify")
            DeletePurchaseOrder.Enabled = True

            'Pull the LineItem Information from the Server
            objBizRequest = CreateObject("BizClass.NET")

            ' Only the row count matters here; up to 999 line items for this order are fetched.
            dsRecords = objBizRequest.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If dsRecords.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                ' One row uses the singular key. With 3 rows, the text is "3 " followed by the
                ' localized entry for "Line Items". With no rows, the label is left as built.
                If dsRecords.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Item")
                Else
                    Schedule.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Items")
                End If
            End If

            'Pull the Attachment Information from the Server
            objBizRequest = CreateObject("BizClass.NET")

            ' Attachments, associations and approvals use the same count-and-label pattern against
            ' their own tables, matched by module name and module ID.
            dsRecords = objBizRequest.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If dsRecords.Tables(0).Rows.Count > 0 Then
                Whiteboard.ForeColor = Drawing.Color.DarkBlue
                Whiteboard.Font.Bold = True
                If dsRecords.Tables(0).Rows.Count = 1 Then
                    Whiteboard.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Whiteboard.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            dsRecords.Dispose()
            ObjBizUpdate = Nothing

            'Pull the Association Information from the Server
            objBizRequest = CreateObject("BizClass.NET")

            dsRecords = objBizRequest.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If dsRecords.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If dsRecords.Tables(0).Rows.Count = 1 Then
                    Associations.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            dsRecords.Dispose()
            ObjBizUpdate = Nothing

            ' Printing and e-mailing the supplier are enabled only for a loaded order.
            PrintPurchaseOrder.Enabled = True
            EMailSupplierButton.Enabled = True


            'Pull the Approval Information from the Server
            objBizRequest = CreateObject("BizClass.NET")

            dsRecords = objBizRequest.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If dsRecords.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Drawing.Color.DarkBlue
                Approvals.Font.Bold = True
                If dsRecords.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                Else
                    Approvals.Text = dsRecords.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            dsRecords.Dispose()
            ObjBizUpdate = Nothing

        End If

        SetLoginView()

        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            ' UrlReferrer is Nothing when the browser sends no referrer, and LastPage is then left
            ' unset. The page it stores is kept only from the first request, not overwritten on
            ' postbacks.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' strFSCheck is an Object, so the comparison is late-bound. A missing key compares as "",
        ' and the four labels keep their normal weight.
        Dim strFSCheck As Object = Session("ForceCategorization")
        If strFSCheck = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If


        'This will display the Correct initial screens elements configuration

        If Session("ShowAddress") = "Billing" Then

            ' Billing view: the shipping fields and labels are hidden, the billing ones are shown,
            ' and the billing button is disabled because it is the current view.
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
            ShippingInformationButton.Enabled = True
            BillingInformationButton.Enabled = False

            ' Rewriting the key keeps it "Billing" for the next request. The other branch stores
            ' "Shipping" for any other value, including a missing key, so past this point the key
            ' holds one of the two.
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

            ' Only this branch sets button heights, making the billing button 19 pixels high and
            ' the shipping button 15. The shipping branch does not touch either height.
            BillingInformationButton.Height = 19
            ShippingInformationButton.Height = 15

        Else

            ' Shipping is the view for anything but "Billing", and this branch mirrors the one
            ' above.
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
        ' These are written on every request, including postbacks, so they hold the current text
        ' box contents rather than only what was loaded.
        Session("PurchaseOrderNumber") = PurchaseOrderNumber.Text
        Session("PurchaseOrderSummary") = POSummary.Text

        ' Exit Sub keeps normal flow from falling into the handler label below.
        Exit Sub

' The handler has no statements, so a trapped error ends the method. The page then renders with
' whatever had been set before the error.
ErrorHandler:

    End Sub
End Class
