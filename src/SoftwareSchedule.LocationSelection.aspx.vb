' Fills a chain of dependent drop-down lists on the schedule page. Choosing a business unit loads
' its sites, a site loads its organizations, an organization loads its departments, and a
' department loads matching contact IDs into the assignee list. Each handler queries the
' EasyAccess.biz COM object through EAGet, passing the login type, login ID and session ID from
' session state, and walks the returned ADODB recordset. Lists below the one that changed are
' cleared, so a lower choice made under the old selection does not survive. A placeholder item at
' index 0 keeps each appended row's index equal to the running counter.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ADODB

Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' When session Tracing is "False", any runtime error jumps to the empty errorhandler label
        ' and the handler ends quietly, leaving the lists as filled so far; otherwise errors
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Me.Session("LoggedIn") Is Nothing Then
            Me.Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim ctr, bizObject As Object, pBusinessUnit As String

        ctr = 0
        pBusinessUnit = Me.BusinessUnit.SelectedItem.Text

        ' A blank business unit leaves only the placeholder in the site list, with text " " and
        ' value 0.
        If Trim(pBusinessUnit) = "" Then
            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items(0).Text = " "
            ScheduleSite.Items(0).Value = 0
        End If

        If Not IsNothing(Me.BusinessUnit.SelectedItem) And Not Trim(pBusinessUnit) = "" Then
            Dim pOrganization As String = ""

            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items(0).Text = " "
            ScheduleSite.Items(0).Value = 0

            ctr = 0

            ' CreateObject late-binds the component, so EAGet and its arguments are only checked
            ' at run time. The filter quotes the trimmed name and doubles each apostrophe, so
            ' "O'Brien Unit" becomes 'O''Brien Unit' and stays inside the literal.
            bizObject = CreateObject("EasyAccess.biz")

            'changed from Organization to Site
            rs = bizObject.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(pBusinessUnit), "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An empty result skips the loop and leaves just the placeholder.
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        ' The placeholder sits at index 0, so the first site lands at index 1.
                        ' Rows with a null SiteName are skipped without advancing ctr, which keeps
                        ' ctr equal to the index of the item just added.
                        ctr = ctr + 1
                        ScheduleSite.Items.Add(rs.Fields("SiteName").Value)
                        ScheduleSite.Items(ctr).Text = CStr(rs.Fields("SiteName").Value)
                        ' The value holds SiteID, but the next handler queries by the selected
                        ' item's text, the site name.
                        ScheduleSite.Items(ctr).Value = CStr(rs.Fields("SiteID").Value)

                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        ' Organization and Department are reset on every business unit change, blank or not, since
        ' their contents depended on the old site.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

errorhandler:

    End Sub

    Private Sub ScheduleSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScheduleSite.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim rs As New ADODB.Recordset
        Dim ctr, bizObject As Object, pSite As String

        ctr = 0
        ' The site name is what the organization query below filters on.
        pSite = ScheduleSite.SelectedItem.Text

        If Not IsNothing(Me.ScheduleSite.SelectedItem.Text) And Not Trim(pSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            ctr = 0

            bizObject = CreateObject("EasyAccess.biz")

            rs = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(pSite), "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        ctr = ctr + 1
                        Organization.Items.Add(rs.Fields("OrganizationName").Value)
                        Organization.Items(ctr).Text = CStr(rs.Fields("OrganizationName").Value)
                        Organization.Items(ctr).Value = CStr(rs.Fields("OrganizationID").Value)

                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        ' A blank site leaves one empty item in the organization list, whose value is an empty
        ' string rather than the " "/0 placeholder used when a site is chosen.
        If Trim(pSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(New ListItem("", ""))
        End If

        ' Departments always depend on the organization, so they are reset whenever the site
        ' changes.
        Department.Items.Clear()
        Department.Items.Add(New ListItem("", ""))
errorhandler:
    End Sub

    Private Sub Organization_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Me.Session("LoggedIn") Is Nothing Then
            Me.Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim ctr, bizObject As Object, pOrganization As String

        ctr = 0
        pOrganization = Organization.SelectedItem.Text

        If Not IsNothing(Me.Organization.SelectedItem.Text) And Not Trim(pOrganization) = "" Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            ctr = 0

            bizObject = CreateObject("EasyAccess.biz")

            ' Departments are matched by organization name, with the same apostrophe doubling as
            ' the other queries.
            rs = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(pOrganization), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        ctr = ctr + 1
                        Department.Items.Add(rs.Fields("DepartmentName").Value)
                        Department.Items(ctr).Text = CStr(rs.Fields("DepartmentName").Value)
                        Department.Items(ctr).Value = CStr(rs.Fields("DepartmentID").Value)

                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing

        End If

        ' A blank organization leaves a single empty department item.
        If Trim(pOrganization) = "" Then
            Department.Items.Clear()
            Department.Items.Add(New ListItem("", ""))
        End If

errorhandler:

    End Sub

    Private Sub Department_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Me.Session("LoggedIn") Is Nothing Then
            Me.Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rs As New ADODB.Recordset
        Dim ctr, bizObject As Object, pBusinessUnit, pCompany, pDepartment, pOrganization, pSite As String

        ctr = 0
        ' All five selections are read up front. If any list has no selected item, reading Text
        ' raises an error that is handled according to the Tracing setting.
        pBusinessUnit = BusinessUnit.SelectedItem.Text
        pCompany = Company.SelectedItem.Text
        pSite = ScheduleSite.SelectedItem.Text
        pOrganization = Organization.SelectedItem.Text
        pDepartment = Department.SelectedItem.Text

        ' The assignee list is reset before the department check, so a blank department leaves
        ' only the placeholder. Its Value is never set, so it reads as its text " ".
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "

        If Not IsNothing(Me.Department.SelectedItem) And Not Trim(pDepartment) = "" Then

            ctr = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' The company must match exactly. Each of business unit, site, organization and
            ' department must either match or be NULL on the contact. So a contact in the chosen
            ' organization with no department appears under every department of that organization.
            rs = bizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Trim(pCompany), "'", "''") & "' and (BusinessUnitName = '" & Replace(pBusinessUnit, "'", "''") & "' OR BusinessUnitName IS NULL )and (SiteName = '" & Replace(pSite, "'", "''") & "'OR SiteName IS NULL) and (OrganizationName = '" & Replace(pOrganization, "'", "''") & "' OR OrganizationName IS NULL) and (DepartmentName = '" & Replace(pDepartment, "'", "''") & "' OR DepartmentName IS NULL)", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("ContactID").Value) Then
                        ctr = ctr + 1
                        ' Contact IDs become both the text and, by default, the value of each
                        ' assignee item.
                        AssignedTo.Items.Add(rs.Fields("ContactID").Value)
                        AssignedTo.Items(ctr).Text = CStr(rs.Fields("ContactID").Value)

                    End If
                    rs.MoveNext()
                End While
            End If
            ' The recordset is closed only when a query ran; a blank department never creates one.
            rs.Close()
            bizObject = Nothing
        End If

errorhandler:
    End Sub

End Class
