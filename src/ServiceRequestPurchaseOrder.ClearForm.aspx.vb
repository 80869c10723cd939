' Resets the purchase-order page to a blank new-record state, and fills the supplier contact
' dropdowns as the user picks a supplier and a contact. Clearfields empties the inputs and removes
' record-lock, redirect and requisition keys from session. It also disables the buttons that need
' a saved order, reloads the AttentionTo and Product lists through business objects, and switches
' the address area to the shipping view. Choosing a supplier rebuilds SupplierContact from that
' company's contacts and stores the supplier name in session; choosing a contact then copies its
' address, phone and e-mail into the supplier fields. When session Tracing is the string False,
' each handler turns runtime errors into a silent jump to its end label.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports FreeTextBoxControls
Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Works in place on the page's controls and session and returns nothing. Most dropdowns keep
    ''' their first item but have its text and value blanked and are reselected to index 0, so the
    ''' list length stays the same while the shown choice is empty.
    ''' </summary>
    Private Sub Clearfields()
        ' With Tracing set to the string False, any error jumps straight to ErrorHandler, so the
        ' steps after the failing one never run; any other Tracing value lets the exception
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Objds As New DataSet

        DBID.text = ""
        Notes.text = ""
        PurchaseOrderNumber.text = ""
        RequisitionID.text = ""
        POStatus.Items(0).text = ""
        POStatus.Items(0).Value = ""
        ' Instead of choosing index 0, this clears the selected flag on whichever item is
        ' selected; SelectedItem must not be Nothing at this point.
        POStatus.SelectedItem.Selected = False
        POSummary.text = ""
        OrderDate.text = ""
        ReceivingDate.text = ""
        SupplierID.text = ""
        Supplier.Items(0).text = ""
        Supplier.Items(0).Value = ""
        Supplier.SelectedIndex = 0
        CostCenter.Items(0).text = ""
        CostCenter.Items(0).Value = ""
        CostCenter.SelectedIndex = 0
        OrdersQuantity.text = ""
        ReceivedQuantity.text = ""
        OutstandingOrders.text = ""
        EstimatedPrice.text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        CheckNumber.Text = ""

        ' Captions come from Application state, keyed by the language name plus an English phrase,
        ' so a session language of French reads the key "French Purchase Order".
        PurchaseOrderLabel.Text = Application.Item(Session("Language") & " Purchase Order")
        BudgetCode.Items(0).text = ""
        BudgetCode.Items(0).Value = ""
        BudgetCode.SelectedIndex = 0
        AccountingCode.Items(0).text = ""
        AccountingCode.Items(0).Value = ""
        AccountingCode.SelectedIndex = 0
        Product.Items(0).Text = " "
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        SupplierContact.Items(0).text = ""
        SupplierContact.Items(0).Value = ""
        SupplierContact.SelectedIndex = 0
        ContactPhone.Text = ""
        ContactEmail.Text = ""
        SupplierAddress.Text = ""
        SupplierCity.Text = ""
        SupplierState.Items(0).text = ""
        SupplierState.Items(0).Value = ""
        SupplierState.SelectedIndex = 0
        SupplierZip.Text = ""
        AttentionTo.Items.Clear()
        AttentionToEmail.Text = ""
        AttentionToPhone.Text = ""
        Address.Text = ""
        City.Text = ""
        Zip.Text = ""
        ShippingAccount.Text = ""
        State.Items(0).text = ""
        State.Items(0).Value = ""
        State.SelectedIndex = 0
        Company.Items(0).text = ""
        Company.Items(0).Value = ""
        Company.SelectedIndex = 0
        BillingSameCheckBox.Checked = True
        BillingCompany.Items(0).Text = ""
        BillingCompany.SelectedIndex = 0
        BillingAttentionTo.Items(0).Text = ""
        BillingAttentionTo.SelectedIndex = 0
        BillingPhone.Text = ""
        BillingEMail.Text = ""
        BillingAddress.Text = ""
        BillingCity.Text = ""
        ' Index 0 is selected first so that blanking SelectedItem affects item 0, the same item
        ' the other dropdowns blank.
        BillingState.SelectedIndex = 0
        BillingState.SelectedItem.Text = ""
        BillingZip.Text = ""
        BillingNotes.Text = ""

        ShippingCost.Text = ""
        SalesTaxRate.Text = ""
        AdditionalTaxRate.Text = ""
        PriceAdjustment.Text = ""
        Discount.Text = ""

        ' Forgets the purchase-order lock keys kept in session for any record loaded before the
        ' reset.
        Session.Remove("RecordLockPurchaseOrderID")
        Session.Remove("RecordLockPurchaseOrderIDTryAndGetLock")

        Session.Remove("Priority1Redirect")
        Session.Remove("OpenRequisitionRedirect")
        Session.Remove("CurrentRequisitionID")
        ' The save button goes back to its plain Save caption, and delete plus the Yes/No
        ' confirmation buttons are disabled because no stored order is loaded.
        SavePurchaseOrder.text = Application.Item(Session("Language") & " Save")
        DeletePurchaseOrder.enabled = False
        Yes.enabled = False
        No.enabled = False

        ' AttentionTo was emptied above, so this branch runs on every reset and rebuilds the list
        ' with a leading blank entry.
        If AttentionTo.Items.Count < 1 Then
            AttentionTo.Items.Add(" ")
            Dim Attention As Object
            Attention = CreateObject("BizClass.NET")
            Dim ObjRow As DataRow
            ' Seeds the session filter with the match-all condition 1=1 only when no filter is
            ' stored yet.
            If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
                Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
            End If
            ' Contact logins see only their own ContactID, while other login types get all
            ' contacts. Quotes in the login ID are doubled for the SQL literal, so O'Neil becomes
            ' O''Neil.
            If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
                Objds = CType(Attention.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)
            Else
                Objds = CType(Attention.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)
            End If

            ' Rows with a null ContactID are skipped; up to 9999 rows come back sorted ascending.
            For Each ObjRow In Objds.Tables(0).Rows
                If Not IsDBNull(ObjRow.Item("ContactID")) Then
                    AttentionTo.Items.Add(New ListItem(ObjRow.Item("ContactID").ToString()))
                End If
            Next
            Objds.Dispose()
            Attention = Nothing
        End If

        Product.Items.Clear()
        Product.Items.Add(" ")

        Dim Products As Object
        Dim RS As ADODB.Recordset
        Products = CreateObject("EasyAccess.biz")
        ' Fetches the Requisition module's products, grouped by Product, as an ADODB recordset
        ' that is read forward from the first record until EOF.
        RS = CType(Products.EAGet("Categorizations", "Product", "EAModule='Requisition' Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)


        If (RS.EOF = False) Then
            RS.MoveFirst()
        End If

        While (RS.EOF = False)
            Product.Items.Add(RS.Fields("Product").Value)
            RS.MoveNext()
        End While
        RS.Close()
        Products = Nothing


        ' The dependent lists start with only a blank entry, so no version, platform or database
        ' is preselected.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")


        ' The Product list is cleared again and rebuilt from this query. Its final contents are
        ' products for the Requisition or an unassigned module whose Company is empty or is a
        ' group the logged-in agent belongs to.
        Product.Items.Clear()
        Product.Items.Add(" ")

        Dim ProductList As Object
        Dim ds As DataSet
        Dim Row As DataRow
        ProductList = CreateObject("BizClass.NET")
        ds = CType(ProductList.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)

        For Each Row In ds.Tables(0).Rows
            Product.Items.Add(Row.Item("Product").ToString())
        Next Row
        ds.Dispose()
        ProductList = Nothing

        ' Buttons that act on a saved order stay off until one is loaded or saved.
        Associations.Enabled = False
        PreviewPurchaseOrderButton.Enabled = False
        Whiteboard.Enabled = False
        Schedule.Enabled = False
        PrintPurchaseOrder.Enabled = False
        EMailSupplierButton.Enabled = False

        ' Drops the supplier name that Supplier_SelectedIndexChanged stores.
        Session.Remove("PurchaseOrderSupplier")

        'show shipping information, hide billing information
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
        ' Button state follows the visible panel: the shipping button is disabled while shipping
        ' shows, and billing stays clickable to switch.
        ShippingInformationButton.Enabled = False
        BillingInformationButton.Enabled = True

        ' ShowAddress is removed and then re-added, so session records Shipping as the visible
        ' address panel.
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
        ' The heights give the tab look: the hidden billing tab is 15 high and the shown shipping
        ' tab 19.
        BillingInformationButton.Height = 15
        ShippingInformationButton.Height = 19


        ' Button captions are reloaded in the session language, using the same key pattern as the
        ' labels above.
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Purchase Order")
        Schedule.Text = Application.Item(Session("Language") & " Line Items")
        Whiteboard.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
' Target of the On Error jump; reaching it, by error or normally, simply ends the method.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns to the requisition console without saving anything.
    ''' </summary>
    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub
    ''' <summary>
    ''' Rebuilds SupplierContact for the chosen supplier, keeping the previously chosen contact, if
    ''' any, as the first entry, followed by a blank.
    ''' </summary>
    Protected Sub Supplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Supplier.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' An expired session, with no LoggedIn key, is abandoned and sent to login with a timeout
        ' flag.
        If Session.Item("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Objds As DataSet
        Dim Objcount As Object = 0
        Dim ObjContacts As Object
        Dim ObjContactID As String = ""
        Dim ObjDataRow As DataRow
        Dim ObjOldContactID As String = ""
        If Not (IsNothing(Supplier.SelectedItem)) Then
            If Not (IsNothing(SupplierContact.SelectedItem)) Then
                If Not Trim(SupplierContact.SelectedItem.Text) = "" Then
                    ObjContactID = SupplierContact.SelectedItem.Text
                End If
            End If
            SupplierContact.Items.Clear()
            ' A previous choice that is blank or only whitespace is not carried over.
            If Not Trim(ObjContactID) = "" Then
                SupplierContact.Items.Add(ObjContactID)
            End If
            SupplierContact.Items.Add("")
            ObjContacts = CreateObject("BizClass.NET")
            Objds = CType(ObjContacts.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)
            ' Rows arrive sorted by ContactID, so comparing each row with the previous one drops
            ' repeats: rows A, A, B add A and then B.
            For Each ObjDataRow In Objds.Tables(0).Rows
                If Not IsDBNull(ObjDataRow.Item("ContactID")) Then
                    If ObjOldContactID <> ObjDataRow.Item("ContactID").ToString() Then
                        SupplierContact.Items.Add(ObjDataRow.Item("ContactID").ToString())
                    End If
                    ObjOldContactID = ObjDataRow.Item("ContactID").ToString()
                End If
            Next
            Objds.Dispose()
            ObjContacts = Nothing
        End If
        ' The supplier name is stored in session after the contact list is rebuilt, replacing any
        ' earlier value.
        Session.Remove("PurchaseOrderSupplier")
        Session.Add("PurchaseOrderSupplier", Supplier.SelectedItem.Text)
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Fills the supplier address fields from the chosen contact's record.
    ''' </summary>
    Protected Sub SupplierContact_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplierContact.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Unlike the supplier handler, this one redirects without abandoning the session.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim SDS As DataSet
        Dim Contact As String
        ' The item value is the ContactID text, and its quotes are doubled before it goes into the
        ' filter.
        Contact = Replace(SupplierContact.SelectedItem.Value, "'", "''")
        Dim SObjectSecurity As Object = CreateObject("BizClass.NET")
        SDS = CType(SObjectSecurity.EAGet("Contact", "*", "ContactID = '" & Contact & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)
        ' When no contact matches, every supplier field is left untouched.
        If (SDS.Tables(0).Rows.Count < 1) Then
            SDS.Dispose()
            SObjectSecurity = Nothing
            Exit Sub
        End If

        Dim Row As DataRow
        Row = SDS.Tables(0).Rows(0)

        If Not IsDBNull(Row.Item("StreetAddress").ToString()) Then
            SupplierAddress.Text = Row.Item("StreetAddress").ToString
        End If
        If Not IsDBNull(Row.Item("Phone").ToString()) Then
            ContactPhone.Text = Row.Item("Phone").ToString
        End If
        If Not IsDBNull(Row.Item("EMail").ToString()) Then
            ContactEmail.Text = Row.Item("EMail").ToString
        End If
        If Not IsDBNull(Row.Item("City").ToString()) Then
            SupplierCity.Text = Row.Item("City").ToString
        End If
        If Not IsDBNull(Row.Item("StateProv").ToString()) Then
            ' The state is written into item 0 and selected rather than looked up in the list, so
            ' any state text shows even if the list lacks it.
            SupplierState.Items(0).Text = Row.Item("StateProv").ToString
            SupplierState.Items(0).Value = Row.Item("StateProv").ToString
            SupplierState.SelectedIndex = 0
        End If
        If Not IsDBNull(Row.Item("PCode").ToString()) Then
            SupplierZip.Text = Row.Item("PCode").ToString
        End If

        SDS.Dispose()
        SObjectSecurity = Nothing
ErrorHandler:
    End Sub
End Class
