Imports System.Web.UI.WebControls
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Incident
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Pending entries are saved first because Response.Redirect ends this request and no later
    ''' code runs. The Associations, Console, Resolution and Impacted Areas buttons below all follow
    ''' this save-then-redirect pattern.
    ''' </summary>
    Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click

        ' Errors are trapped only when Tracing is exactly "False". A failure in the save or the
        ' redirect then jumps to the empty label, and the user stays on this page without a
        ' message.
        If Session("Tracing") = "False" Then On Error GoTo HandleError

        'Havoc Call: 145206 - if user accidentally clicks an associations button 
        ' all DirtyData is lost before the dirty condition can be established
        SaveDirtyData()

        Response.Redirect("IncidentAssociations.aspx")

        Exit Sub
HandleError:
    End Sub

    ''' <summary>
    ''' This handler saves pending entries and opens the console page, with the same error trapping
    ''' as the associations button.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo HandleError

        'Havoc Call: 145206
        SaveDirtyData()
        Response.Redirect("IncidentConsole.aspx")

        Exit Sub
HandleError:
    End Sub

    ''' <summary>
    ''' This handler saves pending entries and opens the resolution page, with the same error
    ''' trapping as the associations button.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click

        If Session("Tracing") = "False" Then On Error GoTo HandleError

        'Havoc Call: 145206
        SaveDirtyData()

        Response.Redirect("IncidentResolution.aspx")

        Exit Sub
HandleError:
    End Sub

    ''' <summary>
    ''' This handler saves pending entries and opens the impacted areas page, with the same error
    ''' trapping as the associations button.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click

        If Session("Tracing") = "False" Then On Error GoTo HandleError

        'Havoc Call: 145206
        SaveDirtyData()

        Response.Redirect("IncidentImpactedAreas.aspx")

        Exit Sub
HandleError:
    End Sub

    ''' <summary>
    ''' A new business unit rebuilds all three lower lists (site, organization, department) from the
    ''' company and business unit selections. Any earlier choice in those lists is discarded. The
    ''' company and business unit lists themselves are left as they are.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo HandleError
        ' This session check runs after error trapping is switched on. A failed redirect would
        ' then fall to the handler's end without refilling any list.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim SessionBusinessUnit As String
        Dim SessionCompany As String

        ' ListCount holds the index of the item just added. Index 0 is the blank placeholder, so
        ' the first data row lands at index 1. For example, rows named A and B end up at items 1
        ' and 2.
        Dim ListCount As Object = 0
        'Pull back the list values from the list form fields.
        SessionBusinessUnit = Me.BusinessUnit.SelectedItem.Text
        SessionCompany = CompanyDropDownList.SelectedItem.Text

        'Clear the Site Combo Box
        Me.SiteDropDownList.Items.Clear()
        ' Each list starts with a one-space item, so the user can choose "none". That blank
        ' placeholder also keeps ListCount aligned with the item indexes.
        Me.SiteDropDownList.Items.Add(" ")
        Me.SiteDropDownList.Items(0).Text = " "

        'Clear the Organization Combo Box
        Me.Organization.Items.Clear()
        Me.Organization.Items.Add(" ")
        Me.Organization.Items(0).Text = " "

        'Clear the Department Combo Box
        Me.Department.Items.Clear()
        Me.Department.Items.Add(" ")
        Me.Department.Items(0).Text = " "

        'Create the where clauses.
        Dim WhereClause As String
        ' A blank company means only rows with no company (ID 0 or null) are listed. A named
        ' company is matched by exact name, with single quotes doubled, so O'Neil becomes O''Neil.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank business unit adds no clause here. Sites, organizations and departments from
        ' every business unit of the company are therefore listed. The site and organization
        ' handlers instead restrict a blank business unit to rows with none.
        If Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
        Else
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        'Fill the Site list
        Dim myObject As Object

        ListCount = 0
        myObject = CreateObject("BizClass.NET")
        ' The site query is sorted by SiteName ascending, so the list appears in alphabetical
        ' order.
        Dim ds As DataSet = myObject.EAGet("Site", "SiteName", WhereClause, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim dr As System.Data.DataRow
        For Each dr In ds.Tables(0).Rows
            ' A row with a null name is skipped without advancing ListCount. This keeps the next
            ' row's index in step with its list item.
            If Not IsDBNull(dr("SiteName")) Then
                ListCount = ListCount + 1
                Me.SiteDropDownList.Items.Add(dr("SiteName").ToString)
                ' Items.Add with a string sets both text and value to the name. Site items
                ' therefore carry the name as their value, not an ID.
                Me.SiteDropDownList.Items(ListCount).Text = dr("SiteName").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing

        'Fill the Organization list
        ListCount = 0
        myObject = CreateObject("BizClass.NET")
        ' The same filter string is reused for organizations. It narrows them by the company and
        ' business unit columns only, because no site is chosen yet.
        ds = myObject.EAGet("Organization", "OrganizationID, OrganizationName", WhereClause, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("OrganizationName")) Then
                ListCount = ListCount + 1
                Me.Organization.Items.Add(dr("OrganizationName").ToString)
                Me.Organization.Items(ListCount).Text = dr("OrganizationName").ToString
                ' The value is replaced with the ID, so code that reads the selected organization
                ' by value gets OrganizationID while the user sees the name.
                Me.Organization.Items(ListCount).Value = dr("OrganizationID").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing

        'Fill the Department list
        ListCount = 0
        myObject = CreateObject("BizClass.NET")
        ds = myObject.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("DepartmentName")) Then
                ListCount = ListCount + 1
                Me.Department.Items.Add(dr("DepartmentName").ToString)
                Me.Department.Items(ListCount).Text = dr("DepartmentName").ToString
                Me.Department.Items(ListCount).Value = dr("DepartmentID").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing
        ' Focus moves to the site list, the next level the user is expected to pick.
        SetFocus(SiteDropDownList)
        Exit Sub
