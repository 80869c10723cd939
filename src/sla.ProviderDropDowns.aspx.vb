' Fills a cascade of provider drop-down lists on a postback page. Choosing a business unit reloads
' the site, organization and department lists, choosing a site reloads organization and
' department, and choosing an organization reloads department. Each handler first empties every
' list below the one that changed down to a single blank placeholder at index 0, including the
' contact list, which none of these handlers refills. Rows come from a COM object created per
' query, whose EAGet call returns an ADODB recordset filtered by names read from the selected
' items of the other lists. Every handler reads the session values LoggedIn, Tracing, LoginType
' and LoginID, and Tracing decides whether errors are caught.
Partial Class sla
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region
    ''' <summary>
    ''' Runs when the business unit changes and loads only rows tied to the unit itself, leaving
    ''' site-specific organizations and departments to the site handler.
    ''' </summary>
    Private Sub ProviderBusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderBusinessUnit.SelectedIndexChanged
        ' `This procedure populates Drop Down List Boxes dynamically
        Dim myCounter
        Dim myKey
        Dim rsList As New ADODB.Recordset

        ' Errors jump to PROC_ERR, which shows a message and exits, only when tracing is off. With tracing on
        ' they propagate, so the lists may be left holding only their placeholder.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' With no LoggedIn value the session is treated as expired: it is abandoned and the
        ' browser is sent to the login page with a flag saying so.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        myCounter = 0

        ' The selected texts are read before the lists are rebuilt and drive every filter below;
        ' the company is read here but not used by this handler's queries.
        Dim myBusinessUnit As String = ProviderBusinessUnit.SelectedItem.Text
        Dim myCompany As String = ProviderCompany.SelectedItem.Text

        ' Each cleared list gets a single blank item at index 0, so the first row loaded lands at
        ' index 1 and the user can leave a choice empty.
        ProviderSite.Items.Clear()
        ProviderSite.Items.Add(" ")
        ProviderSite.Items(0).Text = " "

        ProviderOrganization.Items.Clear()
        ProviderOrganization.Items.Add(" ")
        ProviderOrganization.Items(0).Text = " "

        ProviderDepartment.Items.Clear()
        ProviderDepartment.Items.Add(" ")
        ProviderDepartment.Items(0).Text = " "

        ProviderContact.Items.Clear()
        ProviderContact.Items.Add(" ")
        ProviderContact.Items(0).Text = " "

        ' A business unit made only of blanks, such as the placeholder, trims to empty, so
        ' choosing it leaves the lower lists holding just their placeholder.
        If Not IsNothing(ProviderBusinessUnit.SelectedItem) And Trim(myBusinessUnit) <> "" Then
            myCounter = 0
            myKey = CreateObject("EasyAccess.biz")
            ' Doubling each apostrophe keeps a name inside its quoted literal, so O'Neil becomes
            ' O''Neil. Only SiteName is fetched, sorted ascending.
            rsList = myKey.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(myBusinessUnit, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Checking EOF first keeps MoveFirst from running on an empty result.
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    ' Null names are skipped without advancing myCounter, so it always equals the
                    ' index of the last item added: rows A, null, B put A at 1 and B at 2.
                    If Not IsDBNull(rsList.Fields("SiteName").Value) Then
                        myCounter += 1
                        ProviderSite.Items.Add(rsList.Fields("SiteName").Value)
                        ProviderSite.Items(myCounter).Text = rsList.Fields("SiteName").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            ' Each query closes its recordset and drops the business object before the next one is
            ' created.
            rsList.Close()
            myKey = Nothing
        End If

        If Not IsNothing(ProviderBusinessUnit.SelectedItem) And Trim(myBusinessUnit) <> "" Then
            myCounter = 0
            myKey = CreateObject("EasyAccess.biz")
            ' SiteID=0 limits the list to organizations not tied to a site, and each item's value
            ' is replaced by its OrganizationID, so the selected value is the ID rather than the
            ' name.
            rsList = myKey.EAGet("Organization", "OrganizationID, OrganizationName", "BusinessUnitName = '" & Replace(Trim(myBusinessUnit), "'", "''") & "' AND  SiteID=0", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    If Not IsDBNull(rsList.Fields("OrganizationName").Value) Then
                        myCounter += 1
                        ProviderOrganization.Items.Add(rsList.Fields("OrganizationName").Value)
                        ProviderOrganization.Items(myCounter).Text = rsList.Fields("OrganizationName").Value
                        ProviderOrganization.Items(myCounter).Value = rsList.Fields("OrganizationID").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            rsList.Close()
            myKey = Nothing

            myCounter = 0
            myKey = CreateObject("EasyAccess.biz")
            ' Only departments attached directly to the business unit, with neither organization
            ' nor site, are loaded, and each item's value becomes its DepartmentID.
            rsList = myKey.EAGet("Department", "DepartmentID, DepartmentName", "BusinessUnitName = '" & Replace(Trim(myBusinessUnit), "'", "''") & "' AND OrganizationID = 0 AND SiteID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    If Not IsDBNull(rsList.Fields("DepartmentName").Value) Then
                        myCounter += 1
                        ProviderDepartment.Items.Add(rsList.Fields("DepartmentName").Value)
                        ProviderDepartment.Items(myCounter).Text = rsList.Fields("DepartmentName").Value
                        ProviderDepartment.Items(myCounter).Value = rsList.Fields("DepartmentID").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            rsList.Close()
            myKey = Nothing
        End If

        ' Focus moves to the site list, the next step in the cascade.
        SetFocus(ProviderSite)
' The normal path leaves here, so it never reaches the error block.
PROC_EXIT:
        Exit Sub

' Any error leaves the handler after queuing a message to the user.
PROC_ERR:
        ' The alert is registered under a fixed type and key, so it is added at most once per
        ' response.
        ClientScript.RegisterStartupScript(Me.GetType(), "ListLoadError", "alert('The lists could not be loaded. Please try again.');", True)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs when the site changes and reloads the organization and department lists, leaving the
    ''' site and business unit lists and their selections alone.
    ''' </summary>
    Private Sub ProviderSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderSite.SelectedIndexChanged
        ' `This procedure populates Drop Down List Boxes dynamically
        Dim myCounter
        Dim bizObject
        Dim rsList As New ADODB.Recordset

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Unlike the business unit handler, an expired session is redirected here without being
        ' abandoned.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        myCounter = 0
        Dim myBusinessUnit As String = ProviderBusinessUnit.SelectedItem.Text
        Dim myCompany As String = ProviderCompany.SelectedItem.Text
        Dim mySite As String = ProviderSite.SelectedItem.Text

        ProviderOrganization.Items.Clear()
        ProviderOrganization.Items.Add(" ")
        ProviderOrganization.Items(0).Text = " "

        ProviderDepartment.Items.Clear()
        ProviderDepartment.Items.Add(" ")
        ProviderDepartment.Items(0).Text = " "

        ProviderContact.Items.Clear()
        ProviderContact.Items.Add(" ")
        ProviderContact.Items(0).Text = " "

        ' Selecting the blank site stops here, leaving organization and department with only their
        ' placeholder.
        If Not IsNothing(ProviderSite.SelectedItem) And Trim(mySite) <> "" Then
            myCounter = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' The site-or-company test is bracketed, so the business unit and site conditions
            ' apply to every row. No Value is set, so each
            ' item's value falls back to its name.
            rsList = bizObject.EAGet("Organization", "OrganizationName", "(SiteName = '" & Replace(Trim(mySite), "'", "''") & "' OR CompanyName = '" & Replace(myCompany, "'", "''") & "') and (BusinessUnitName = '" & Replace(myBusinessUnit, "'", "''") & "'OR BusinessUnitName IS NULL) AND (SiteName = '" & Replace(mySite, "'", "''") & "' OR SiteName IS NULL)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    If Not IsDBNull(rsList.Fields("OrganizationName").Value) Then
                        myCounter += 1
                        ProviderOrganization.Items.Add(rsList.Fields("OrganizationName").Value)
                        ProviderOrganization.Items(myCounter).Text = rsList.Fields("OrganizationName").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            rsList.Close()
            bizObject = Nothing

            myCounter = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Departments come from the chosen site with OrganizationID = 0, meaning those under
            ' the site but not under any organization, and their values become DepartmentID.
            rsList = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "SiteName = '" & Replace(Trim(mySite), "'", "''") & "' AND OrganizationID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    If Not IsDBNull(rsList.Fields("DepartmentName").Value) Then
                        myCounter += 1
                        ProviderDepartment.Items.Add(rsList.Fields("DepartmentName").Value)
                        ProviderDepartment.Items(myCounter).Text = rsList.Fields("DepartmentName").Value
                        ProviderDepartment.Items(myCounter).Value = rsList.Fields("DepartmentID").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            rsList.Close()
            bizObject = Nothing
        End If

        ' Focus moves on to the organization list.
        SetFocus(ProviderOrganization)
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ClientScript.RegisterStartupScript(Me.GetType(), "ListLoadError", "alert('The lists could not be loaded. Please try again.');", True)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs when the organization changes and reloads only the department list.
    ''' </summary>
    Private Sub ProviderOrganization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderOrganization.SelectedIndexChanged
        ' `This procedure populates Drop Down List Boxes dynamically
        Dim myCounter
        Dim bizObject
        Dim rsList As New ADODB.Recordset

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        myCounter = 0
        Dim myBusinessUnit As String = ProviderBusinessUnit.SelectedItem.Text
        Dim myCompany As String = ProviderCompany.SelectedItem.Text
        Dim mySite As String = ProviderSite.SelectedItem.Text
        ' The organization's text, not its value, drives the filter, so it works whether the
        ' item's value holds an ID from the business unit handler or the name from the site
        ' handler.
        Dim myOrganization As String = ProviderOrganization.SelectedItem.Text

        ProviderDepartment.Items.Clear()
        ProviderDepartment.Items.Add(" ")
        ProviderDepartment.Items(0).Text = " "

        ProviderContact.Items.Clear()
        ProviderContact.Items.Add(" ")
        ProviderContact.Items(0).Text = " "

        If Not IsNothing(ProviderOrganization.SelectedItem) And Trim(myOrganization) <> "" Then
            myCounter = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Departments match by organization name alone, and no Value is set, so each item's
            ' value is its name, unlike the ID values the other two handlers give department
            ' items.
            rsList = bizObject.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(myOrganization), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsList.EOF Then
                rsList.MoveFirst()
                While Not rsList.EOF
                    If Not IsDBNull(rsList.Fields("DepartmentName").Value) Then
                        myCounter += 1
                        ProviderDepartment.Items.Add(rsList.Fields("DepartmentName").Value)
                        ProviderDepartment.Items(myCounter).Text = rsList.Fields("DepartmentName").Value
                    End If
                    rsList.MoveNext()
                End While
            End If
            rsList.Close()
            bizObject = Nothing
        End If

        ' Focus moves to the department list, the last one this page fills.
        SetFocus(ProviderDepartment)
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ClientScript.RegisterStartupScript(Me.GetType(), "ListLoadError", "alert('The lists could not be loaded. Please try again.');", True)
        Exit Sub
    End Sub
End Class
