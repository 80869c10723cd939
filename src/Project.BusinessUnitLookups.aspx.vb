Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.OleDb 
Imports System.DateTime
Imports ADODB

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds Site, Organization and Department on the Project page for the chosen Company and
    ''' Business Unit. It also clears AssignedTo, which this handler leaves holding only the
    ''' placeholder.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' When Tracing is "False", errors go to the handler at the end, which logs them to the
        ' trace and shows a browser alert; otherwise they propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn value means the session has expired, and the redirect ends the
        ' request before any list is touched.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As ADODB.Recordset
        Dim sqlOrganization, sqlDepartment, sqlEmployee, sqlSite As String
        Dim iOrganization, iDepartment, iEmployee, iSite As Object
        Dim SelectOrganization, SelectDepartment, sSearchForWord, SearchFor As String
        Dim obj As Object
        Dim strCompany As String = BusinessUnit.SelectedItem.Text
        Dim strBusinessUnit As String = Company.SelectedItem.Text
        rs = New ADODB.Recordset()
        iSite = 0

        '*******************************************************************************
        '******************* Load Site *************************************************
        '*******************************************************************************
        SiteDropDown.Items.Clear()
        ' Every list is cut back to a " " placeholder before any query runs. If a query later
        ' fails, no entries from the previous selection remain.
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        '*******************************************************************************
        '******************* Load Organization *****************************************
        '*******************************************************************************
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        '*******************************************************************************
        '******************* Load Department *******************************************
        '*******************************************************************************
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        '*******************************************************************************
        '******************* Load Assigned To *******************************************
        '*******************************************************************************
        AssignedTo.Items.Clear()
        ' AssignedTo is cleared but not refilled here, so an earlier assignee choice cannot
        ' outlive a change of business unit.
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "

        ' A blank Company matches only rows without a company. With Company C1 and unit B1,
        ' SearchFor is " CompanyName = 'C1' and BusinessUnitName = 'B1'".
        If Trim(Company.SelectedItem.Text) = "" Then
            SearchFor = " (CompanyID = 0 or CompanyID is Null) "
        Else
            SearchFor = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank Business Unit adds no condition, so every unit of the company contributes sites,
        ' organizations and departments.
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            ' Do Nothing
        Else
            SearchFor = SearchFor & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        '*******************************************************************************
        '******************* Load Sites ************************************************
        '*******************************************************************************
        iSite = 0
        obj = CreateObject("EasyAccess.biz")
        ' These calls pass True between the sort text and the login type, an argument the
        ' ProblemImpactedAreas page does not pass.
        rs = obj.EAGet("Site", "SiteName", SearchFor, 9999, "SiteName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The loop sits inside the EOF test, so an empty result only closes the recordset.
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                ' Rows with NULL names are skipped without moving the counter, keeping it equal to
                ' the index of the item just added.
                If Not IsDBNull(rs.fields("SiteName").value) Then
                    iSite = iSite + 1
                    SiteDropDown.Items.Add(rs.fields("SiteName").value)
                    ' Site items keep the name as value, while organization and department items
                    ' below carry their ID as value.
                    SiteDropDown.Items(iSite).Text = rs.fields("SiteName").value
                End If
                rs.movenext()
            Loop
        End If
        ' The recordset is closed and the object released before the next list reuses both
        ' variables.
        rs.close()
        obj = Nothing
        '*******************************************************************************
        '******************* Load Organization *****************************************
        '*******************************************************************************
        iOrganization = 0
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAGet("Organization", "OrganizationID, OrganizationName", SearchFor, 9999, "OrganizationName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                If Not IsDBNull(rs.fields("OrganizationName").value) Then
                    iOrganization = iOrganization + 1
                    Organization.Items.Add(rs.fields("OrganizationName").value)
                    Organization.Items(iOrganization).Text = rs.fields("OrganizationName").value
                    Organization.Items(iOrganization).Value = rs.fields("OrganizationID").value
                End If
                rs.movenext()
            Loop
        End If
        rs.close()
        obj = Nothing
        '*******************************************************************************
        '******************* Load Department *******************************************
        '*******************************************************************************
        iDepartment = 0
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAGet("Department", "DepartmentID, DepartmentName", SearchFor, 9999, "DepartmentName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                If Not IsDBNull(rs.fields("DepartmentName").value) Then
                    iDepartment = iDepartment + 1
                    Department.Items.Add(rs.fields("DepartmentName").value)
                    Department.Items(iDepartment).Text = rs.fields("DepartmentName").value
                    Department.Items(iDepartment).Value = rs.fields("DepartmentID").value
                End If
                rs.movenext()
            Loop
        End If
        rs.close()
        obj = Nothing
        '*******************************************************************************
        '******************* Put cursor in first box ***********************************
        '*******************************************************************************
        SetFocus(SiteDropDown)
' Exit Sub keeps the success path from falling into the error lines below.
Exit Sub
ErrorHandler:
        ' The failure is written to the trace under the handler's name. A startup script then
        ' shows an alert, with addScriptTags True wrapping it in script tags.
        Trace.Warn("BusinessUnit_SelectedIndexChanged", Err.Description)
        ClientScript.RegisterStartupScript(Me.GetType(), "BusinessUnitLoadError", "alert('The site, organization and department lists could not be loaded.');", True)
    End Sub


    ''' <summary>
    ''' Reloads Organization and Department for the chosen site without touching Site or AssignedTo.
    ''' </summary>
    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim rs As ADODB.Recordset
        Dim sqlOrganization, sqlEmployee, sqlDepartment As String
        Dim iOrganization, iEmployee, iDepartment As Object
        Dim SearchFor, sSearchForWord As String
        Dim obj As Object
        Dim rsData, rsParent As DataTable
        Dim rowData, rowParent As DataRow
        Dim iData, iParent, iMenuItem, j, TotalMenus, CurrentMenu, TotalParent, CurrentParent As Integer
        Dim ParentKey, MenuKey, MenuName, sSQL, FileName As String
        Dim sImage, sUrl, ModuleID, Section, strClass As String
        iDepartment = 0
        rs = New ADODB.Recordset()
        ' Here a blank Business Unit means rows with no unit, while a blank Site adds no
        ' condition. Company C1, no unit and site S1 give " CompanyName = 'C1' and (BusinessUnitID
        ' = 0 or BusinessUnitID is Null)  and SiteName = 'S1'".
        If Trim(Company.SelectedItem.Text) = "" Then
            SearchFor = " (CompanyID = 0 or CompanyID is Null) "
        Else
            SearchFor = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            SearchFor = SearchFor & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            SearchFor = SearchFor & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(SiteDropDown.SelectedItem.Text) = "" Then
            ' Do Not Filter by Site
        Else
            SearchFor = SearchFor & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        '*******************************************************************************
        '******************* Load Organization *****************************************
        '*******************************************************************************
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        ' Organization placeholder value is 0 here, while the BusinessUnit handler's placeholder
        ' keeps " " as its value.
        Organization.Items(0).Value = 0
        iOrganization = 0
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAGet("Organization", "OrganizationID, OrganizationName", SearchFor, 9999, "OrganizationName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                If Not IsDBNull(rs.fields("OrganizationName").value) Then
                    iOrganization = iOrganization + 1
                    Organization.Items.Add(rs.fields("OrganizationName").value)
                    Organization.Items(iOrganization).Text = rs.fields("OrganizationName").value
                    Organization.Items(iOrganization).Value = rs.fields("OrganizationID").value
                End If
                rs.movenext()
            Loop
        End If
        rs.close()
        obj = Nothing
        '*******************************************************************************
        '******************* Load Department *******************************************
        '*******************************************************************************
        Department.Items.Clear()
        ' This Department placeholder has empty text and value, unlike the single space and 0 used
        ' in Organization_SelectedIndexChanged.
        Department.Items.Add(New ListItem("", ""))
        iDepartment = 0
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAGet("Department", "DepartmentID, DepartmentName", SearchFor, 9999, "DepartmentName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                If Not IsDBNull(rs.fields("DepartmentName").value) Then
                    iDepartment = iDepartment + 1
                    Department.Items.Add(rs.fields("DepartmentName").value)
                    Department.Items(iDepartment).Text = rs.fields("DepartmentName").value
                    Department.Items(iDepartment).Value = rs.fields("DepartmentID").value
                End If
                rs.movenext()
            Loop
        End If
        rs.close()
        obj = Nothing
        ' Focus moves on to Organization, the next list in the cascade.
        SetFocus(Organization)
Exit Sub
ErrorHandler:
        Trace.Warn("SiteDropDown_SelectedIndexChanged", Err.Description)
        ' Each handler registers its alert under its own script key, so alerts from different
        ' handlers are kept apart.
        ClientScript.RegisterStartupScript(Me.GetType(), "SiteLoadError", "alert('The organization and department lists could not be loaded.');", True)
    End Sub


    ''' <summary>
    ''' Reloads only Department, filtered by every level above it, then moves focus to it.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As ADODB.Recordset
        Dim sqlEmployee As String
        Dim iEmployee, iDepartment As Object
        Dim SearchFor As Object, sSearchForWord As String
        Dim obj As Object
        rs = New ADODB.Recordset()
        iDepartment = 0

        '*******************************************************************************
        '******************* Load Department *******************************************
        '*******************************************************************************
        If Trim(Company.SelectedItem.Text) = "" Then
            SearchFor = " (CompanyID = 0 or CompanyID is Null) "
        Else
            SearchFor = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            SearchFor = SearchFor & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            SearchFor = SearchFor & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank Site means rows with no site (SiteID 0 or NULL). With Company C1, unit B1, no
        ' site and no organization, SearchFor ends with " and (SiteID = 0 or SiteID is Null) ".
        If Trim(SiteDropDown.SelectedItem.Text) = "" Then
            SearchFor = SearchFor & " and (SiteID = 0 or SiteID is Null) "
        Else
            SearchFor = SearchFor & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(Organization.SelectedItem.Text) = "" Then
            ' Leave Organization out for changes are Resources.
        Else
            SearchFor = SearchFor & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If
        ' The Department placeholder is " " with value 0, matching the Organization placeholder of
        ' SiteDropDown_SelectedIndexChanged.
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        iDepartment = 0
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAGet("Department", "DepartmentID, DepartmentName", SearchFor, 9999, "DepartmentName Asc", True, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.eof Then
            rs.movefirst()
            Do While Not rs.eof
                If Not IsDBNull(rs.fields("DepartmentName").value) Then
                    iDepartment = iDepartment + 1
                    Department.Items.Add(rs.fields("DepartmentName").value)
                    Department.Items(iDepartment).Text = rs.fields("DepartmentName").value
                    Department.Items(iDepartment).Value = rs.fields("DepartmentID").value
                End If
                rs.movenext()
            Loop
        End If
        rs.close()
        obj = Nothing
        ' Department is the last list in the cascade, so focus stops here.
        SetFocus(Department)
Exit Sub
ErrorHandler:
        Trace.Warn("Organization_SelectedIndexChanged", Err.Description)
        ' The alert names only the department list, since that is the only list this handler
        ' reloads.
        ClientScript.RegisterStartupScript(Me.GetType(), "OrganizationLoadError", "alert('The department list could not be loaded.');", True)
    End Sub
End Class
