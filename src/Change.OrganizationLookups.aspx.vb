' Code-behind handlers for the Change page that keep its cascading organization lists in step and
' jump to the company and business unit pages. Organization_SelectedIndexChanged refills the
' Department list from the Company, Business Unit, Site and Organization selections.
' Department_SelectedIndexChanged uses all five selections to refill the ContactID list.
' ViewCompany_Click and ViewBU_Click look up the selected record's ID and store it and search
' criteria in Session, then redirect. Every handler reads data through the EAGet call on an object
' created from "EasyAccess.biz", and sends any runtime error to its GeneralError label.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports ADODB
Imports CrystalDecisions.Web
Imports ReportClass = CrystalDecisions.CrystalReports.Engine.ReportClass
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI
Imports System.Runtime.InteropServices


Partial Public Class Change
	Inherits System.Web.UI.Page

	'*********************************************
	'Procedure:   Organization_SelectedIndexChanged
	'Description: Filter the searched items when you 
	'             choose another Organization
	'*********************************************
	Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
		' Any runtime error below jumps to GeneralError, which traces the message and passes it to
		' HandleError; the handler does not return a value to the caller.
		On Error GoTo GeneralError

		' Trace output is written unless Session("Tracing") holds the text "False"; this pattern
		' repeats at the start, end and error exit of every handler.
		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "Start of Change_Organization_SelectedIndexChanged")
		End If

		' A missing LoggedIn value is treated as an expired session, and the user is sent back to
		' the login page.
		if session("LoggedIn") is Nothing then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		end if

		Dim rstADO As Recordset = New Recordset
		Dim uCntr As Object
		Dim obj As Object
		Dim sFilter As Object

		uCntr = 0

		' Each blank selection becomes a test that its ID is 0 or null, and each filled one
		' becomes an exact name match with single quotes doubled. For example, Company "A'B", a
		' blank Business Unit and Site "X" give " CompanyName = 'A''B' and (BusinessUnitID = 0 or
		' BusinessUnitID is Null)  and SiteName = 'X'".
		If Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") = "" Then
			sFilter = " (CompanyID = 0 or CompanyID is Null) "
		Else
			sFilter = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
		End If

		If Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") = "" Then
			sFilter = sFilter & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
		Else
			sFilter = sFilter & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
		End If

		If Replace(Trim(SiteDropDown.SelectedItem.Text), "'", "''") = "" Then
			sFilter = sFilter & " and (SiteID = 0 or SiteID is Null) "
		Else
			sFilter = sFilter & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
		End If

		' Unlike the three lists above, a blank Organization adds no condition, so departments
		' from every organization under the chosen company, business unit and site are returned.
		If Replace(Trim(Organization.SelectedItem.Text), "'", "''") = "" Then
		Else
			sFilter = sFilter & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
		End If


		' The list is rebuilt with a blank placeholder at index 0 with value 0, so the first
		' department added lands at index 1, matching uCntr after its first increment.
		Department.Items.Clear()
		Department.Items.Add(" ")
		Department.Items(0).Text = " "
		Department.Items(0).Value = 0
		uCntr = 0

		obj = CreateObject("EasyAccess.biz")

		' Departments come back sorted by name, carrying both the ID and the name so each list
		' item can show the name and post back the ID.
		rstADO = obj.EAGet("Department", "DepartmentID, DepartmentName", sFilter, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		obj = Nothing

		If rstADO.EOF Then
		Else
			rstADO.MoveFirst()
			While Not rstADO.EOF
				' Rows with a null name are skipped without advancing uCntr, which keeps uCntr
				' equal to the index of the item just added.
				If IsDBNull(rstADO.Fields("DepartmentName").Value) Then
				Else
					uCntr = uCntr + 1
					Department.Items.Add(rstADO.Fields("DepartmentName").Value)
					Department.Items(uCntr).Text = rstADO.Fields("DepartmentName").Value
					Department.Items(uCntr).Value = rstADO.Fields("DepartmentID").Value
				End If
				rstADO.MoveNext()
			End While
		End If

		rstADO.Close()

		'*************************************************************************************
		SetFocus(Department)
		'*************************************************************************************

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "End of Change_Organization_SelectedIndexChanged")
		End If

		Exit Sub

