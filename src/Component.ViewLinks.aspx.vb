' Button handlers that leave the current page for the page of a related record: Organization,
' Department, Company, Contact or LDAPContact. Each one checks Read permission on the Contact
' module, then writes session keys: search criteria for the target grid, an initial-load flag, and
' the record ID to open when a lookup finds it. It then calls SaveDirtyData and redirects. Errors
' appear as a VBScript message box written into ErrorMessage. SetFocus is also used by the
' company-change handler.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class c
	Inherits System.Web.UI.Page

#Region "Button Click Events"

	Private Sub ViewOrganization_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click
	' Only when Tracing is exactly "False" does an error jump to ErrorHandler, which shows the
	' error in a message box and does not redirect. Any other value, or no value, lets errors surface.
	If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		Dim oAdoRs As ADODB.Recordset
		Dim bizObject As Object
		Dim lOrganizationID As Long

		' The login ID has its quotes doubled before the check. The denial text is looked up in
		' Application under the language code joined to the English sentence, and is shown as a
		' VBScript MsgBox.
		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		oAdoRs = New ADODB.Recordset

		' The single-space first item means nothing is chosen. The lookup is then skipped, and
		' RecordLockOrganizationID keeps whatever the session already held.
		If Organization.SelectedItem.Text <> " " Then

			'Set search criteria for DataGrid 
			Session.Remove("OrganizationSearchCriteria")
			' Wildcards on both sides make the grid list every organization whose name contains
			' the chosen text.
			Session.Add("OrganizationSearchCriteria", "OrganizationName Like " & "'%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

			Dim sName As String

			sName = Organization.SelectedItem.Text

			bizObject = CreateObject("EasyAccess.biz")

			' The exact-name lookup takes the first row's ID, so among duplicate names the first
			' one returned wins.
			oAdoRs = bizObject.EAGet("Organization", "OrganizationID", "OrganizationName = '" & Replace(sName, "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If Not oAdoRs.EOF Then
				oAdoRs.MoveFirst()
				lOrganizationID = CType(oAdoRs.Fields("OrganizationID").Value, Long)
				Session.Remove("RecordLockOrganizationID")
				Session.Add("RecordLockOrganizationID", lOrganizationID)
			End If

			oAdoRs.Close()
			bizObject = Nothing

		End If

		Session.Remove("OrganizationInitialLoad")
		Session.Add("OrganizationInitialLoad", False)

		' Unsaved page data is saved before leaving, because the redirect ends this request.
		SaveDirtyData()

		' Response.Redirect ends the request by raising ThreadAbortException, which the handler
		' below ignores.
		Response.Redirect("Organization.aspx")


ErrorHandler:
		' Quotes in the description are doubled, and CR and LF become spaces, so the message stays
		' one VBScript string literal: He said "x" becomes He said ""x"".
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	Private Sub ViewDepartment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewDepartment.Click
	If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		Dim oAdoRs As ADODB.Recordset
		Dim bizObject As Object
		Dim lDepartmentID As Long

		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		oAdoRs = New ADODB.Recordset

		' This follows the organization handler, but writes the department keys and redirects to
		' Department.aspx.
		If Department.SelectedItem.Text <> " " Then

			'Set search criteria for DataGrid
			Session.Remove("DepartmentSearchCriteria")
			Session.Add("DepartmentSearchCriteria", "DepartmentName Like " & "'%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

			Dim sName As String

			sName = Department.SelectedItem.Text

			bizObject = CreateObject("EasyAccess.biz")

			oAdoRs = bizObject.EAGet("Department", "DepartmentID", "DepartmentName = '" & Replace(sName, "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If Not oAdoRs.EOF Then
				oAdoRs.MoveFirst()
				lDepartmentID = CType(oAdoRs.Fields("DepartmentID").Value, Long)
				Session.Remove("RecordLockDepartmentID")
				Session.Add("RecordLockDepartmentID", lDepartmentID)
			End If

			oAdoRs.Close()
			bizObject = Nothing

		End If

		Session.Remove("DepartmentInitialLoad")
		Session.Add("DepartmentInitialLoad", False)

		SaveDirtyData()

		Response.Redirect("Department.aspx")


ErrorHandler:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	Private Sub MfgProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MfgProfile.Click
	If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		'Set search criteria for DataGrid 
		If Trim(MfgName.SelectedItem.Text) <> "" Then
			' When no manufacturer is chosen, the criterion "1=1" matches every company, so the
			' grid lists them all.
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "CompanyName Like " & "'%" & Replace(MfgName.SelectedItem.Text, "'", "''") & "%'")
		Else
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "1=1")
		End If

		'Set CompanyDatagridType
		Session.Remove("CompanyDatagridType")
			Session.Add("CompanyDatagridType", "Company")

		' Clearing the highlighted row and the page index makes the company grid start from its
		' first page with nothing highlighted.
		Session.Remove("HighlightedCompanyDatagridID")

		Session.Remove("CompanyPageIndex")
		Session.Remove("CompanyInitialLoad")
		Session.Add("CompanyInitialLoad", False)

		SaveDirtyData()

		Response.Redirect("Company.aspx")


ErrorHandler:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	Private Sub SupplierProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplierProfile.Click
	If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		'Set search criteria for DataGrid 
		If Trim(SupplierName.SelectedItem.Text) <> "" Then
			' This is the same as the manufacturer handler, but it reads SupplierName.
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "CompanyName Like " & "'%" & Replace(SupplierName.SelectedItem.Text, "'", "''") & "%'")
		Else
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "1=1")
		End If

		'Set CompanyDatagridType
		Session.Remove("CompanyDatagridType")
			Session.Add("CompanyDatagridType", "Company")

		Session.Remove("HighlightedCompanyDatagridID")

		Session.Remove("CompanyPageIndex")
		Session.Remove("CompanyInitialLoad")
		Session.Add("CompanyInitialLoad", False)

		SaveDirtyData()

		Response.Redirect("Company.aspx")


ErrorHandler:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	Private Sub ViewAssignedTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewAssignedTo.Click
	If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		Dim AssignedToRs As ADODB.Recordset
		Dim bizObject As Object

		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' Here the save happens before the lookup instead of just before the redirect. Both routes
		' below redirect.
		SaveDirtyData()

		If Not IsNothing(AssignedTo.SelectedItem) Then
			' The contact is taken from the item's Value, and a blank value skips the search keys
			' and the lookup.
			If Trim(AssignedTo.SelectedItem.Value) <> "" Then
				'Set search criteria for DataGrid 
				Session.Remove("HighlightedContactDatagridID")
				Session.Remove("ContactPageIndex")
				Session.Remove("ContactDatagridType")
				Session.Add("ContactDatagridType", "Contact")
				Session.Remove("ContactSearchCriteria")
				' The criterion is an exact ContactID match, unlike the Like searches of the other
				' handlers. ContactRedirect is set to "True" for the contact pages.
				Session.Add("ContactSearchCriteria", "ContactID = " & "'" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'")
				Session.Remove("ContactRedirect")
				Session.Add("ContactRedirect", "True")

				'Set and open the AssignedToRs Recordset
				AssignedToRs = New ADODB.Recordset
				bizObject = CreateObject("EasyAccess.biz")

				' The lookup reads Contact_ID, a different column from the ContactID it filters
				' on, and stores it as the record to open.
				AssignedToRs = bizObject.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

				'******************************************
				'One found record, send to Contact profile page for selected record
				'******************************************
				If Not AssignedToRs.EOF Then
					AssignedToRs.MoveFirst()
					Session.Remove("RecordLockContactID")
					Session.Add("RecordLockContactID", AssignedToRs.Fields("Contact_ID").Value)
				End If

			'Close Recordset
			AssignedToRs.Close()
			bizObject = Nothing
			End If
		End If

		'If Contact is configured with LDAP then
        'Set LDAPContactSearchCriteria and redirect to LDAP Contact page in Read mode
        If Session("ContactViaLDAP") = "Enabled" Then

            ' The old LDAP criterion is always removed, so with no selected item the LDAP page
            ' gets no criterion at all.
            Session.Remove("LDAPContactSearchCriteria")

            If Not IsNothing(AssignedTo.SelectedItem) Then
                ' The filter escapes backslash, *, ( and ) as \5c, \2a, \28 and \29. Backslash
                ' goes first so the escapes added later are not escaped again: a(b gives a\28b.
                ' The trailing * matches account names that start with the item's Text.
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & Replace(Replace(Replace(Replace(AssignedTo.SelectedItem.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) )")
            End If
            'Send to LDAPContact profile page whether the record is found or not
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Without LDAP, the contact page opens even when the lookup found no record or none
            ' was selected.
            Response.Redirect("Contact.aspx")
        End If


ErrorHandler:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

#End Region

#Region "Functions"

	Private Sub SetFocus(ByVal ctrl As Control)

		' The control's ClientID is used because that is the id ASP.NET renders, which can differ
		' from the server-side name.
		Dim focusScript As String = "<script language='javascript'>" & _
		  "document.getElementById('" + ctrl.ClientID + "').focus();</script>"

		' The script is registered under the fixed key "FocusScript", so if SetFocus is called
		' twice in one request, only the first registration is used.
		Page.RegisterStartupScript("FocusScript", focusScript)

	End Sub
#End Region

End Class
