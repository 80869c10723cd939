' Rebuilds the lookup drop-downs that depend on the chosen company whenever the Company list
' changes. A blank company reloads BusinessUnit, ComponentSite, Organization and Department with
' only the rows whose parent IDs are zero or null. A named company loads that company's business
' units and sites, then resets Organization and Department to one blank entry. Then, whenever any
' company item is selected, Tier1 is refilled with products and AssignedTo with the company's
' contacts, each keeping its previous selection text as its first item. Every lookup creates a
' fresh late-bound business object, reads the recordset to EOF, closes it and releases the object.
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class c
	Inherits System.Web.UI.Page

	Private Sub Company_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
		Dim PrevTier1 As String
		Dim PrevAssignedTo As String
		' Only when Tracing is exactly "False" does an error jump to ErrorHandler, which is the
		' end of the sub, so the handler stops with no message; otherwise errors surface.
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If
		' With no login in the session the user is sent to the login page, flagged as a timeout,
		' before any list is touched.
		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
			Exit Sub
		End If
		Dim i As Integer
		Dim EAObj As Object
		Dim Results As New Recordset
		Dim CurrValue As String

		CurrValue = ""

		' The blank-company branch. With no selected item at all, neither list branch runs, and
		' only Tier1 is cleared and refilled further down.
		If Not IsNothing(company.SelectedItem) AndAlso Trim(company.SelectedItem.Text) = "" Then
			BusinessUnit.Items.Clear()
			' Item 0 is a blank entry with value 0, so the loop's items start at index 1, and i
			' always holds the index of the item just added.
			BusinessUnit.Items.Add(" ")
			BusinessUnit.Items(0).Text = " "
			BusinessUnit.Items(0).Value = 0
			i = 0
			EAObj = CreateObject("EasyAccess.biz")
			Results = EAObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
				Do While Not Results.EOF
					If Not IsDBNull(Results.Fields("BusinessUnitName").Value) Then
						' i grows only for rows whose name is not NULL, so it stays equal to the
						' new item's index: rows A, NULL, B give item 1 = A and item 2 = B.
						i += 1
						BusinessUnit.Items.Add(Results.Fields("BusinessUnitName").Value)
						BusinessUnit.Items(i).Text = Results.Fields("BusinessUnitName").Value
						BusinessUnit.Items(i).Value = Results.Fields("BusinessUnitID").Value
					End If
					Results.MoveNext()
				Loop
			End If
			Results.Close()
			EAObj = Nothing
			ComponentSite.Items.Clear()
			ComponentSite.Items.Add(" ")
			ComponentSite.Items(0).Text = " "
			ComponentSite.Items(0).Value = 0
			i = 0
			EAObj = CreateObject("EasyAccess.biz")
			' Only sites tied to neither a business unit nor a company are listed while no company
			' is chosen.
			Results = EAObj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
				Do While Not Results.EOF
					If Not IsDBNull(Results.Fields("SiteName").Value) Then
						i += 1
						ComponentSite.Items.Add(Results.Fields("SiteName").Value)
						ComponentSite.Items(i).Text = Results.Fields("SiteName").Value
						ComponentSite.Items(i).Value = Results.Fields("SiteID").Value
					End If
					Results.MoveNext()
				Loop
			End If
			Results.Close()
			EAObj = Nothing
			If ComponentSite.Items.Count < 1 Then
				ComponentSite.Items.Add(New ListItem(" ", 0))
			End If
			Organization.Items.Clear()
			Organization.Items.Add(" ")
			Organization.Items(0).Text = " "
			Organization.Items(0).Value = 0
			i = 0
			EAObj = CreateObject("EasyAccess.biz")
			' Organizations must have no site, no business unit and no company.
			Results = EAObj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
				Do While Not Results.EOF
					If Not IsDBNull(Results.Fields("OrganizationName").Value) Then
						i += 1
						Organization.Items.Add(Results.Fields("OrganizationName").Value)
						Organization.Items(i).Text = Results.Fields("OrganizationName").Value
						Organization.Items(i).Value = Results.Fields("OrganizationID").Value
					End If
					Results.MoveNext()
				Loop
			End If
			Results.Close()
			EAObj = Nothing
			If Organization.Items.Count < 1 Then
				Organization.Items.Add(New ListItem(" ", 0))
			End If
			Department.Items.Clear()
			Department.Items.Add(" ")
			Department.Items(0).Text = " "
			Department.Items(0).Value = 0
			i = 0
			EAObj = CreateObject("EasyAccess.biz")
			' Departments must be free of all four parents: company, business unit, site and
			' organization.
			Results = EAObj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
				Do While Not Results.EOF
					If Not IsDBNull(Results.Fields("DepartmentName").Value) Then
						i += 1
						Department.Items.Add(Results.Fields("DepartmentName").Value)
						Department.Items(i).Text = Results.Fields("DepartmentName").Value
						Department.Items(i).Value = Results.Fields("DepartmentID").Value
					End If
					Results.MoveNext()
				Loop
			End If
			Results.Close()
			EAObj = Nothing
			If Department.Items.Count < 1 Then
				Department.Items.Add(New ListItem(" ", 0))
			End If
		End If

		' The named-company branch also needs a non-empty Value. The business units are filtered
		' by the company's display text with quotes doubled, not by its ID.
		If Not IsNothing(company.SelectedItem) AndAlso Trim(company.SelectedItem.Text) <> "" AndAlso company.SelectedItem.Value <> "" Then
			BusinessUnit.Items.Clear()
			BusinessUnit.Items.Add(" ")
			BusinessUnit.Items(0).Text = " "
			BusinessUnit.Items(0).Value = 0
			i = 0
			EAObj = CreateObject("EasyAccess.biz")
			Results = EAObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyName = '" & Replace(Trim(company.SelectedItem.Text), "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If Not Results.EOF Then
				Results.MoveFirst()
				Do While Not Results.EOF
					If Not IsDBNull(Results.Fields("BusinessUnitName").Value) Then
						i += 1
						BusinessUnit.Items.Add(Results.Fields("BusinessUnitName").Value)
						BusinessUnit.Items(i).Text = Results.Fields("BusinessUnitName").Value
						BusinessUnit.Items(i).Value = Results.Fields("BusinessUnitID").Value
					End If
					Results.MoveNext()
				Loop
			End If
			Results.Close()
			EAObj = Nothing
			' Populate Component based on company selected
			ComponentSite.Items.Clear()
			' This list starts with an empty-string item rather than " " with value 0. Rows
			' missing either the site name or its ID are skipped.
			ComponentSite.Items.Add(New ListItem("", ""))
			If IsNothing(company.SelectedItem) = False AndAlso Trim(company.SelectedItem.Text) <> "" Then
				EAObj = CreateObject("EasyAccess.biz")
				' Only the company's sites that are not under a business unit are offered here.
				Results = EAObj.EAGet("Site", "SiteID, SiteName", "(CompanyName = '" & Replace(Trim(company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionId)
				If Not Results.EOF Then
					Do While Not Results.EOF
						If Not IsDBNull(Results.Fields("SiteName").Value) And Not IsDBNull(Results.Fields("SiteID").Value) Then
							ComponentSite.Items.Add(New ListItem(Results.Fields("SiteName").Value, Results.Fields("SiteID").Value))
						End If
						Results.MoveNext()
					Loop
				End If
				Results.Close()
				EAObj = Nothing
			End If

			' Organization and Department drop back to one blank item with value 0, so no entries
			' from the previous company remain.
			Organization.Items.Clear()
			Organization.Items.Add(" ")
			Organization.Items(0).Text = " "
			Organization.Items(0).Value = 0
			Department.Items.Clear()
			Department.Items.Add(" ")
			Department.Items(0).Text = " "
			Department.Items(0).Value = 0
		End If
		' The current product text is saved before Clear and put back as the first item, followed
		' by a blank, so the user's choice survives the reload.
		If Not IsNothing(Tier1.SelectedItem) Then
			PrevTier1 = Tier1.SelectedItem.Text
		End If
		Tier1.Items.Clear()
		Tier1.Items.Add(PrevTier1)
		Tier1.Items.Add(" ")
		CurrValue = ""
		If Not IsNothing(company.SelectedItem) Then
			EAObj = CreateObject("EasyAccess.biz")
			' The products offered are those for the Asset module or no module, whose company is
			' the chosen one, unset, or the name of any group the logged-in agent belongs to. The
			' "Group by Product" placed inside the filter returns each product once.
			Results = EAObj.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(company.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
			End If
			Do While Not Results.EOF
				If Not IsDBNull(Results.Fields("Product").Value) Then
					' Because the rows are sorted by Product, equal values are adjacent, and
					' comparing against CurrValue adds each one once: A, A, B gives A, B.
					If CurrValue <> Results.Fields("Product").Value Then
						Tier1.Items.Add(Results.Fields("Product").Value)
					End If
					CurrValue = Results.Fields("Product").Value
				End If
				Results.MoveNext()
			Loop
			Results.Close()
			EAObj = Nothing
		End If

		If Not IsNothing(company.SelectedItem) Then
			' A blank current assignee is not carried over, so the first item is then empty.
			If Not IsNothing(AssignedTo.SelectedItem) AndAlso Trim(AssignedTo.SelectedItem.Text) <> "" Then
				PrevAssignedTo = AssignedTo.SelectedItem.Text
			End If
			AssignedTo.Items.Clear()
			AssignedTo.Items.Add(PrevAssignedTo)
			AssignedTo.Items.Add(" ")
			CurrValue = ""
			EAObj = CreateObject("EasyAccess.biz")
			' The company's contacts are matched by company name. Each ContactID becomes both the
			' text and the value of its item.
			Results = EAObj.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not Results.EOF Then
				Results.MoveFirst()
			End If
			Do While Not Results.EOF
				If Not IsDBNull(Results.Fields("ContactID").Value) Then
					If CurrValue <> Results.Fields("ContactID").Value Then
						AssignedTo.Items.Add(Results.Fields("ContactID").Value)
					End If
					CurrValue = Results.Fields("ContactID").Value
				End If
				Results.MoveNext()
			Loop
			Results.Close()
			EAObj = Nothing
		End If

		' SetFocus registers a startup script, so the focus moves to BusinessUnit once the page is
		' rendered again.
		SetFocus(BusinessUnit)
' Both the error jump and normal completion reach this label, and nothing follows it.
ErrorHandler:
	End Sub

End Class
