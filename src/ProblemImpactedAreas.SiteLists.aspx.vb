Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI.WebControls

Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These lists form a cascade. A Business Unit change reloads Site, Organization and
    ''' Department; a Site change reloads Organization and Department; an Organization change
    ''' reloads Department.
    ''' </summary>
    Protected WithEvents Company As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ImpactedAreaSite As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BusinessUnit As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Organization As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Department As System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' Rebuilds the Site, Organization and Department lists for the chosen Company and Business
    ''' Unit, discarding earlier choices in those lists.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorSub
        End If

        'Try to keep the session alive.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rstSource As New ADODB.Recordset
        Dim rstData As Object = 0
        Dim objCompany As Object
        Dim strWhere As String
        ' SelectedItem is Nothing when a list has no items, so these reads raise an error. The
        ' handler absorbs it only when tracing is off.
        Dim strSelectedBusinessUnit As String = BusinessUnit.SelectedItem.Text
        Dim strSelectedCompany As String = Company.SelectedItem.Text

        'Section Break
        ImpactedAreaSite.Items.Clear()
        ' Each list is reset to a single " " placeholder at index 0. SaveImpactedArea_Click stores
        ' that placeholder as an empty value, and it keeps loaded names starting at index 1.
        ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items.Item(0).Text = " "

        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "


        ' A blank Company matches only rows with no company (CompanyID 0 or NULL); otherwise rows
        ' are matched by name with single quotes doubled. With Company C1 and unit B1, the filter
        ' is " CompanyName = 'C1' and BusinessUnitName = 'B1'".
        If Trim(Company.SelectedItem.Text) = "" Then
            strWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            strWhere = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Unlike the Site and Organization handlers, a blank Business Unit adds no unit condition
        ' here, so rows for every unit of the company are listed.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            strWhere = strWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        'Load the site
        rstData = 0
        objCompany = CreateObject("EasyAccess.biz")
        ' The same filter text is reused for all three lists. Rows arrive in the requested sort
        ' order, and items are appended in that order.
        rstSource = objCompany.EAGet("Site", _
                                     "SiteName", _
                                     strWhere, _
                                     9999, _
                                     "SiteName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        ' MoveFirst is only called on a non-empty result. An empty one has EOF set, skips the loop
        ' and leaves only the placeholder.
        If Not rstSource.EOF Then
            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF
            ' Rows with a NULL name are skipped without advancing the counter, so the counter
            ' equals the index of the item just added. After two named rows, the list is [" ",
            ' first, second] and the counter is 2.
            If Not IsDBNull(rstSource.Fields("SiteName").Value) Then
                rstData = rstData + 1
                ' Site items keep the name as their value, while Organization and Department items
                ' below take their ID as value.
                ImpactedAreaSite.Items.Add(rstSource.Fields("SiteName").Value)
                ImpactedAreaSite.Items.Item(rstData).Text = rstSource.Fields("SiteName").Value
            End If
            rstSource.MoveNext()
        Loop
        ' Each recordset is closed and the object released before the variables are reused for the
        ' next list.
        rstSource.Close()
        objCompany = Nothing

        'Load the Organization (Area)
        rstData = 0
        objCompany = CreateObject("EasyAccess.biz")
        rstSource = objCompany.EAGet("Organization", _
                                     "OrganizationID, OrganizationName", _
                                     strWhere, _
                                     9999, _
                                     "OrganizationName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        If Not rstSource.EOF Then

            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF

            If Not IsDBNull(rstSource.Fields("OrganizationName").Value) Then
                rstData = rstData + 1

                Organization.Items.Add(rstSource.Fields("OrganizationName").Value)
                Organization.Items.Item(rstData).Text = rstSource.Fields("OrganizationName").Value
                ' The ID becomes the item value and the name stays the text.
                ' SaveImpactedArea_Click saves the text, not this value.
                Organization.Items.Item(rstData).Value = rstSource.Fields("OrganizationID").Value
            End If
            rstSource.MoveNext()

        Loop
        rstSource.Close()
        objCompany = Nothing

        'load the departments
        rstData = 0
        objCompany = CreateObject("EasyAccess.biz")
        rstSource = objCompany.EAGet("Department", _
                                     "DepartmentID, DepartmentName", _
                                     strWhere, _
                                     9999, _
                                     "DepartmentName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        If Not rstSource.EOF Then

            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF

            If Not IsDBNull(rstSource.Fields("DepartmentName").Value) Then
                rstData = rstData + 1

                Department.Items.Add(rstSource.Fields("DepartmentName").Value)
                Department.Items.Item(rstData).Text = rstSource.Fields("DepartmentName").Value
                Department.Items.Item(rstData).Value = rstSource.Fields("DepartmentID").Value
            End If
            rstSource.MoveNext()

        Loop
        rstSource.Close()
        objCompany = Nothing

ErrorSub:
    End Sub

    ''' <summary>
    ''' Reloads Organization and Department for the chosen site, narrowing the filter by Company,
    ''' Business Unit and Site.
    ''' </summary>
    Private Sub ImpactedAreaSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreaSite.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorSub
        End If

        Dim rstSource As New ADODB.Recordset
        Dim rstData As Object = 0
        Dim objSite As Object
        Dim strWhere As String

        'Section Break

        If Trim(Company.SelectedItem.Text) = "" Then
            strWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            strWhere = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Here a blank Business Unit means rows with no unit (BusinessUnitID 0 or NULL). This is
        ' stricter than in BusinessUnit_SelectedIndexChanged.
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            strWhere = strWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            strWhere = strWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank Site adds no condition, so all organizations and departments of the company and
        ' unit are listed.
        If Trim(ImpactedAreaSite.SelectedItem.Text) = "" Then
        Else
            strWhere = strWhere & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
        End If

        'Load the Organization (Area)
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        ' The Organization placeholder gets value 0 here, whereas
        ' BusinessUnit_SelectedIndexChanged leaves its value as " ".
        Organization.Items.Item(0).Value = 0

        rstData = 0
        objSite = CreateObject("EasyAccess.biz")
        rstSource = objSite.EAGet("Organization", _
                                     "OrganizationID, OrganizationName", _
                                     strWhere, _
                                     9999, _
                                     "OrganizationName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        If Not rstSource.EOF Then

            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF

            If Not IsDBNull(rstSource.Fields("OrganizationName").Value) Then
                rstData = rstData + 1

                Organization.Items.Add(rstSource.Fields("OrganizationName").Value)
                Organization.Items.Item(rstData).Text = rstSource.Fields("OrganizationName").Value
                Organization.Items.Item(rstData).Value = rstSource.Fields("OrganizationID").Value
            End If
            rstSource.MoveNext()

        Loop
        rstSource.Close()
        objSite = Nothing

        'load the departments
        Department.Items.Clear()
        ' This Department placeholder has empty text rather than a space. SaveImpactedArea_Click
        ' still produces "Department = ''" for it, because doubling quotes in an empty string
        ' changes nothing.
        Department.Items.Add(New ListItem("", ""))
        rstData = 0
        objSite = CreateObject("EasyAccess.biz")
        rstSource = objSite.EAGet("Department", _
                                     "DepartmentID, DepartmentName", _
                                     strWhere, _
                                     9999, _
                                     "DepartmentName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        If Not rstSource.EOF Then

            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF

            If Not IsDBNull(rstSource.Fields("DepartmentName").Value) Then
                rstData = rstData + 1

                Department.Items.Add(rstSource.Fields("DepartmentName").Value)
                Department.Items.Item(rstData).Text = rstSource.Fields("DepartmentName").Value
                Department.Items.Item(rstData).Value = rstSource.Fields("DepartmentID").Value
            End If
            rstSource.MoveNext()

        Loop
        rstSource.Close()
        objSite = Nothing

ErrorSub:
    End Sub

    ''' <summary>
    ''' Reloads only Department, using every level above it as a filter.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorSub
        End If

        'Try to keep the session alive.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rstSource As New ADODB.Recordset
        Dim rstData As Object = 0
        Dim objOrganization As Object
        Dim strWhere As Object

        'Section Break

        If Trim(Company.SelectedItem.Text) = "" Then
            strWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            strWhere = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            strWhere = strWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            strWhere = strWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank Site here means rows with no site. Company C1, unit B1, no site and Organization
        ' O1 give " CompanyName = 'C1' and BusinessUnitName = 'B1' and (SiteID = 0 or SiteID is
        ' Null)  and OrganizationName = 'O1'".
        If Trim(ImpactedAreaSite.SelectedItem.Text) = "" Then
            strWhere = strWhere & " and (SiteID = 0 or SiteID is Null) "
        Else
            strWhere = strWhere & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Organization.SelectedItem.Text) = "" Then
            'Allow empty for listing
        Else
            strWhere = strWhere & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        'load the departments
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        ' Placeholder text " " with value 0, matching the Organization placeholder of
        ' ImpactedAreaSite_SelectedIndexChanged.
        Department.Items.Item(0).Value = 0

        rstData = 0
        objOrganization = CreateObject("EasyAccess.biz")
        rstSource = objOrganization.EAGet("Department", _
                                     "DepartmentID, DepartmentName", _
                                     strWhere, _
                                     9999, _
                                     "DepartmentName Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        If Not rstSource.EOF Then

            rstSource.MoveFirst()
        Else
            'Do nothing
        End If

        Do While Not rstSource.EOF

            If Not IsDBNull(rstSource.Fields("DepartmentName").Value) Then
                rstData = rstData + 1

                Department.Items.Add(rstSource.Fields("DepartmentName").Value)
                Department.Items.Item(rstData).Text = rstSource.Fields("DepartmentName").Value
                Department.Items.Item(rstData).Value = rstSource.Fields("DepartmentID").Value
            End If
            rstSource.MoveNext()

        Loop
        rstSource.Close()
        objOrganization = Nothing

ErrorSub:
    End Sub

    ''' <summary>
    ''' Handles the MyProblemRequests link. Pending form data is saved first, because the redirect
    ''' below ends the request and nothing after it runs.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyProblemRequests.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorSub
        End If

        SaveDirtyData()

        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemtRedirect", "True")

        Response.Redirect("ProblemSearch.aspx")

ErrorSub:
    End Sub
End Class
