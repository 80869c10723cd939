' Handles the navigation buttons and the cascading business unit, site, organization, department
' and contact dropdowns of the change page. Each navigation handler calls SaveDirtyData before
' redirecting, so that work finishes before the request ends. The two SelectedIndexChanged
' handlers reset the dependent lists to a single blank item. They then build a SQL filter from the
' current company, business unit and site selections and refill each list from recordsets returned
' by EasyAccess.biz's EAGet. Error trapping is armed only when Session("Tracing") equals "False";
' otherwise errors propagate to the page.
Imports System
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shares the pattern of the other navigation handlers: SaveDirtyData first, then the redirect.
    ''' On a trapped error it jumps to PROC_ERR and exits without logging or redirecting.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only the exact string "False" arms the handler; any other value, including a missing
        ' session entry, leaves errors unhandled.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Must come before Response.Redirect, because the redirect ends the request and nothing
        ' after it runs.
        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")

PROC_EXIT:
        Exit Sub

' Errors here are swallowed silently and the user stays on the page.
PROC_ERR:
        'H31
        GoTo PROC_EXIT

    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        ' Same trap-and-exit pattern as the other navigation handlers, but it goes to the console
        ' page.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        'H32
        GoTo PROC_EXIT

    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' SaveDirtyData runs before leaving for the impacted areas page.
        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        'H30
        GoTo PROC_EXIT

    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Redirects to the same audit page as AuditButton_Click, via the Audit control's click
        ' event.
        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        'H30
        GoTo PROC_EXIT

    End Sub

    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' A missing LoggedIn session value means the session expired, so the user is sent to the
        ' login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Temp As Object
        Dim TempObject As Object
        Dim rsTemp As New ADODB.Recordset
        Dim l As ListItem
        Dim TempCriteria As String

        Temp = 0

        Dim BusUnit As String
        Dim Company As String
        Dim Reporter As String
        Dim Site As String
        Dim OrganizationName As String
        Dim DepartmentName As String

        BusUnit = Me.BusinessUnit.SelectedItem.text
        Company = CompanyDropDownList.SelectedItem.Text

        ' Each dependent list is reset to one blank item at index 0, so the loops below place
        ' database rows at index 1 and up.
        SiteDropDown.Items.Clear()       'H10.2
        SiteDropDown.Items.Add(" ")       'H10.2
        SiteDropDown.Items(0).Text = " "      'H10.2

        Organization.Items.Clear()       'H10.2
        Organization.Items.Add(" ")       'H10.2
        Organization.Items(0).Text = " "      'H10.2

        Me.Department.Items.Clear()       'H10.2
        Me.Department.Items.Add(" ")       'H10.2
        Me.Department.Items(0).Text = " "      'H10.2

        ' A blank company matches rows whose CompanyID is 0 or null. Otherwise it matches by name,
        ' with single quotes doubled so a name like O'Neil becomes 'O''Neil' inside the SQL
        ' literal.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then '0
            TempCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            TempCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank business unit adds no condition, so sites, organizations and departments for
        ' every business unit of the company are listed. The site handler instead restricts a
        ' blank unit to ID 0 or null.
        If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then '0
            TempCriteria = TempCriteria & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        Temp = 0
        TempObject = CreateObject("EasyAccess.biz")
        ' Passes EAGet the table, the column list, the shared filter, 9999, the sort order and the
        ' caller's login type, login ID and session ID.
        rsTemp = TempObject.EAGet("Site", "SiteName", TempCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsTemp.EOF Then
            rsTemp.MoveFirst()
            While rsTemp.EOF <> True
                ' Rows with a null name are skipped without advancing Temp, so Temp always equals
                ' the index of the item just added. For example, rows "A", null, "B" land at
                ' indexes 1 and 2.
                If IsDBNull(rsTemp.Fields("SiteName").Value) Then
                Else
                    Temp = Temp + 1
                    Me.SiteDropDown.Items.Add(rsTemp.Fields("SiteName").Value)
                    Me.SiteDropDown.Items(Temp).Text = rsTemp.Fields("SiteName").Value
                End If
                rsTemp.MoveNext()
            End While
        End If
        ' The recordset is closed and the object released before the same variables are reused for
        ' the next query.
        rsTemp.Close()
        TempObject = Nothing

        Temp = 0
        TempObject = CreateObject("EasyAccess.biz")
        rsTemp = TempObject.EAGet("Organization", "OrganizationID, OrganizationName", TempCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsTemp.EOF Then
            rsTemp.MoveFirst()
            While rsTemp.EOF <> True
                If IsDBNull(rsTemp.Fields("OrganizationName").Value) Then
                Else
                    Temp = Temp + 1
                    Me.Organization.Items.Add(rsTemp.Fields("OrganizationName").Value)
                    Me.Organization.Items(Temp).Text = rsTemp.Fields("OrganizationName").Value
                    ' The item text shows the name while the value carries the ID, so postbacks
                    ' read the ID from the selection.
                    Me.Organization.Items(Temp).Value = rsTemp.Fields("OrganizationID").Value
                End If
                rsTemp.MoveNext()
            End While
        End If
        rsTemp.Close()
        TempObject = Nothing

        Temp = 0
        TempObject = CreateObject("EasyAccess.biz")
        rsTemp = TempObject.EAGet("Department", "DepartmentID, DepartmentName", TempCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsTemp.EOF Then
            rsTemp.MoveFirst()
            While rsTemp.EOF <> True
                If IsDBNull(rsTemp.Fields("DepartmentName").Value) Then
                Else
                    Temp = Temp + 1
                    Me.Department.Items.Add(rsTemp.Fields("DepartmentName").Value)
                    Me.Department.Items(Temp).Text = rsTemp.Fields("DepartmentName").Value
                    Me.Department.Items(Temp).Value = rsTemp.Fields("DepartmentID").Value
                End If
                rsTemp.MoveNext()
            End While
        End If
        rsTemp.Close()
        TempObject = Nothing

        ' These read the selections after the lists were rebuilt, so the site, organization and
        ' department values reflect the refilled lists rather than the user's earlier picks.
        BusUnit = BusinessUnit.SelectedItem.text
        Company = CompanyDropDownList.SelectedItem.Text
        Site = SiteDropDown.SelectedItem.Text
        OrganizationName = Organization.SelectedItem.Text
        DepartmentName = Me.Department.SelectedItem.Text

        ' The contact list is cleared every time, even when the block below does not refill it.
        ContactID.Items.Clear()       'H10.2
        ContactID.Items.Add(" ")       'H10.2
        ContactID.Items(0).Text = " "      'H10.2

        ' Contacts load only when a department with non-blank text is selected. Trim turns the
        ' blank " " item into "", so that item does not count.
        If Not IsNothing(Me.Department.SelectedItem) And Trim(DepartmentName) <> "" Then
            Temp = 0
            TempObject = CreateObject("EasyAccess.biz")
            ' The contact filter uses only company and business unit, and it also admits contacts
            ' with no business unit. Site, organization and department do not narrow it.
            rsTemp = TempObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Trim(Company), "'", "''") & "' and (BusinessUnitName = '" & Replace(BusUnit, "'", "''") & "' OR BusinessUnitName IS NULL )", 9999,
    "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsTemp.EOF Then
                rsTemp.MoveFirst()
                While rsTemp.EOF <> True
                    If IsDBNull(rsTemp.Fields("ContactID").Value) Then
                    Else
                        Temp = Temp + 1
                        Me.ContactID.Items.Add(rsTemp.Fields("ContactID").Value)
                        Me.ContactID.Items(Temp).Text = rsTemp.Fields("ContactID").Value
                    End If
                    rsTemp.MoveNext()
                End While
            End If
            rsTemp.Close()
            TempObject = Nothing
        End If
        ' Focus moves to the site list, the next step in the cascade.
        SetFocus(SiteDropDown)

PROC_EXIT:
        Exit Sub

PROC_ERR:
        'H33
        Call LogError("Biz.Change.BusinessUnit_SelectedIndexChanged", Err.Description, Err.Number)
        GoTo PROC_EXIT

    End Sub

    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim Temp As Object
        Dim TempObject As Object
        Dim rsTemp As New ADODB.Recordset
        Dim l As ListItem
        Dim TempCriteria As String

        Temp = 0

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then '0
            TempCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            TempCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Unlike the business unit handler, a blank business unit here restricts rows to
        ' BusinessUnitID 0 or null.
        If Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then '0
            TempCriteria = TempCriteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            TempCriteria = TempCriteria & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' The site condition is added only when a site is chosen. A blank site leaves
        ' organizations and departments filtered by company and business unit alone.
        If Trim(Me.SiteDropDown.SelectedItem.Text) <> "" Then '0
            TempCriteria = TempCriteria & " and SiteName = '" & Replace(Me.SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If

        'H10.2
        Me.Organization.Items.Clear()
        Me.Organization.Items.Add(" ")
        Me.Organization.Items(0).Text = " "
        ' The blank organization item gets value 0, so an unselected organization posts back 0
        ' rather than a blank.
        Me.Organization.Items(0).Value = 0

        Temp = 0
        TempObject = CreateObject("EasyAccess.biz")
        rsTemp = TempObject.EAGet("Organization", "OrganizationID, OrganizationName", TempCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsTemp.EOF Then
            rsTemp.MoveFirst()
            While rsTemp.EOF <> True
                If IsDBNull(rsTemp.Fields("OrganizationName").Value) Then
                Else
                    Temp = Temp + 1
                    Me.Organization.Items.Add(rsTemp.Fields("OrganizationName").Value)
                    Me.Organization.Items(Temp).Text = rsTemp.Fields("OrganizationName").Value
                    Me.Organization.Items(Temp).Value = rsTemp.Fields("OrganizationID").Value
                End If
                rsTemp.MoveNext()
            End While
        End If
        rsTemp.Close()
        TempObject = Nothing

        Me.Department.Items.Clear()
        ' The department placeholder here has empty text and value, unlike the " " placeholder
        ' used in the business unit handler.
        Me.Department.Items.Add(New ListItem("", ""))
        Temp = 0
        TempObject = CreateObject("EasyAccess.biz")
        rsTemp = TempObject.EAGet("Department", "DepartmentID, DepartmentName", TempCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsTemp.EOF Then
            rsTemp.MoveFirst()
            While rsTemp.EOF <> True
                If IsDBNull(rsTemp.Fields("DepartmentName").Value) Then
                Else
                    Temp = Temp + 1
                    Me.Department.Items.Add(rsTemp.Fields("DepartmentName").Value)
                    Me.Department.Items(Temp).Text = rsTemp.Fields("DepartmentName").Value
                    Me.Department.Items(Temp).Value = rsTemp.Fields("DepartmentID").Value
                End If
                rsTemp.MoveNext()
            End While
        End If
        rsTemp.Close()
        TempObject = Nothing

        ' Focus moves on to the organization list, the next dependent choice.
        SetFocus(Organization)

PROC_EXIT:
        Exit Sub

' Errors are swallowed without logging, so the lists may be left partly filled.
PROC_ERR:
        'H34
        GoTo PROC_EXIT

    End Sub
End Class
