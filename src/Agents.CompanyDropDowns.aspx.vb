' Fills a chain of dependent drop-down lists on the agents page: Business Unit, Site, Organization
' and Department, driven by the Company and Business Unit selections. Each handler builds one SQL
' filter string and hands it, together with the table, columns and sort order, to the EAGet method
' of a late-bound object created by CreateObject. The returned DataSet's first table is copied row
' by row into a list, after a blank placeholder item. Option Strict Off lets Session values be
' compared with strings and the Object counter be used as a list index.
Option Strict Off
Imports System.Net.Mail
Imports System.Math
Imports System.Convert
Imports System.Data.SqlClient

Partial Public Class Agents
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on a Company change and reloads four lists in order, because each later query reuses
    ''' SQLWhere after the previous step has extended it.
    ''' </summary>
    Private Sub Company_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim DS As DataSet
        Dim DR As DataRow
        Dim x As Object
        Dim [myClass] As Object
        Dim SubTitle As String = ""
        Dim SQLWhere As String

        ' When Session("Tracing") is exactly "False", any runtime error jumps to ErrorTrap, which
        ' just ends the handler and leaves the lists filled as far as they got; with any other
        ' value, errors go on to the page.
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        ' A missing LoggedIn flag means the session has expired, so it is ended and the user is
        ' sent to the login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Load Business Unit drop down based on Name selected.
        If IsNothing(Company.SelectedItem) = False Then
            ' A blank company name matches rows whose CompanyID is 0 or null instead of matching
            ' by name.
            If Trim(Company.SelectedItem.Text) = "" Then
                SQLWhere = "(CompanyID = 0 or CompanyID is Null) "
            Else
                ' Single quotes are doubled so the name fits inside the quoted literal, e.g.
                ' O'Neil becomes 'O''Neil'.
                SQLWhere = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        BusinessUnit.Items.Clear()
        ' Index 0 is a blank placeholder with value 0. The counter x then tracks the last added
        ' index, so Items(x) always addresses the item just added.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            ' Arguments in order: table, column list, filter, 9999, sort, then login type, login
            ' ID and session ID from the session.
            DS = .EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", SQLWhere, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If DS.Tables(0).Rows.Count >= 1 Then
            For Each DR In DS.Tables(0).Rows
                ' Rows with a null name are skipped without advancing x, so x stays equal to the
                ' list index. For example, rows A, null and B end up at indexes 1 and 2.
                If IsDBNull(DR("BusinessUnitName")) = False Then
                    x = x + 1
                    BusinessUnit.Items.Add(DR("BusinessUnitName").ToString)
                    BusinessUnit.Items(x).Text = DR("BusinessUnitName").ToString
                    BusinessUnit.Items(x).Value = DR("BusinessUnitID").ToString
                End If
            Next
        End If
        ' The DataSet is disposed only after its values have been copied into the list items as
        ' strings.
        DS.Dispose()
        [myClass] = Nothing

        'Set SQLWhere for related dropdowns
        If IsNothing(Company.SelectedItem) = False Then
            If Trim(Company.SelectedItem.Text) = "" Then
                ' Only for a blank company, the site filter becomes "(CompanyID = 0 or CompanyID
                ' is Null)  and (BusinessUnitID = 0 or BusinessUnitID is Null)". For a named
                ' company, the name filter alone is reused by every later list.
                SQLWhere = SQLWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If

        'Load Site drop down based on Company selected
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        SiteDropDown.Items(0).Value = 0
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            DS = .EAGet("Site", "SiteID, SiteName", SQLWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If DS.Tables(0).Rows.Count > 0 Then
            For Each DR In DS.Tables(0).Rows
                If IsDBNull(DR("SiteName")) = False Then
                    x = x + 1
                    SiteDropDown.Items.Add(DR("SiteName").ToString)
                    SiteDropDown.Items(x).Text = DR("SiteName").ToString
                    SiteDropDown.Items(x).Value = DR("SiteID").ToString
                End If
            Next
        End If
        DS.Dispose()
        [myClass] = Nothing

        'Supply a default row in the drop down in case no data returned
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Set SQLWhere for related dropdowns
        If IsNothing(Company.SelectedItem) = False Then
            If Trim(Company.SelectedItem.Text) = "" Then
                ' For a blank company, this adds a third clause, so the organization query also
                ' requires an empty SiteID.
                SQLWhere = SQLWhere & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        'Load Organization drop down based on Company selected.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            DS = .EAGet("Organization", "OrganizationID, OrganizationName", SQLWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If DS.Tables(0).Rows.Count > 0 Then
            For Each DR In DS.Tables(0).Rows
                If IsDBNull(DR("OrganizationName")) = False Then
                    x = x + 1
                    Organization.Items.Add(DR("OrganizationName").ToString)
                    Organization.Items(x).Text = DR("OrganizationName").ToString
                    Organization.Items(x).Value = DR("OrganizationID").ToString
                End If
            Next
        End If
        DS.Dispose()
        [myClass] = Nothing

        'Supply a default row in the drop down in case no data returned
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Set SQLWhere for related dropdowns
        If IsNothing(Company.SelectedItem) = False Then
            If Trim(Company.SelectedItem.Text) = "" Then
                ' For a blank company, the department query carries all four empty-ID clauses.
                SQLWhere = SQLWhere & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        'Load Department drop down based on Company selected.
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            DS = .EAGet("Department", "DepartmentID, DepartmentName", SQLWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If DS.Tables(0).Rows.Count > 0 Then
            For Each DR In DS.Tables(0).Rows
                If IsDBNull(DR("DepartmentName")) = False Then
                    x = x + 1
                    Department.Items.Add(DR("DepartmentName").ToString)
                    Department.Items(x).Text = DR("DepartmentName").ToString
                    Department.Items(x).Value = DR("DepartmentID").ToString
                End If
            Next
        End If
        DS.Dispose()
        [myClass] = Nothing

        ' Focus moves to the next list in the chain, ready for the user's next pick.
        SetFocus(BusinessUnit)

        ' Exit Sub stops the normal path from falling through into the ErrorTrap label.
        Exit Sub

ErrorTrap:
    End Sub

    ''' <summary>
    ''' Runs on a Business Unit change and reloads Site, Organization and Department. All three use
    ''' one filter built from the company and business unit names, with no extra clauses between
    ''' steps.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        Dim DS As DataSet
        Dim DR As DataRow
        Dim x As Object
        Dim [myClass] As Object
        Dim BusinessUnitName As String
        Dim SQLWhere, CompanyName As String

        ' This uses the same tracing switch as the Company handler. Unlike that handler, it
        ' redirects on a lost login without abandoning the session.
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        BusinessUnitName = BusinessUnit.SelectedItem.Text
        CompanyName = Company.SelectedItem.Text

        'Load Site drop down based on Business Unit & Company selected
        SiteDropDown.Items.Clear()
        ' These placeholders get text only. A ListItem with no value set reports its Text as
        ' Value, so the blank value here is " " rather than the 0 used by the Company handler.
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "

        'Load Organization drop down based on Business Unit & Company selected
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "

        'Load Department drop down based on Business Unit & Company selected
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "

        ' Example: company Acme with business unit East gives " CompanyName = 'Acme' and
        ' BusinessUnitName = 'East'". A blank business unit leaves just the company clause.
        If Trim(Company.SelectedItem.Text) = "" Then
            SQLWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            SQLWhere = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            SQLWhere = SQLWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        'Load Site drop down based on Company selected
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            ' Only SiteName is requested, so each site item carries the name as both its text and
            ' its value.
            DS = .EAGet("Site", "SiteName", SQLWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' There is no row-count check here, because an empty table simply leaves only the
        ' placeholder.
        For Each DR In DS.Tables(0).Rows
            If IsDBNull(DR("SiteName")) = False Then
                x = x + 1
                SiteDropDown.Items.Add(DR("SiteName").ToString)
                SiteDropDown.Items(x).Text = DR("SiteName").ToString
            End If
        Next
        DS.Dispose()
        [myClass] = Nothing

        'Load Organization drop down based on Company selected
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            DS = .EAGet("Organization", "OrganizationID, OrganizationName", SQLWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        For Each DR In DS.Tables(0).Rows
            If IsDBNull(DR("OrganizationName")) = False Then
                x = x + 1
                Organization.Items.Add(DR("OrganizationName").ToString)
                Organization.Items(x).Text = DR("OrganizationName").ToString
                Organization.Items(x).Value = DR("OrganizationID").ToString
            End If
        Next
        DS.Dispose()
        [myClass] = Nothing


        'Load Department drop down based on Company selected
        x = 0
        [myClass] = CreateObject("BizClass.NET")
        With [myClass]
            DS = .EAGet("Department", "DepartmentID, DepartmentName", SQLWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        For Each DR In DS.Tables(0).Rows
            If IsDBNull(DR("DepartmentName")) = False Then
                x = x + 1
                Department.Items.Add(DR("DepartmentName").ToString)
                Department.Items(x).Text = DR("DepartmentName").ToString
                Department.Items(x).Value = DR("DepartmentID").ToString
            End If
        Next
        DS.Dispose()
        [myClass] = Nothing

        ' Focus goes to the Site list, the next level below Business Unit.
        SetFocus(SiteDropDown)

        Exit Sub

ErrorTrap:
    End Sub

End Class