GeneralError:

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & Replace(Err.Description, "'", "''"))
		End If

		' The error description has its quotes doubled before it is passed on, along with the
		' configured application name and the request path.
		HandleError(Err.GetException(), Err.Number, Replace(Err.Description, "'", "''"), System.Configuration.ConfigurationManager.AppSettings("ApplicationName"), Request.ServerVariables("PATH_INFO"))
	End Sub
	'******************************************************************************************

	'*********************************************
	'Procedure:   Department_SelectedIndexChanged
	'Description: Filter the searched items when 
	'             you choose another department
	'*********************************************
	Private Sub Department_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
		On Error GoTo GeneralError

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "Start of Change_Department_SelectedIndexChanged")
		End If

		if session("LoggedIn") is Nothing then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		end if

		Dim rstADO As Recordset = New Recordset
		Dim uCntr As Object
		Dim obj As Object
		Dim sBU As String
		Dim sCompany As String
		Dim sSite As String
		Dim sOrganization As String
		Dim sDepartment As String

		uCntr = 0
		sBU = BusinessUnit.SelectedItem.Text
		sCompany = CompanyDropDownList.SelectedItem.Text
		sSite = SiteDropDown.SelectedItem.Text
		sOrganization = Organization.SelectedItem.Text
		sDepartment = Department.SelectedItem.Text


		' The contact list always keeps a blank first item, even when no lookup runs.
		ContactID.Items.Clear()
		ContactID.Items.Add(" ")
		ContactID.Items(0).Text = " "

		' With no department chosen the contact list is left holding only the blank item.
		If IsNothing(Department.SelectedItem) = True Or Trim(sDepartment) = "" Then
			'do nothing
		Else
			uCntr = 0

			obj = CreateObject("EasyAccess.biz")

			' Company must match exactly, while Business Unit, Site, Organization and Department
			' each match either the selected name or a null column. For example, a contact with a
			' null DepartmentName still appears for any selected department within its company,
			' business unit, site and organization.
			rstADO = obj.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Trim(sCompany), "'", "''") & _
				"' and (BusinessUnitName = '" & Replace(sBU, "'", "''") & "' OR BusinessUnitName IS NULL )and (SiteName = '" & Replace(sSite, "'", "''") & "'OR SiteName IS NULL) " & _
				"and (OrganizationName = '" & Replace(sOrganization, "'", "''") & "' OR OrganizationName IS NULL) and (DepartmentName = '" & Replace(sDepartment, "'", "''") & "' OR DepartmentName IS NULL)", _
				9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			obj = Nothing

			If rstADO.EOF Then
			Else
				rstADO.MoveFirst()
				While Not rstADO.EOF
					If IsDBNull(rstADO.Fields("ContactID").Value) Then
					Else
						uCntr = uCntr + 1
						' Each contact item gets its ID as its text, and no separate value is set.
						ContactID.Items.Add(rstADO.Fields("ContactID").Value)
						ContactID.Items(uCntr).Text = rstADO.Fields("ContactID").Value
					End If
					rstADO.MoveNext()
				End While
			End If

			rstADO.Close()
		End If

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "End of Change_Department_SelectedIndexChanged")
		End If

		Exit Sub

GeneralError:

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & Replace(Err.Description, "'", "''"))
		End If

		HandleError(Err.GetException(), Err.Number, Replace(Err.Description, "'", "''"), System.Configuration.ConfigurationManager.AppSettings("ApplicationName"), Request.ServerVariables("PATH_INFO"))
	End Sub
	'******************************************************************************************

	'*********************************************
	'Procedure:   ViewCompany_Click
	'*********************************************
	Private Sub ViewCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewCompany.Click
		On Error GoTo GeneralError

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "Start of Change_ViewCompany_Click")
		End If

		Dim rstADO As Recordset
		Dim sCompany As String
		Dim iCompanyID As Long
		Dim oBiz As Object

		'Check if the user has read permission
		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			' The message text is looked up in Application state under the session language
			' followed by the English sentence. It is written into the ErrorMessage control as a
			' client-side VBScript MsgBox, and the handler stops without redirecting.
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' A chosen company stores a substring search, so "Acme" becomes "CompanyName Like
		' '%Acme%'". With no company chosen, "1=1" is stored, which matches every row.
		If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")

			rstADO = New Recordset

			sCompany = CompanyDropDownList.SelectedItem.Text

			oBiz = CreateObject("EasyAccess.biz")

			rstADO = oBiz.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(sCompany, "'", "''") & "'", _
				9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			oBiz = Nothing


			If rstADO.EOF Then
			Else
				rstADO.MoveFirst()
				' Only the first matching row's CompanyID is kept, for the case where several
				' companies share the name.
				iCompanyID = rstADO.Fields("CompanyID").Value

				Session.Remove("RecordLockCompanyID")
				Session.Add("RecordLockCompanyID", iCompanyID)

				Session.Remove("CompanyRedirect")
				Session.Add("CompanyRedirect", "True")
			End If

			rstADO.Close()
		Else
			Session.Remove("CompanySearchCriteria")
			Session.Add("CompanySearchCriteria", "1=1")
		End If

		' These session keys are reset before the redirect so the target page can pick up the grid
		' type, start without a highlighted row or saved page index, and see the load flag set to
		' False.
		Session.Remove("CompanyDatagridType")
		Session.Add("CompanyDatagridType", "Company")

		Session.Remove("HighlightedCompanyDatagridID")
		Session.Remove("CompanyPageIndex")

		Session.Remove("CompanyInitialLoad")
		Session.Add("CompanyInitialLoad", False)

		' Response.Redirect ends the current response, so unsaved page data has to be handled
		' before it.
		SaveDirtyData()

		'*****************************************************
		Response.Redirect("Company.aspx")
		'*****************************************************

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "End of Change_ViewCompany_Click")
		End If

		Exit Sub

