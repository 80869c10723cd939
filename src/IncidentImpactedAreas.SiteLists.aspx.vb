' Rebuilds the cascading Organization and Department dropdowns of the incident impacted-areas
' page, and handles its navigation links. Choosing a site rebuilds both lists, and choosing an
' organization rebuilds only Department. Each rebuild builds a filter from the current selections,
' asks a late-bound "BizClass.NET" object for matching rows, and appends them after a blank first
' entry. Most navigation handlers call SaveDirtyData, set session flags, then redirect. Errors are
' trapped only when Session("Tracing") is "False"; otherwise they propagate to the caller.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.Image
Imports System.Web.UI.HtmlControls

Partial Public Class IncidentImpactedAreas
	Inherits System.Web.UI.Page


	Private Sub ImpactedAreaSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreaSite.SelectedIndexChanged
		' With tracing off, any runtime error jumps to ErrorHandler, which simply ends the sub, so
		' a list can be left half-filled. With tracing on, the error surfaces instead.
		If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 

		Dim lookupRows As DataSet
		Dim DRow As DataRow
		Dim i As Object
		Dim iBizObject As Object
		Dim whereClause As String

        'Format the WHERE clause
        If Trim(Company.SelectedItem.Text) = "" Then 
            ' A blank company selects rows that have no company, meaning an ID of 0 or a null.
            whereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            ' Single quotes are doubled so a name such as O'Neil becomes 'O''Neil' and stays one
            ' SQL literal.
            whereClause = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            whereClause = whereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            whereClause = whereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If


        ' Unlike the Organization handler, a blank site adds no site condition here, so every site
        ' under the chosen company and business unit matches.
        If Trim(ImpactedAreaSite.SelectedItem.Text) = "" Then Else whereClause = whereClause & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
        ' The list is reset with a blank item at index 0 (value 0). Each row appended below then
        ' lands at the next index, which the counter i tracks.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0


        ' i rises only for rows that are kept. Rows with a null name are skipped, so i always
        ' equals the index of the last item added.
        i = 0
        iBizObject = CreateObject("BizClass.NET")
        ' Returns rows matching whereClause, sorted by name, with the caller's login
        ' type, login ID and session ID passed along.
        lookupRows = iBizObject.EAGet("Organization", _
                              "OrganizationID, OrganizationName", _
                              whereClause, 9999, "OrganizationName Asc", _
                              Session("LoginType"), Session("LoginID"), _
                              Session.SessionID)
        ' For example, rows (5,"Ops"), (null name) and (7,"IT") yield the items " ", "Ops"=5 and
        ' "IT"=7, and i ends at 2.
        For Each DRow In lookupRows.Tables(0).Rows
            If IsDBNull(DRow.Item("OrganizationName")) Then
            Else
                i = i + 1
                Organization.Items.Add(DRow.Item("OrganizationName").ToString)
                Organization.Items(i).Text = DRow.Item("OrganizationName").ToString
                Organization.Items(i).Value = DRow.Item("OrganizationID").ToString
            End If
        Next
        ' The helper reference is released so the next lookup creates a fresh object.
        lookupRows.Dispose()
        iBizObject = Nothing

        ' Departments are rebuilt with the same filter, which has no organization condition, so
        ' every department for the company, unit and site is listed. This placeholder's value is
        ' an empty string, not 0.
        Department.Items.Clear()
        Department.Items.Add(New ListItem("", ""))
        i = 0
        iBizObject = CreateObject("BizClass.NET")
        lookupRows = iBizObject.EAGet("Department", _
                              "DepartmentID, DepartmentName", _
                              whereClause, 9999, "DepartmentName Asc", _
                              Session("LoginType"), Session("LoginID"), _
                              Session.SessionID)
        For Each DRow In lookupRows.Tables(0).Rows
            If IsDBNull(DRow.Item("DepartmentName")) Then
            Else
                i = i + 1
                Department.Items.Add(DRow.Item("DepartmentName").ToString)
                Department.Items(i).Text = DRow.Item("DepartmentName").ToString
                Department.Items(i).Value = DRow.Item("DepartmentID").ToString
            End If
        Next
        lookupRows.Dispose()
        iBizObject = Nothing

        Exit Sub

ErrorHandler: 
	End Sub 

	Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
		If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 
		Dim departments As DataSet
		Dim DRow As DataRow
		Dim i As Object
		Dim iBizObject As Object
		Dim whereClause As Object


        ' The session check runs before any control is read; a lost login is sent to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'Format the WHERE clause
        If Trim(Company.SelectedItem.Text) = "" Then
            whereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            whereClause = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            whereClause = whereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            whereClause = whereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

		' Here a blank site restricts the result to rows without a site, rather than leaving the
		' site unfiltered.
		If Trim(ImpactedAreaSite.SelectedItem.Text) = "" Then
			whereClause = whereClause & " and (SiteID = 0 or SiteID is Null) "
		Else
			whereClause = whereClause & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
		End If

        ' The organization condition is appended only when an organization is actually chosen.
        If Trim(Organization.SelectedItem.Text) = "" Then Else whereClause = whereClause & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0


        i = 0
        iBizObject = CreateObject("BizClass.NET")
        ' This uses the same lookup call as the site handler, but with the organization added to
        ' the filter.
        departments = iBizObject.EAGet("Department", _
                              "DepartmentID, DepartmentName", _
                              whereClause, 9999, "DepartmentName Asc", _
                              Session("LoginType"), Session("LoginID"), _
                              Session.SessionID)
        ' The same skip-null, advance-index pattern keeps Text and Value aligned with the item
        ' just added.
        For Each DRow In departments.Tables(0).Rows
            If IsDBNull(DRow.Item("DepartmentName")) Then
            Else
                i = i + 1
                Department.Items.Add(DRow.Item("DepartmentName").ToString)
                Department.Items(i).Text = DRow.Item("DepartmentName").ToString
                Department.Items(i).Value = DRow.Item("DepartmentID").ToString
            End If
        Next
        departments.Dispose()
        iBizObject = Nothing

		Exit Sub

ErrorHandler: 
	End Sub 

    ''' <summary>
    ''' This handler has no Handles clause and behaves the same as MyProblemsRequests_Click.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Pending edits are saved before leaving, because the redirect ends this page's
        ' processing.
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        ' The flag is removed before it is added, so an existing key cannot cause a duplicate or
        ' stale value.
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("IncidentSearch.aspx")
' The label directly follows the redirect, so normal flow and error flow end the same way.
ErrorHandler:
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("IncidentResolution.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Session.Remove("JustLoggedIn")
        ' JustLoggedIn is set to "True" before the console page loads.
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("IncidentConsole.aspx")
ErrorHandler:
    End Sub

    Private Sub MyProblemsRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("IncidentSearch.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' This handler starts a new incident without saving first, and it has no Handles clause.
    ''' </summary>
    Private Sub NewProblemRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub
    Private Sub MyOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyOpenIncidents.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        ' Priority1Redirect is forced to "False" and the stored grid page is dropped before
        ' Search.aspx opens.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub
    Private Sub NewIncidentRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewIncidentRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Unlike the other links, this one clears dirty data instead of saving it before starting
        ' a new incident.
        ClearDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub


End Class
