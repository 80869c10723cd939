' Keeps the Agents page dropdowns in step with one another. Choosing a site refills the
' Organization and Department lists, and choosing an organization refills Department. Each handler
' builds a filter from the selected Company, BusinessUnit, Site and Organization text and passes
' it to EAGet on a late-bound BizClass.NET object. EAGet returns up to 9999 rows sorted by name
' and also receives the session login type, login ID and session ID. Rows with a null name are
' skipped, and a blank item stays at index 0.
Imports System.Data
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Color
Imports System.Web.UI.HtmlControls

Partial Public Class Agents
    Inherits System.Web.UI.Page

    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged
        ' The error trap is set only when Tracing is exactly "False". With any other value,
        ' runtime errors are not trapped here.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim WhereClause As String
        Dim dataset1 As DataSet
        Dim datarows As DataRow
        Dim i As Object
        Dim bizObject As Object

        'Build the Query String
        If Trim(Company.SelectedItem.Text) = "" Then
            ' A blank company does not mean every company. It matches only rows with no company,
            ' where CompanyID is 0 or Null.
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            ' Doubling apostrophes keeps a name inside the quoted literal. For example, O'Neil
            ' becomes 'O''Neil'.
            WhereClause = " CompanyName = '" + Replace(Company.SelectedItem.Text, "'", "''") + "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank site adds no site condition here, so organizations from every site under the
        ' chosen company and unit are listed. The Organization handler treats a blank site
        ' differently.
        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            WhereClause = WhereClause & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If

        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        ' The placeholder takes index 0 and i starts at 0, so the first added row lands at index
        ' 1. Because i rises only when a row is added, it always equals the index of the newest
        ' item.
        Organization.Items.Item(0).Value = 0

        'Populate the dropdown
        i = 0
        bizObject = CreateObject("BizClass.NET")
        ' The same WhereClause is run against both Organization and Department. Both sources must
        ' therefore accept the CompanyName, BusinessUnitName and SiteName columns it names.
        dataset1 = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", WhereClause, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each datarows In dataset1.Tables(0).Rows
            If Not IsDBNull(datarows("OrganizationName")) Then
                i = i + 1
                Organization.Items.Add(datarows("OrganizationName").ToString())
                Organization.Items.Item(i).Text = datarows("OrganizationName").ToString()
                Organization.Items.Item(i).Value = datarows("OrganizationID").ToString()
            End If
        Next

        dataset1.Dispose()
        bizObject = Nothing

        'Populate the Department dropdown
        Department.Items.Clear()
        ' This blank Department item has an empty value. The Organization handler gives its blank
        ' item the value 0 instead.
        Department.Items.Add(New ListItem("", ""))
        i = 0
        bizObject = CreateObject("BizClass.NET")
        dataset1 = bizObject.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each datarows In dataset1.Tables(0).Rows
            If Not IsDBNull(datarows("DepartmentName")) Then
                i = i + 1
                Department.Items.Add(datarows("DepartmentName").ToString())
                Department.Items.Item(i).Text = datarows("DepartmentName").ToString()
                Department.Items.Item(i).Value = datarows("DepartmentID").ToString()
            End If
        Next

        dataset1.Dispose()
        bizObject = Nothing

        ' Focus moves to the next list down the chain.
        SetFocus(Organization)

' This label is reached on normal completion and also by the error jump. Either way, the handler
' simply ends, and the lists keep whatever they held at that point.
ErrorHandler:
    End Sub

    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A missing LoggedIn entry means the session has expired, so the user is sent back to the
        ' login page.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim WhereClause As Object
        Dim dataset1 As DataSet
        Dim datarows As DataRow
        Dim i As Object
        Dim cn As Object

        'Build the Query String
        If Trim(Company.SelectedItem.Text) = "" Then
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            WhereClause = " CompanyName = '" + Replace(Company.SelectedItem.Text, "'", "''") + "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' Unlike the site handler, a blank site here limits the results to rows with no site,
        ' where SiteID is 0 or Null.
        If Trim(SiteDropDown.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (SiteID = 0 or SiteID is Null) "
        Else
            WhereClause = WhereClause & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank organization adds no condition, so every department under the chosen company,
        ' unit and site is listed.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            WhereClause = WhereClause & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        'Populate the Department dropdown
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        Department.Items.Item(0).Value = 0

        i = 0
        cn = CreateObject("BizClass.NET")
        dataset1 = cn.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each datarows In dataset1.Tables(0).Rows
            If Not IsDBNull(datarows("DepartmentName")) Then
                i = i + 1
                Department.Items.Add(datarows("DepartmentName").ToString())
                Department.Items.Item(i).Text = datarows("DepartmentName").ToString()
                Department.Items.Item(i).Value = datarows("DepartmentID").ToString()
            End If
        Next

        dataset1.Dispose()
        cn = Nothing

        SetFocus(Department)

ErrorHandler:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