GeneralError:

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & Replace(Err.Description, "'", "''"))
		End If

		HandleError(Err.GetException(), Err.Number, Replace(Err.Description, "'", "''"), System.Configuration.ConfigurationManager.AppSettings("ApplicationName"), Request.ServerVariables("PATH_INFO"))
	End Sub
	'******************************************************************************************

	'*********************************************
	'Procedure:   ViewBU_Click
	'*********************************************
	Private Sub ViewBU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBU.Click
		On Error GoTo GeneralError

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "Start of Change_ViewBU_Click")
		End If

		Dim iBusinessUnitID As Long
		Dim sCriteria As String

		Dim oBiz As Object
		Dim rstADO As Recordset

		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' The lookup is skipped only when the selected text is exactly one space, the same text
		' these handlers give their placeholder items.
		If BusinessUnit.SelectedItem.Text <> " " Then
			Session.Remove("BusinessUnitSearchCriteria")
			' The business unit name is stored as a substring pattern, in the same form as the
			' company criteria in ViewCompany_Click.
			Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

			rstADO = New Recordset

			If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then

				sCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
			End If

			If Trim(BusinessUnit.SelectedItem.Text) <> "" Then

				' sCriteria starts as Nothing, and Len treats that as 0, so the business unit test
				' comes first when no company is chosen. For example, an empty Company and BU
				' "North" give " BusinessUnitName = 'North'".
				If Len(sCriteria) = 0 Then
					sCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				Else
					sCriteria = sCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				End If
			End If

			oBiz = CreateObject("EasyAccess.biz")

			rstADO = oBiz.EAGet("BusinessUnit", "BusinessUnitID", sCriteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			oBiz = Nothing

			If rstADO.EOF Then
			Else
				rstADO.MoveFirst()
				' When several business units match, the first row in name order supplies the
				' record lock ID. When none match, any earlier RecordLockBusinessUnitID value
				' stays in Session.
				iBusinessUnitID = rstADO.Fields("BusinessUnitID").Value

				Session.Remove("RecordLockBusinessUnitID")
				Session.Add("RecordLockBusinessUnitID", iBusinessUnitID)
			End If

			rstADO.Close()
		End If

		' The initial-load flag is stored as False before the data save and redirect, following
		' the same order used in ViewCompany_Click.
		Session.Remove("BusinessUnitInitialLoad")
		Session.Add("BusinessUnitInitialLoad", False)

		SaveDirtyData()

		'**********************************************
		Response.Redirect("BusinessUnit.aspx")
		'**********************************************

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & "End of Change_ViewBU_Click")
		End If

		Exit Sub

GeneralError:

		If Session("Tracing") = "False" Then
		Else
			System.Web.HttpContext.Current.Trace.Write("Tracing Information", vbCrLf & Replace(Err.Description, "'", "''"))
		End If

		HandleError(Err.GetException(), Err.Number, Replace(Err.Description, "'", "''"), System.Configuration.ConfigurationManager.AppSettings("ApplicationName"), Request.ServerVariables("PATH_INFO"))
	End Sub
	'******************************************************************************************


End Class
