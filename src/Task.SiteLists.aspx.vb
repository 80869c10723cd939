' Handles the task page's navigation buttons and its cascading Site, Organization and Department
' lists. Each navigation handler calls SaveDirtyData first, then sets a session flag for the
' target page, then redirects. BusinessUnit_SelectedIndexChanged rebuilds all three lists from the
' chosen company and business unit. TaskSite_SelectedIndexChanged then narrows Organization and
' Department by the chosen site. Each list is filled from a recordset returned by EAGet on a
' late-bound EasyAccess.biz object. Unless Session("Tracing") is "False", no error handler is
' installed, so errors propagate instead of being swallowed by the empty ErrorHandler labels.
Option Strict Off

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports Microsoft.Reporting
Imports Microsoft.Reporting.WebForms


Partial Public Class Task
    Inherits System.Web.UI.Page

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click

        ' When tracing is off, any runtime error jumps to the empty label at the end, and the
        ' click silently does nothing.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Pending edits are saved before leaving, because the redirect ends this request and
        ' unsaved changes would be lost.
        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        ' The worklog page receives JustLoggedIn as "True"; the other tab buttons below set the
        ' same flag for their own pages.
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("TaskWorklog.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("TaskAssociations.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("TaskAttachments.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("TaskAudit.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("ChangeConsole.aspx")

        Exit Sub
ErrorHandler:
    End Sub


    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        ' Sets OpenTaskRedirect to "True" for TaskSearch.aspx, the same as TaskRequests_Click
        ' does.
        Session.Remove("OpenTaskRedirect")
        Session.Add("OpenTaskRedirect", "True")

        Response.Redirect("TaskSearch.aspx")
ErrorHandler:
    End Sub


    Private Sub TaskRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("OpenTaskRedirect")
        Session.Add("OpenTaskRedirect", "True")
        ' Unlike LinkButton2_Click, this also drops the stored TaskSearchDatagridPage, so the
        ' search page will not find a saved grid page.
        Session.Remove("TaskSearchDatagridPage")

        Response.Redirect("TaskSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Only this handler checks for an expired session; it sends the user to the login page
        ' with SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim rsValue As New ADODB.Recordset
        Dim rsTempValue As Object
        Dim i As Object
        Dim FilterText As String
        Dim tempBusinessUnit As String
        Dim tempCompanyID As String

        i = 0


        tempBusinessUnit = BusinessUnit.SelectedItem.Text
        tempCompanyID = CompanyDropDownList.SelectedItem.Text
        ' All three dependent lists are cleared because a new business unit invalidates every
        ' site, organization and department choice below it.
        TaskSite.Items.Clear()
        ' A blank item is kept at index 0, so i starts at 0 and is incremented before each add; i
        ' then always equals the index of the item just added.
        TaskSite.Items.Add(" ")
        TaskSite.Items.Item(0).Text = " "
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "

        ' A blank company matches only rows with no company (CompanyID 0 or Null); otherwise rows
        ' are matched by name, with single quotes doubled, so O'Neil becomes 'O''Neil'.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            FilterText = " (CompanyID = 0 or CompanyID is Null) "
        Else
            FilterText = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank business unit adds no clause here, so all business units of the company match;
        ' TaskSite_SelectedIndexChanged instead restricts to rows without a business unit.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            FilterText = FilterText & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        i = 0
        rsTempValue = CreateObject("EasyAccess.biz")
        ' The same FilterText is reused for the Site, Organization and Department queries, so all
        ' three tables are filtered by the same company and business unit columns.
        rsValue = rsTempValue.EAGet("Site", "SiteName", FilterText, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsValue.EOF Then
            rsValue.MoveFirst()
            Do While Not rsValue.EOF()
                ' Rows with a null name are skipped without advancing i. For example, with three
                ' rows whose second name is null, the items land at indexes 1 and 2.
                If Not IsDBNull(rsValue("SiteName").Value) Then
                    i = i + 1
                    ' Adding the name as a string makes it both the text and the value, so site
                    ' items carry no ID.
                    TaskSite.Items.Add(rsValue("SiteName").Value)
                    TaskSite.Items.Item(i).Text = rsValue("SiteName").Value
                End If
                rsValue.MoveNext()
            Loop
        End If
        ' The recordset is closed and the business object released before both variables are
        ' reused for the next list.
        rsValue.Close()
        rsTempValue = Nothing

        i = 0
        rsTempValue = CreateObject("EasyAccess.biz")
        rsValue = rsTempValue.EAGet("Organization", "OrganizationID, OrganizationName", FilterText, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsValue.EOF Then
            rsValue.MoveFirst()
            Do While Not rsValue.EOF()
                If Not IsDBNull(rsValue("OrganizationName").Value) Then
                    i = i + 1
                    Organization.Items.Add(rsValue("OrganizationName").Value)
                    Organization.Items.Item(i).Text = rsValue("OrganizationName").Value
                    ' The item value holds the ID while the text shows the name, so later code can
                    ' read the selected ID.
                    Organization.Items.Item(i).Value = rsValue("OrganizationID").Value
                End If
                rsValue.MoveNext()
            Loop
        End If
        rsValue.Close()
        rsTempValue = Nothing

        i = 0
        rsTempValue = CreateObject("EasyAccess.biz")
        rsValue = rsTempValue.EAGet("Department", "DepartmentID, DepartmentName", FilterText, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsValue.EOF Then
            rsValue.MoveFirst()
            Do While Not rsValue.EOF()
                If Not IsDBNull(rsValue("DepartmentName").Value) Then
                    i = i + 1
                    Department.Items.Add(rsValue("DepartmentName").Value)
                    Department.Items.Item(i).Text = rsValue("DepartmentName").Value
                    Department.Items.Item(i).Value = rsValue("DepartmentID").Value
                End If
                rsValue.MoveNext()
            Loop
        End If
        rsValue.Close()
        rsTempValue = Nothing

        ' Focus moves to the next list in the cascade.
        SetFocus(TaskSite)

        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Narrows Organization and Department to the selected site. The Site list itself is left
    ''' unchanged, so the current site selection stays.
    ''' </summary>
    Private Sub TaskSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSite.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim rsValue As New ADODB.Recordset
        Dim bizObject As Object
        Dim i As Object
        Dim FilterText As String

        i = 0


        ' get organization
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            FilterText = " (CompanyID = 0 or CompanyID is Null) "
        Else
            FilterText = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            ' Here a blank business unit matches only rows whose BusinessUnitID is 0 or Null, not
            ' every business unit.
            FilterText = FilterText & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            FilterText = FilterText & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank site adds no site clause, so organizations and departments are filtered only by
        ' company and business unit.
        If Trim(TaskSite.SelectedItem.Text) <> "" Then
            FilterText = FilterText & " and SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
        End If

        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        ' The organization placeholder gets value 0, while the department placeholder below gets
        ' an empty value.
        Organization.Items.Item(0).Value = 0

        i = 0
        bizObject = CreateObject("EasyAccess.biz")
        rsValue = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", FilterText, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsValue.EOF Then
            rsValue.MoveFirst()
            Do While Not rsValue.EOF()
                If Not IsDBNull(rsValue("OrganizationName").Value) Then
                    i = i + 1
                    Organization.Items.Add(rsValue("OrganizationName").Value)
                    Organization.Items.Item(i).Text = rsValue("OrganizationName").Value
                    Organization.Items.Item(i).Value = rsValue("OrganizationID").Value
                End If
                rsValue.MoveNext()
            Loop
        End If
        rsValue.Close()
        bizObject = Nothing

        Department.Items.Clear()
        ' The placeholder is added with empty text and value, so department items again start at
        ' index 1, matching i.
        Department.Items.Add(New ListItem("", ""))

        i = 0
        bizObject = CreateObject("EasyAccess.biz")
        rsValue = bizObject.EAGet("Department", "DepartmentID, DepartmentName", FilterText, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsValue.EOF Then
            rsValue.MoveFirst()
            Do While Not rsValue.EOF()
                If Not IsDBNull(rsValue("DepartmentName").Value) Then
                    i = i + 1
                    Department.Items.Add(rsValue("DepartmentName").Value)
                    Department.Items.Item(i).Text = rsValue("DepartmentName").Value
                    Department.Items.Item(i).Value = rsValue("DepartmentID").Value
                End If
                rsValue.MoveNext()
            Loop
        End If
        rsValue.Close()
        bizObject = Nothing


        ' Focus moves to Organization, the next list after Site.
        SetFocus(Organization)

        Exit Sub
ErrorHandler:


    End Sub


End Class
