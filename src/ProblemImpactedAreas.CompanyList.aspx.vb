Imports ADODB
Imports Utilities
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Class ProblemImpactedAreas
	Inherits System.Web.UI.Page

#Region "Window Events"
	Private Sub Company_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Company.SelectedIndexChanged
		' Fill the other drop downs based on what company selected

		Dim strWhere As String

		' When Tracing is "False", any error jumps to ProcError at the end, so the lists after the
		' failing step keep their old or partial items. Otherwise errors are raised to the caller.
		If Session("Tracing") = "False" Then On Error GoTo ProcError
		' Test to see if Session Variable exists for login
		If Session("LoggedIn") Is Nothing Then
			' Return to Login page if not found
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		Dim I, bizObject
		Dim rs As New ADODB.Recordset
		I = 0
		Dim FieldDelimiter As String = "" ' int fields do not have delimiter, text fields use single parenthesis, dates use pound (#)

		If Not IsNothing(Company.SelectedItem) Then
			' Pick the correct where clause based on selected value
			If Trim(Company.SelectedItem.Text) = "" Then
				' A blank company matches only rows with no company, stored as either 0 or Null.
				strWhere = "(CompanyID = 0 or CompanyID is Null) "
			Else
				' Single quotes are doubled so a name with an apostrophe stays inside the SQL
				' literal. For example, O'Neil becomes 'O''Neil'.
				strWhere = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
			End If
		End If

		BusinessUnit.Items.Clear()
		BusinessUnit.Items.Add(" ")
		BusinessUnit.Items(0).Text = " "
		' The blank entry at index 0 has value 0, so choosing nothing saves ID 0. That matches the
		' "0 or Null" meaning of no parent.
		BusinessUnit.Items(0).Value = 0
		I = 0
		' Add a new instance of the EasyAccess biz object
		bizObject = CreateObject("EasyAccess.biz")
		'******************************************************************************************
		' Note:  each call to the EasyAccess object should have new attributes for the call 
		'				specific to the table or view being accessed.
		'******************************************************************************************
		rs = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", strWhere, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Note: EAGet is a function

		If Not rs.EOF Then
			rs.MoveFirst()
			Do Until rs.EOF
				' This is here because of a bug (feature?) in the VB Interop ADO recordset
				If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
					' Increment the index
					I = I + 1
					' The Value comes from the same row as the Text, so each displayed name
					' carries its own ID.
					BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
					BusinessUnit.Items(I).Text = rs.Fields("BusinessUnitName").Value
					BusinessUnit.Items(I).Value = rs.Fields("BusinessUnitID").Value
				End If
				rs.MoveNext()
			Loop
		End If
		' The recordset is closed before rs is reused for the next table's query.
		rs.Close()
		' A new EasyAccess.biz object is created for each table, and this reference is dropped
		' after each use.
		bizObject = Nothing ' Release this reference


		If Not IsNothing(Company.SelectedItem) Then
			' And a tack-on to the where clause for sites, orgs, etc. if company doesn't exist
			If Trim(Company.SelectedItem.Text) = "" Then
				' strWhere keeps growing from here on, so with a blank company each later list
				' also needs every earlier parent ID to be 0 or Null. The department query ends up
				' checking CompanyID, BusinessUnitID, SiteID and OrganizationID. Keep these
				' additions in this order.
				strWhere &= " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
			End If
		End If

		ImpactedAreaSite.Items.Clear()
		ImpactedAreaSite.Items.Add(" ")
		ImpactedAreaSite.Items(0).Text = " "
		ImpactedAreaSite.Items(0).Value = 0
		I = 0
		' Add a new instance of the EasyAccess biz object
		bizObject = CreateObject("EasyAccess.biz")
		'******************************************************************************************
		' Note:  each call to the EasyAccess object should have new attributes for the call 
		'				specific to the table or view being accessed.
		'******************************************************************************************
		rs = bizObject.EAGet("Site", "SiteID, SiteName", strWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Note: EAGet is a function

		If Not rs.EOF Then
			rs.MoveFirst()
			Do Until rs.EOF
				' This is here because of a bug (feature?) in the VB Interop ADO recordset
				If Not IsDBNull(rs.Fields("SiteName").Value) Then
					' Increment the index
					I = I + 1
					ImpactedAreaSite.Items.Add(rs.Fields("SiteName").Value)
					ImpactedAreaSite.Items(I).Text = rs.Fields("SiteName").Value
					ImpactedAreaSite.Items(I).Value = rs.Fields("SiteID").Value
				End If
				rs.MoveNext()
			Loop
		End If
		rs.Close()
		bizObject = Nothing ' Release this reference

		' Avoids databinding an impacted area that doesn't exist
		If ImpactedAreaSite.Items.Count < 1 Then
			ImpactedAreaSite.Items.Add(New ListItem(" ", 0))
		End If

		If Not IsNothing(Company.SelectedItem) Then
			' And a tack-on to the where clause for organizations if company doesn't exist
			If Trim(Company.SelectedItem.Text) = "" Then
				' From here, organizations also need SiteID to be 0 or Null when the company is
				' blank.
				strWhere &= " and (SiteID = 0 or SiteID is Null) "
			End If
		End If

		Organization.Items.Clear()
		Organization.Items.Add(" ")
		Organization.Items(0).Text = " "
		Organization.Items(0).Value = 0
		I = 0
		' Add a new instance of the EasyAccess biz object
		bizObject = CreateObject("EasyAccess.biz")
		'******************************************************************************************
		' Note:  each call to the EasyAccess object should have new attributes for the call 
		'				specific to the table or view being accessed.
		'******************************************************************************************
		rs = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", strWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Note: EAGet is a function

		If Not rs.EOF Then
			rs.MoveFirst()
			Do Until rs.EOF
				' This is here because of a bug (feature?) in the VB Interop ADO recordset
				If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
					' Increment the index
					I = I + 1
					Organization.Items.Add(rs.Fields("OrganizationName").Value)
					Organization.Items(I).Text = rs.Fields("OrganizationName").Value
					Organization.Items(I).Value = rs.Fields("OrganizationID").Value
				End If
				rs.MoveNext()
			Loop
		End If
		rs.Close()
		bizObject = Nothing ' Release this reference

		' Avoids databinding an impacted area that doesn't exist
		If Organization.Items.Count < 1 Then
			Organization.Items.Add(New ListItem(" ", 0))
		End If

		If Not IsNothing(Company.SelectedItem) Then
			' And a tack-on to the where clause for departments if company doesn't exist
			If Trim(Company.SelectedItem.Text) = "" Then
				' From here, departments also need OrganizationID to be 0 or Null when the company
				' is blank.
				strWhere &= " and (OrganizationID = 0 or OrganizationID is Null) "
			End If
		End If

		Department.Items.Clear()
		Department.Items.Add(" ")
		Department.Items(0).Text = " "
		Department.Items(0).Value = 0
		I = 0
		' Add a new instance of the EasyAccess biz object
		bizObject = CreateObject("EasyAccess.biz")
		'******************************************************************************************
		' Note:  each call to the EasyAccess object should have new attributes for the call 
		'				specific to the table or view being accessed.
		'******************************************************************************************
		rs = bizObject.EAGet("Department", "DepartmentID, DepartmentName", strWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Note: EAGet is a function

		If Not rs.EOF Then
			rs.MoveFirst()
			Do Until rs.EOF
				' This is here because of a bug (feature?) in the VB Interop ADO recordset
				If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
					' Increment the index
					I = I + 1
					Department.Items.Add(rs.Fields("DepartmentName").Value)
					Department.Items(I).Text = rs.Fields("DepartmentName").Value
					Department.Items(I).Value = rs.Fields("DepartmentID").Value
				End If
				rs.MoveNext()
			Loop
		End If
		rs.Close()
		bizObject = Nothing ' Release this reference
ProcError:

	End Sub


#End Region

End Class
