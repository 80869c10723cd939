' Resets the purchase order page to a blank new-order state, fills its pick lists from late-bound
' business objects, and handles the two supplier drop-downs. Clearfields empties the inputs,
' blanks the first entry of most drop-downs, removes record-lock, redirect and supplier keys from
' session, reloads the attention-to and product lists, disables actions that need a saved order,
' and switches the address area to the shipping panel. Choosing a supplier rebuilds the supplier
' contact list from contacts with that company name and stores the supplier name in session.
' Choosing a contact copies that contact's address, phone and email into the supplier fields. Each
' routine traps errors only when session "Tracing" is "False"; otherwise errors propagate to the
' caller.
Imports System
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class PurchaseOrder
	Inherits System.Web.UI.Page

	''' <summary>
	''' Leaves the page ready for a new purchase order; the order of steps matters because
	''' AttentionTo is emptied before the test that refills it.
	''' </summary>
	Private Sub Clearfields()
		' With tracing off, any runtime error jumps to the end label and the rest of the reset is
		' skipped without a message.
		If Session("Tracing") = "False" Then
			On Error GoTo PurchaseOrder_Error
		Else

		End If

		Dim Rs As New DataSet


		DBID.Text = ""

		Notes.Text = ""

		PurchaseOrderNumber.Text = ""

		RequisitionID.Text = ""

		' Drop-downs are cleared by blanking their first item rather than removing items, so the
		' remaining entries stay in the list.
		POStatus.Items(0).Text = ""
		POStatus.Items(0).Value = ""
		POStatus.SelectedItem.Selected = False

		POSummary.Text = ""

		OrderDate.Text = ""

		ReceivingDate.Text = ""

		SupplierID.Text = ""

		Supplier.Items(0).Text = ""
		Supplier.Items(0).Value = ""
		Supplier.SelectedIndex = 0

		CostCenter.Items(0).Text = ""
		CostCenter.Items(0).Value = ""
		CostCenter.SelectedIndex = 0

		OrdersQuantity.Text = ""

		ReceivedQuantity.Text = ""

		OutstandingOrders.Text = ""

		EstimatedPrice.Text = ""

		ProjectNumber.Text = ""

		InvoiceNumber.Text = ""

		CheckNumber.Text = ""

		' Captions are read from Application under the session language plus a key, e.g. language
		' "English" reads Application("English Purchase Order").
		PurchaseOrderLabel.Text = Application(Session("Language") & " Purchase Order")

		BudgetCode.Items(0).Text = ""
		BudgetCode.Items(0).Value = ""
		BudgetCode.SelectedIndex = 0

		AccountingCode.Items(0).Text = ""
		AccountingCode.Items(0).Value = ""
		AccountingCode.SelectedIndex = 0

		Product.Items(0).Text = " "

		Version.Items.Clear()

		Platform.Items.Clear()

		Database.Items.Clear()

		SupplierContact.Items(0).Text = ""
		SupplierContact.Items(0).Value = ""
		SupplierContact.SelectedIndex = 0


		ContactPhone.Text = ""

		ContactEmail.Text = ""

		SupplierAddress.Text = ""

		SupplierCity.Text = ""

		SupplierState.Items(0).Text = ""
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

		State.Items(0).Text = ""
		State.Items(0).Value = ""
		State.SelectedIndex = 0

		Company.Items(0).Text = ""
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

		BillingState.SelectedIndex = 0
		BillingState.SelectedItem.Text = ""

		BillingZip.Text = ""

		BillingNotes.Text = ""

		ShippingCost.Text = ""

		SalesTaxRate.Text = ""

		AdditionalTaxRate.Text = ""

		PriceAdjustment.Text = ""

		Discount.Text = ""

		Session.Remove("RecordLockPurchaseOrderID")
		Session.Remove("RecordLockPurchaseOrderIDTryAndGetLock")

		Session.Remove("Priority1Redirect")
		Session.Remove("OpenRequisitionRedirect")

		Session.Remove("CurrentRequisitionID")

		SavePurchaseOrder.Text = Application(Session("Language") & " Save")

		DeletePurchaseOrder.Enabled = False

		Yes.Enabled = False

		No.Enabled = False

		' AttentionTo was emptied above, so within this method the list is rebuilt on each call,
		' starting with a blank entry.
		If AttentionTo.Items.Count < 1 Then

			AttentionTo.Items.Add(" ")

			Dim Biz As Object

			Biz = CreateObject("BizClass.NET")

			' Stores the match-everything criterion "1=1" only when no criterion is in session
			' yet, so an existing one is kept.
			If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
				Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
			End If

			' Contact logins see only their own ContactID; other logins get every contact, up to
			' 9999 rows in ascending order. Apostrophes are doubled to keep the login ID inside
			' its SQL literal.
			If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
				Rs = Biz.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			Else
				Rs = Biz.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			End If

			For Each RRow As DataRow In Rs.Tables(0).Rows
				' Rows with a null ContactID are skipped so no empty entries are added.
				If IsDBNull(RRow("ContactID")) Then
				Else
					AttentionTo.Items.Add(New ListItem(RRow("ContactID").ToString))
				End If

			Next

			Rs.Dispose()

			Biz = Nothing

		End If
		Product.Items.Clear()
		Product.Items.Add(" ")

		Dim Biz2 As Object
		Biz2 = CreateObject("EasyAccess.biz")
		Dim ProductRS As Recordset
		ProductRS = Biz2.EAGet("Categorizations", "Product", "EAModule='Requisition' Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		' MoveFirst runs only when the recordset has rows, since ADO raises an error on MoveFirst
		' when it is empty; the loop then reads until EOF.
		If ProductRS.EOF = False Then
			ProductRS.MoveFirst()
		End If

		Do While ProductRS.EOF = False

			Product.Items.Add(ProductRS.Fields("Product").Value)

			ProductRS.MoveNext()

		Loop

		ProductRS.Close()

		Biz2 = Nothing

		Version.Items.Clear()
		Version.Items.Add(" ")

		Platform.Items.Clear()
		Platform.Items.Add(" ")

		Database.Items.Clear()
		Database.Items.Add(" ")

		' The list is emptied again and refilled below from a different query.
		Product.Items.Clear()
		Product.Items.Add(" ")

		Dim Biz3 As Object

		Biz3 = CreateObject("BizClass.NET")

		' Keeps products for the Requisition module or with no module, limited to rows with no
		' company or a company matching a group the logged-in agent belongs to; Group by gives one
		' row per product.
		Rs = Biz3.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		For Each RRow2 As DataRow In Rs.Tables(0).Rows
			Product.Items.Add(RRow2("Product").ToString)
		Next

		Rs.Dispose()

		Biz3 = Nothing

		Associations.Enabled = False

		PreviewPurchaseOrderButton.Enabled = False

		Whiteboard.Enabled = False

		Schedule.Enabled = False

		Approvals.Enabled = False

		PrintPurchaseOrder.Enabled = False

		EMailSupplierButton.Enabled = False

		Session.Remove("PurchaseOrderSupplier")

		' The shipping fields are shown and the billing fields hidden, matching the "Shipping"
		' value stored in ShowAddress below.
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

		' The button for the visible panel is taller: shipping 19, billing 15.
		BillingInformationButton.Height = 15

		ShippingInformationButton.Height = 19

		SearchButton.Text = Application(Session("Language") & " Search")
		Change.Text = Application(Session("Language") & " Purchase Order")
		Schedule.Text = Application(Session("Language") & " Line Items")
		Whiteboard.Text = Application(Session("Language") & " Attachments")
		Associations.Text = Application(Session("Language") & " Associations")
		Approvals.Text = Application(Session("Language") & " Approvals")

		' All tab-like buttons are set to normal weight so none appears selected after the reset.
		Schedule.Font.Bold = False
		Whiteboard.Font.Bold = False
		Associations.Font.Bold = False
		Approvals.Font.Bold = False

PurchaseOrder_Error:

	End Sub


	Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
		Response.Redirect("RequisitionConsole.aspx")
	End Sub

	Protected Sub Supplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Supplier.SelectedIndexChanged
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		Else

		End If

		' A missing LoggedIn key means the session has expired: the session is ended and the user
		' is sent to the login page.
		If Session("LoggedIn") Is Nothing Then
			Session.Abandon()
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If


		Dim R, n As Object
		Dim Rs As DataSet
		Dim Notes As String = ""
		Dim RRow As DataRow
		Dim LastContactID As String = ""

		n = 0

		If IsNothing(Supplier.SelectedItem) Then

		Else

			' The previously chosen contact is kept as the first item, followed by a blank item
			' and then the supplier's contacts. E.g. with "Smith" selected, switching supplier
			' gives "Smith", "", then the new contacts.
			If IsNothing(SupplierContact.SelectedItem) = False Then
				If Trim(SupplierContact.SelectedItem.Text) <> "" Then
					Notes = SupplierContact.SelectedItem.Text
				End If
			End If

			SupplierContact.Items.Clear()

			SupplierContact.Items.Add(Notes)

			SupplierContact.Items.Add("")

			R = CreateObject("BizClass.NET")

			' Contacts are matched on CompanyName equal to the supplier's display text, with
			' apostrophes doubled.
			Rs = R.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			For Each RRow In Rs.Tables(0).Rows
				If IsDBNull(RRow("ContactID")) Then
				Else
					' Only consecutive repeats are dropped; the ascending ContactID order puts
					' repeats next to each other, so each ID appears once.
					If LastContactID <> RRow("ContactID").ToString Then
						SupplierContact.Items.Add(RRow("ContactID").ToString)
					End If
					LastContactID = RRow("ContactID").ToString
				End If
			Next

			Rs.Dispose()

			R = Nothing

		End If

		Session.Remove("PurchaseOrderSupplier")
		' The supplier name is kept in session under PurchaseOrderSupplier; Clearfields removes
		' this key.
		Session.Add("PurchaseOrderSupplier", Supplier.SelectedItem.Text)

		' Ends the normal path before the handler label.
		Exit Sub
ErrorHandler:

	End Sub

	Protected Sub SupplierContact_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SupplierContact.SelectedIndexChanged
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		Else

		End If

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		Dim bizObject As Object
		Dim Rs As DataSet
		Dim RRow As DataRow
		Dim S As String = Replace(SupplierContact.SelectedItem.Value, "'", "''")

		bizObject = CreateObject("BizClass.NET")

		' Requests at most one row for the selected ContactID, with apostrophes doubled.
		Rs = bizObject.EAGet("Contact", "*", "ContactID = '" & S & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		' When no contact matches, the supplier fields keep their current values.
		If Rs.Tables(0).Rows.Count < 1 Then
			Rs.Dispose()
			bizObject = Nothing
			Exit Sub
		End If

		RRow = Rs.Tables(0).Rows(0)

		' ToString runs before the test, so IsDBNull always sees a String and each field is always
		' copied; a null column becomes an empty string and blanks the box.
		If IsDBNull(RRow("StreetAddress").ToString) Then
		Else
			SupplierAddress.Text = RRow("StreetAddress").ToString
		End If

		If IsDBNull(RRow("Phone").ToString) Then
		Else
			ContactPhone.Text = RRow("Phone").ToString
		End If

		If IsDBNull(RRow("EMail").ToString) Then
		Else
			ContactEmail.Text = RRow("EMail").ToString
		End If

		If IsDBNull(RRow("City").ToString) Then
		Else
			SupplierCity.Text = RRow("City").ToString
		End If

		If IsDBNull(RRow("StateProv").ToString) Then
		Else
			' The state is shown by overwriting the first list item and selecting it, not by
			' selecting a matching entry.
			SupplierState.Items(0).Text = RRow("StateProv").ToString
			SupplierState.Items(0).Value = RRow("StateProv").ToString
			SupplierState.SelectedIndex = 0
		End If

		If IsDBNull(RRow("PCode").ToString) Then
		Else
			SupplierZip.Text = RRow("PCode").ToString
		End If

		Rs.Dispose()

		bizObject = Nothing

		Exit Sub

ErrorHandler:

	End Sub

End Class