' On a trapped error the lists stay cleared or partly filled, with no message shown.
HandleError:

    End Sub

    ''' <summary>
    ''' A new site rebuilds only the organization and department lists. Company, business unit and
    ''' site stay as selected.
    ''' </summary>
    Private Sub SiteDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDownList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo HandleError

        Dim ListCount As Object = 0

        'Create the where clauses.
        Dim WhereClause As String
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
            ' Here a blank business unit limits rows to those with no business unit (ID 0 or
            ' null), unlike the business unit handler.
            WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank site adds no clause, so organizations and departments from every site that
        ' matches the earlier filters are listed.
        If Trim(Me.SiteDropDownList.SelectedItem.Text) = "" Then
        Else
            WhereClause = WhereClause & " and SiteName = '" & Replace(Me.SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        'Fill the Organization dropdown
        Me.Organization.Items.Clear()
        Me.Organization.Items.Add(" ")
        Me.Organization.Items(0).Text = " "
        ' This placeholder's value is 0. In the business unit handler the placeholder value stays
        ' " ".
        Me.Organization.Items(0).Value = 0


        ListCount = 0
        Dim myObject As Object
        myObject = CreateObject("BizClass.NET")
        Dim ds As DataSet = myObject.EAGet("Organization", "OrganizationID, OrganizationName", WhereClause, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim dr As System.Data.DataRow
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("OrganizationName")) Then
                ListCount = ListCount + 1
                Me.Organization.Items.Add(dr("OrganizationName").ToString)
                Me.Organization.Items(ListCount).Text = dr("OrganizationName").ToString
                Me.Organization.Items(ListCount).Value = dr("OrganizationID").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing

        'Fill the Department list
        Me.Department.Items.Clear()
        ' The department placeholder here is an empty item with empty text and value, not a single
        ' space. The trimmed checks in the lookup handlers treat both forms as blank.
        Me.Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
        ListCount = 0
        myObject = CreateObject("BizClass.NET")
        ds = myObject.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("DepartmentName")) Then
                ListCount = ListCount + 1
                Me.Department.Items.Add(dr("DepartmentName").ToString)
                Me.Department.Items(ListCount).Text = dr("DepartmentName").ToString
                Me.Department.Items(ListCount).Value = dr("DepartmentID").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing
        ' Focus moves to the organization list, the next level down.
        SetFocus(Organization)
        Exit Sub
HandleError:

    End Sub

    ''' <summary>
    ''' A new organization rebuilds only the department list, filtered by all four parent
    ''' selections.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo HandleError
        ' If the session has expired, the user is sent to the login page before any query runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim ListCount As Object = 0

        'Create the where clauses.
        Dim WhereClause
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Me.SiteDropDownList.SelectedItem.Text) = "" Then
            ' A blank site limits departments to those with no site (ID 0 or null).
            WhereClause = WhereClause & " and (SiteID = 0 or SiteID is Null) "
        Else
            WhereClause = WhereClause & " and SiteName = '" & Replace(Me.SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank organization adds no clause, so departments from every organization that matches
        ' the earlier filters are listed.
        If Trim(Me.Organization.SelectedItem.Text) = "" Then
        Else
            WhereClause = WhereClause & " and OrganizationName = '" & Replace(Me.Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        'Fill the Department list
        Me.Department.Items.Clear()
        Me.Department.Items.Add(" ")
        Me.Department.Items(0).Text = " "
        Me.Department.Items(0).Value = 0

        ListCount = 0
        Dim myObject As Object
        myObject = CreateObject("BizClass.NET")
        Dim ds As DataSet = myObject.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim dr As System.Data.DataRow
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("DepartmentName")) Then
                ListCount = ListCount + 1
                Me.Department.Items.Add(dr("DepartmentName").ToString)
                Me.Department.Items(ListCount).Text = dr("DepartmentName").ToString
                Me.Department.Items(ListCount).Value = dr("DepartmentID").ToString
            End If
        Next
        ds.Dispose()
        myObject = Nothing

        ' Focus moves to the department list, the last level.
        SetFocus(Me.Department)
        Exit Sub
HandleError:

    End Sub
End Class
