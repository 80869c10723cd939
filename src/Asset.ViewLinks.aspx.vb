' Handles four link buttons on the asset page that jump to the Company, Business Unit, Site and
' Organization pages, carrying the current dropdown selections with them through session state.
' Each handler checks read permission, builds a partial-match search string for the target page's
' grid and, where a value is selected, looks up the matching record ID through the EAGet call of
' an EasyAccess.biz object so the target page receives that ID in session. The handlers after the
' company one narrow the lookup with every higher-level selection (company, then business unit,
' then site), joined by and. Every handler that passes the permission check saves pending edits
' with SaveDirtyData before redirecting, and routes errors to a VBScript message box written into
' ErrorMessage.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports ADODB

Imports System
Imports System.Data.SqlClient

Imports System.Drawing
Imports System.Web.UI.WebControls.WebControl

Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class Asset
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

	''' <summary>
	''' Stores the search, grid and record keys that Company.aspx is sent with, then saves dirty
	''' data and redirects; a failed permission check ends the click before any session key changes.
	''' </summary>
	Private Sub ViewCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewCompany.Click
		' While tracing is "False", any runtime error jumps to PageError and the click ends
		' with the error shown, no save and no redirect. Otherwise errors are raised
		' normally.
		If Session("Tracing") = "False" Then
			On Error GoTo PageError
		End If

		Dim strCompany As String
		Dim objCompany As Object
		Dim rstResults As ADODB.Recordset
		Dim lngCompanyID As Long

		' The login ID has its apostrophes doubled before the permission check, the same quoting
		' used for every value placed in a criteria string here; all four handlers check Read
		' rights on Contact.
		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			' The message joins two localized strings taken from the Application table entry for
			' the session's language.
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
			  Application.Item(Session("Language")).Item(717) & " " & Application.Item(Session("Language")).Item(36) & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If


		If Not Trim(Company.SelectedItem.Text) = "" Then
			' Set the search criteria for the Company page
			Session.Remove("CompanySearchCriteria")
			' Partial match for the Company grid: a selection of O'Hara becomes CompanyName Like
			' '%O''Hara%'.
			Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Company.SelectedItem.Text, "'", "''") & "%'")

			'-------------Get record ID and Redirect to update page  ----------------

			rstResults = New ADODB.Recordset
			strCompany = Company.SelectedItem.Text

			objCompany = CreateObject("EasyAccess.biz")


			' The ID lookup uses an exact name match sorted by name, and only the first returned
			' row is read below.
			rstResults = objCompany.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(strCompany, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"))

			' When no company matches, RecordLockCompanyID and CompanyRedirect keep whatever
			' values earlier requests left in session.
			If Not rstResults.EOF Then
				rstResults.MoveFirst()
				lngCompanyID = rstResults.Fields("CompanyID").Value
				Session.Remove("RecordLockCompanyID")
				Session.Add("RecordLockCompanyID", lngCompanyID)
				Session.Remove("CompanyRedirect")
				Session.Add("CompanyRedirect", "True")
			End If

			rstResults.Close()
			objCompany = Nothing

		Else
			' Set the search criteria for the Company page
			Session.Remove("CompanySearchCriteria")
			' A blank company selection gives the always-true filter 1=1, so the search criteria
			' exclude no company.
			Session.Add("CompanySearchCriteria", "1=1")
		End If

		' These keys are set on both paths, choosing the company grid type, dropping any
		' highlighted row and page index, and setting the initial-load flag to False.
		Session.Remove("CompanyDatagridType")
		Session.Add("CompanyDatagridType", "Company")
		Session.Remove("HighlightedCompanyDatagridID")
		Session.Remove("CompanyPageIndex")
		Session.Remove("CompanyInitialLoad")
		Session.Add("CompanyInitialLoad", False)
		' Pending edits are saved before the redirect because Response.Redirect ends the request
		' and nothing after it runs.
		SaveDirtyData()
		Response.Redirect("Company.aspx")

PageError:
		' Response.Redirect ends the request by raising ThreadAbortException, which this handler
		' also catches; that case is skipped so a normal redirect shows no error. Other messages
		' have double quotes doubled and line breaks turned into spaces so they fit one VBScript
		' string literal.
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	''' <summary>
	''' Follows the ViewCompany pattern for BusinessUnit.aspx, but the record lookup is narrowed by
	''' the selected company as well as the business unit.
	''' </summary>
	Private Sub ViewBusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click
		If Session("Tracing") = "False" Then
			On Error GoTo PageError
		End If
		Dim objBusinessUnit As Object
		Dim rstResults As ADODB.Recordset
		Dim lngBusinessUnitID As Long
		Dim strCriteria As String

		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
		  Application.Item(Session("Language")).Item(717) & " " & Application.Item(Session("Language")).Item(36) & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		rstResults = New ADODB.Recordset

		' remove criteria from session variable. This makes the business units come up in the grid
		If Not BusinessUnit.SelectedItem.Text = " " Then

			' The outer test compares against a single space, not a trimmed value; only a
			' selection of exactly one space takes the else branch, which clears both the search
			' criteria and the record lock.
			Session.Remove("BusinessUnitSearchCriteria")
			Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

			' Criteria start empty and each non-blank level is appended with and, so company Acme
			' and unit North give " CompanyName = 'Acme' and BusinessUnitName = 'North'"; with
			' both blank, EAGet receives an empty criteria string.
			strCriteria = ""
			If Not Trim(Company.SelectedItem.Text) = "" Then
				strCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
			End If

			If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				End If
			End If

			objBusinessUnit = CreateObject("EasyAccess.biz")

			rstResults = objBusinessUnit.EAGet("BusinessUnit", "BusinessUnitID", strCriteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"))
			If Not rstResults.EOF Then
				rstResults.MoveFirst()
				' Only the first row's ID is kept; with no match, any earlier
				' RecordLockBusinessUnitID stays in session.
				lngBusinessUnitID = rstResults.Fields("BusinessUnitID").Value
				Session.Remove("RecordLockBusinessUnitID")
				Session.Add("RecordLockBusinessUnitID", lngBusinessUnitID)
			End If

			rstResults.Close()
			objBusinessUnit = Nothing
		Else
			Session.Remove("BusinessUnitSearchCriteria")
			Session.Remove("RecordLockBusinessUnitID")
		End If


		' Unlike ViewCompany, the grid type, highlight and page index keys are left untouched
		' here; only the initial-load flag is reset.
		Session.Remove("BusinessUnitInitialLoad")
		Session.Add("BusinessUnitInitialLoad", False)

		SaveDirtyData()
		Response.Redirect("BusinessUnit.aspx")
PageError:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	''' <summary>
	''' Applies the same pattern for Site.aspx, with the lookup narrowed by company, business unit
	''' and site.
	''' </summary>
	Private Sub ViewSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSite.Click
		If Session("Tracing") = "False" Then
			On Error GoTo PageError
		End If
		Dim objSite As Object
		Dim rstResults As ADODB.Recordset
		Dim lngSiteID As Long
		Dim strCriteria As String

		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
			  Application.Item(Session("Language")).Item(717) & " " & Application.Item(Session("Language")).Item(36) & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		rstResults = New ADODB.Recordset
		' With Acme, North and Depot selected the criteria become " CompanyName = 'Acme' and
		' BusinessUnitName = 'North' and SiteName = 'Depot'"; each blank level is simply left out.
		strCriteria = ""

		' remove criteria from session variable. This makes the sites come up in the grid
		If Not AssetSite.SelectedItem.Text = " " Then
			If Not Trim(Company.SelectedItem.Text) = "" Then
				strCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
			End If

			If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				End If
			End If

			If Not Trim(AssetSite.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = "SiteName  = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " and SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
				End If
			End If

			' Set the search criteria
			Session.Remove("SiteSearchCriteria")
			' The grid search uses only the site name as a partial match, while the ID lookup uses
			' the exact cascaded criteria built above.
			Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "%'")

			Dim strSite As String

			strSite = AssetSite.SelectedItem.Text

			objSite = CreateObject("EasyAccess.biz")
			rstResults = objSite.EAGet("Site", "SiteID", strCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"))

			If Not rstResults.EOF Then
				rstResults.MoveFirst()
				' As in the other handlers, a miss leaves the previous RecordLockSiteID in place.
				lngSiteID = rstResults.Fields("SiteID").Value
				Session.Remove("RecordLockSiteID")
				Session.Add("RecordLockSiteID", lngSiteID)
			End If

			rstResults.Close()
			objSite = Nothing
		Else
			' A single-space site selection clears both site keys, so Site.aspx receives no search
			' criteria and no record ID.
			Session.Remove("SiteSearchCriteria")
			Session.Remove("RecordLockSiteID")
		End If


		Session.Remove("SiteInitialLoad")
		Session.Add("SiteInitialLoad", False)

		SaveDirtyData()

		Response.Redirect("Site.aspx")
PageError:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

	''' <summary>
	''' Applies the same pattern for Organization.aspx, with up to four levels of criteria, the last
	''' one being the organization name.
	''' </summary>
	Private Sub ViewOrganization_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click
		If Session("Tracing") = "False" Then
			On Error GoTo PageError
		End If


		Dim objOrganization As Object

		Dim lngOrganizationID As Long
		Dim rstResults As ADODB.Recordset
		Dim strCriteria As String
		Dim strOrganizationSelected As String

		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
			  Application.Item(Session("Language")).Item(717) & " " & Application.Item(Session("Language")).Item(36) & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
			Exit Sub
		End If


		rstResults = New ADODB.Recordset

		strCriteria = ""
		' remove criteria from session variable. 
		If Not Organization.SelectedItem.Text = " " Then
			' This outer test has no else branch: when Organization is exactly one space, no
			' lookup is made and OrganizationSearchCriteria and RecordLockOrganizationID keep
			' their earlier values.
			If Not Trim(Company.SelectedItem.Text) = "" Then
				strCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
			End If

			If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
				End If
			End If

			If Not Trim(AssetSite.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = "SiteName  = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " and SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
				End If
			End If


			If Not Trim(Organization.SelectedItem.Text) = "" Then
				If Len(strCriteria) = 0 Then
					strCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
				Else
					strCriteria = strCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
				End If
			End If


			' Set the search criteria for the Organization page
			Session.Remove("OrganizationSearchCriteria")
			' The grid gets a partial match on the organization name alone, independent of the
			' company, unit and site filters.
			Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

			strOrganizationSelected = Organization.SelectedItem.Text

			objOrganization = CreateObject("EasyAccess.biz")

			rstResults = objOrganization.EAGet("Organization", "OrganizationID", strCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"))
			If Not rstResults.EOF Then
				rstResults.MoveFirst()
				' The first row of the exact cascaded match supplies the ID; a miss keeps the
				' previous RecordLockOrganizationID.
				lngOrganizationID = rstResults.Fields("OrganizationID").Value
				Session.Remove("RecordLockOrganizationID")
				Session.Add("RecordLockOrganizationID", lngOrganizationID)
			End If

			rstResults.Close()
			objOrganization = Nothing
		End If

		' The initial-load flag is reset on every path that passes the permission check, before
		' saving and redirecting.
		Session.Remove("OrganizationInitialLoad")
		Session.Add("OrganizationInitialLoad", False)
		SaveDirtyData()
		Response.Redirect("Organization.aspx")
PageError:
		' Same error display as the other handlers, skipping the abort raised by the redirect.
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
		Exit Sub

	End Sub

End Class
