' Refills a chain of dependent drop-down lists (site, organization, department) whenever a
' selection higher up the chain changes. Each handler builds a filter string from the selected
' texts of the lists above it. It then queries a late-bound EasyAccess.biz component with EAGet
' and copies the returned ADODB recordset into the lists below. Option Strict Off is what lets
' those late-bound calls on an Object compile. The handlers share the page's list controls and the
' session keys Tracing, LoggedIn, LoginType and LoginID, and a separate link handler saves pending
' edits before leaving for the search page.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.Control
Imports System.Web.UI.WebControls
Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the business unit changes and rebuilds all three lower lists from scratch. The
    ''' sites, organizations and departments shown are those matching the selected company and, if
    ''' one is chosen, the business unit.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' Errors are trapped only when the session flag Tracing is "False". The handler label closes
        ' any open recordset and ends the sub, so a failed query leaves the lists partly refilled and shows no message.
        ' With any other value the error propagates.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'check we are still logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' The New instance means MyRS is never Nothing if an error occurs before the first EAGet
        ' returns, so the error handler's state check still works.
        Dim MyRS As New Recordset 'RecordSet
        Dim MyI As Object
        Dim MyMC As String 'Master condition
        Dim MyOb As Object 'Data Access
        ' MyI tracks the index of the last item added to the list being filled, starting at 0
        ' because index 0 holds the blank entry.
        MyI = 0 'Record Counter
        Dim MyBusinessUnitName As String
        Dim MyCompanyName As String
        MyBusinessUnitName = BusinessUnit.SelectedItem.Text
        MyCompanyName = Company.SelectedItem.Text

        ' Each list is cleared and given a blank first item, so an empty choice is always
        ' available and data rows start at index 1. The site list's items get no explicit Value,
        ' so each Value equals its text.
        ImpactedAreaSite.Items.Clear()

        ImpactedAreaSite.Items.Add(New ListItem(" "))
        ImpactedAreaSite.Items(0).Text = " "
        Organization.Items.Clear()

        Organization.Items.Add(New ListItem(" "))
        Organization.Items(0).Text = " "
        Department.Items.Clear()

        Department.Items.Add(New ListItem(" "))
        Department.Items(0).Text = " "

        ' A blank company selects rows that have no company (ID 0 or Null), not every company.
        ' Single quotes in names are doubled before being put in the string, so O'Neil becomes
        ' CompanyName = 'O''Neil'.
        If Trim(Company.SelectedItem.Text) = "" Then
            MyMC = " (CompanyID = 0 or CompanyID is Null) "
        Else
            MyMC = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank business unit adds no condition here, so every site, organization and department
        ' of the company is listed. The other two handlers instead restrict a blank business unit
        ' to rows without one.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            MyMC = MyMC & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        ' EAGet receives the table, the field list, the filter, a row limit of 9999, the sort
        ' order, and the caller's login type, login ID and session ID. The same filter MyMC is
        ' reused for all three tables, so each table must have the columns it names.
        MyRS = MyOb.EAGet("Site", "SiteName", MyMC, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                ' Rows with a Null name are skipped without incrementing MyI, which keeps MyI
                ' equal to the new item's index. For example, names A, Null, B become items 1 and
                ' 2.
                If Not IsDBNull(MyRS.Fields("SiteName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    ImpactedAreaSite.Items.Add(New ListItem(MyRS.Fields("SiteName").Value))
                    ImpactedAreaSite.Items(MyI).Text = MyRS.Fields("SiteName").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        ' The recordset is closed before MyRS is reassigned to the next query's result.
        MyRS.Close()
        MyOb = Nothing

        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        MyRS = MyOb.EAGet("Organization", "OrganizationID, OrganizationName", MyMC, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                If Not IsDBNull(MyRS.Fields("OrganizationName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    Organization.Items.Add(New ListItem(MyRS.Fields("OrganizationName").Value))
                    Organization.Items(MyI).Text = MyRS.Fields("OrganizationName").Value
                    ' Text shows the name, while Value carries the organization ID that later code
                    ' can read from the selected item.
                    Organization.Items(MyI).Value = MyRS.Fields("OrganizationID").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        MyRS.Close()
        MyOb = Nothing

        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        MyRS = MyOb.EAGet("Department", "DepartmentID, DepartmentName", MyMC, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                If Not IsDBNull(MyRS.Fields("DepartmentName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    Department.Items.Add(New ListItem(MyRS.Fields("DepartmentName").Value))
                    Department.Items(MyI).Text = MyRS.Fields("DepartmentName").Value
                    Department.Items(MyI).Value = MyRS.Fields("DepartmentID").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        MyRS.Close()
        MyOb = Nothing
        Exit Sub
ErrorHandler:
        ' The open-state bit is tested before closing because the error may have happened before a
        ' query opened the recordset or after it was already closed.
        If Not MyRS Is Nothing AndAlso (MyRS.State And ObjectStateEnum.adStateOpen) <> 0 Then MyRS.Close()
        MyOb = Nothing
    End Sub

    ''' <summary>
    ''' Runs when the site changes and rebuilds only the organization and department lists, leaving
    ''' the business unit and site selections in place. Each blank level above is matched to rows
    ''' that lack that level, and a chosen site adds a SiteName condition.
    ''' </summary>
    Private Sub ImpactedAreaSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreaSite.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'check we are still logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim MyRS As New Recordset 'RecordSet
        Dim MyI As Object
        Dim MyMC As String 'Master condition
        Dim MyOb As Object 'Data Access
        MyI = 0 'Record Counter
        If Trim(Company.SelectedItem.Text) = "" Then
            MyMC = " (CompanyID = 0 or CompanyID is Null) "
        Else
            MyMC = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            MyMC = MyMC & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            MyMC = MyMC & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
            MyMC = MyMC & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
        End If

        Organization.Items.Clear()

        Organization.Items.Add(New ListItem(" "))
        Organization.Items(0).Text = " "
        ' The blank organization entry is given the value 0, so an empty choice reads as ID 0.
        Organization.Items(0).Value = 0
        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        MyRS = MyOb.EAGet("Organization", "OrganizationID, OrganizationName", MyMC, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                If Not IsDBNull(MyRS.Fields("OrganizationName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    Organization.Items.Add(New ListItem(MyRS.Fields("OrganizationName").Value))
                    Organization.Items(MyI).Text = MyRS.Fields("OrganizationName").Value
                    Organization.Items(MyI).Value = MyRS.Fields("OrganizationID").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        MyRS.Close()
        MyOb = Nothing

        Department.Items.Clear()
        ' The blank department entry here has an empty text and an empty value, unlike the blank
        ' with text " " and value 0 used in the organization handler.
        Department.Items.Add(New ListItem("", ""))
        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        MyRS = MyOb.EAGet("Department", "DepartmentID, DepartmentName", MyMC, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                If Not IsDBNull(MyRS.Fields("DepartmentName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    Department.Items.Add(New ListItem(MyRS.Fields("DepartmentName").Value))
                    Department.Items(MyI).Text = MyRS.Fields("DepartmentName").Value
                    Department.Items(MyI).Value = MyRS.Fields("DepartmentID").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        MyRS.Close()
        MyOb = Nothing
        Exit Sub
ErrorHandler:
        If Not MyRS Is Nothing AndAlso (MyRS.State And ObjectStateEnum.adStateOpen) <> 0 Then MyRS.Close()
        MyOb = Nothing
    End Sub
    ''' <summary>
    ''' Runs when the organization changes and refills only the department list. The filter uses all
    ''' four levels above it: company, business unit, site and organization.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'check we are still logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim MyRS As New Recordset 'RecordSet
        Dim MyI As Object
        Dim MyMC 'Master condition
        Dim MyOb As Object 'Data Access
        MyI = 0 'Record Counter
        If Trim(Company.SelectedItem.Text) = "" Then
            MyMC = " (CompanyID = 0 or CompanyID is Null) "
        Else
            MyMC = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            MyMC = MyMC & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            MyMC = MyMC & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank site restricts departments to rows with no site (SiteID 0 or Null).
        If Trim(ImpactedAreaSite.SelectedItem.Text) = "" Then
            MyMC = MyMC & " and (SiteID = 0 or SiteID is Null) "
        Else
            MyMC = MyMC & " and SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Only a chosen organization narrows the filter; a blank one adds nothing, so all
        ' departments matching the upper levels are listed.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            MyMC = MyMC & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        Department.Items.Clear()

        Department.Items.Add(New ListItem(" "))
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        MyI = 0
        'get the dss from the data access service 
        MyOb = CreateObject("EasyAccess.biz")
        MyRS = MyOb.EAGet("Department", "DepartmentID, DepartmentName", MyMC, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not MyRS.EOF Then
            MyRS.MoveFirst()
            'now loop into the dss

            Do Until MyRS.EOF
                If Not IsDBNull(MyRS.Fields("DepartmentName").Value) Then
                    MyI = MyI + 1 'Increment Record Counter
                    Department.Items.Add(New ListItem(MyRS.Fields("DepartmentName").Value))
                    Department.Items(MyI).Text = MyRS.Fields("DepartmentName").Value
                    Department.Items(MyI).Value = MyRS.Fields("DepartmentID").Value
                End If
                MyRS.MoveNext()
            Loop
        End If
        MyRS.Close()
        MyOb = Nothing
        Exit Sub
ErrorHandler:
        If Not MyRS Is Nothing AndAlso (MyRS.State And ObjectStateEnum.adStateOpen) <> 0 Then MyRS.Close()
        MyOb = Nothing
    End Sub
    ''' <summary>
    ''' Saves any pending edits before leaving, so unsaved changes are written before the page is
    ''' abandoned.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        ' Removes the OpenChangeRedirect session entry, then stores "True" under the key written
        ' on the next line.
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangetRedirect", "True")
        ' Response.Redirect(url) ends the current request, so the Exit Sub below is not reached in
        ' normal flow.
        Response.Redirect("ChangeSearch.aspx")
        Exit Sub
ErrorHandler:
        ' Unlike the list handlers, which swallow failures, this rethrows the trapped error as an
        ' exception so it still reaches the caller.
        Throw Err.GetException()
    End Sub

End Class
