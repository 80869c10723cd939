' Fills a cascade of dropdown lists as the user narrows down from business unit to site,
' organization, department and finally the assignable contacts. Each SelectedIndexChanged handler
' reads the chosen item's text, asks the EasyAccess.biz object's EAGet for the next level's rows,
' and refills that list behind a blank first item. It also resets the lists further down, since
' their contents depended on the old choice. Every query passes the session's LoginType, LoginID
' and SessionID, so those session values must be set before any list changes.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Refills ScheduleSite with the sites of the chosen business unit, then resets Organization
    ''' and Department to a lone blank item.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' The ErrorHandler is used only when Session("Tracing") is "False". A failure
        ' there ends the handler quietly, with the lists left as far as they were filled. Any
        ' other Tracing value lets the error surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Response.Redirect with only a URL ends the response, so a timed-out session never
        ' reaches the queries below.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst = New ADODB.Recordset
        Dim lngCountSite
        Dim bizObject
        lngCountSite = 0

        Dim strBusinessUnit As String
        strBusinessUnit = Me.BusinessUnit.SelectedItem.Text

        ' A blank business unit leaves only the placeholder, text " " and value 0, in the site
        ' list.
        If Trim(strBusinessUnit) = "" Then
            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items.Item(0).Text = " "
            ScheduleSite.Items.Item(0).Value = 0
        End If


        If Not IsNothing(Me.BusinessUnit.SelectedItem) And Not Trim(strBusinessUnit) = "" Then
            Dim strText = ""
            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items.Item(0).Text = " "
            ScheduleSite.Items.Item(0).Value = 0
            lngCountSite = 0
            bizObject = CreateObject("EasyAccess.biz")

            ' Single quotes are doubled so the name stays one SQL literal, e.g. North's becomes
            ' BusinessUnitName = 'North''s'.
            rst = bizObject.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(strBusinessUnit), "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("SiteName").Value) Then
                        ' The counter rises only for rows with a name, so it always equals the
                        ' index of the item just added: the placeholder sits at 0 and the first
                        ' site at 1.
                        lngCountSite = lngCountSite + 1
                        ScheduleSite.Items.Add(rst.Fields("SiteName").Value)
                        ScheduleSite.Items.Item(lngCountSite).Text = rst.Fields("SiteName").Value
                        ScheduleSite.Items.Item(lngCountSite).Value = rst.Fields("SiteID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            bizObject = Nothing
        End If
        ' Reached on both the blank and the filled path, so organizations and departments from an
        ' earlier site never linger.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0
        Me.Department.Items.Clear()
        Me.Department.Items.Add(" ")
        Me.Department.Items.Item(0).Text = " "
        Me.Department.Items.Item(0).Value = 0
        Exit Sub


ErrorHandler:
        ' An ADO State of 0 means closed; the recordset is closed only when still open, since the
        ' failure may have come before or after the earlier Close.
        If Not rst Is Nothing AndAlso rst.State <> 0 Then rst.Close()
        bizObject = Nothing
    End Sub

    ''' <summary>
    ''' Refills Organization with the organizations of the chosen site and always resets Department.
    ''' </summary>
    Private Sub ScheduleSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScheduleSite.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim rst = New ADODB.Recordset
        Dim lngCountSite
        Dim bizObject
        lngCountSite = 0

        Dim strSite As String = ScheduleSite.SelectedItem.Text
        If Not IsNothing(ScheduleSite.SelectedItem.Text) And Not Trim(strSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items.Item(0).Text = " "
            Organization.Items.Item(0).Value = 0
            lngCountSite = 0
            bizObject = CreateObject("EasyAccess.biz")

            rst = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(strSite), "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("OrganizationName").Value) Then
                        ' Same index-tracking counter as for sites: skipped null names do not
                        ' advance it, keeping Items.Item(lngCountSite) on the new entry.
                        lngCountSite = lngCountSite + 1
                        Organization.Items.Add(rst.Fields("OrganizationName").Value)
                        Organization.Items.Item(lngCountSite).Text = rst.Fields("OrganizationName").Value
                        Organization.Items.Item(lngCountSite).Value = rst.Fields("OrganizationID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            bizObject = Nothing
        End If

        ' For a blank site the organization list becomes one item with empty text and empty value,
        ' unlike the " "/0 placeholder used on the filled path.
        If Trim(strSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(New ListItem("", ""))
        End If

        ' Departments depend on the organization, which just changed or was cleared, so they are
        ' emptied either way.
        Me.Department.Items.Clear()
        Me.Department.Items.Add(New ListItem("", ""))
        Exit Sub


ErrorHandler:
        If Not rst Is Nothing AndAlso rst.State <> 0 Then rst.Close()
        bizObject = Nothing
    End Sub

    ''' <summary>
    ''' Refills Department with the departments of the chosen organization; a blank organization
    ''' leaves one empty item.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst = New ADODB.Recordset
        Dim lngCountSite
        Dim bizObject
        lngCountSite = 0

        Dim strOrganization As String = Organization.SelectedItem.Text
        If Not IsNothing(Organization.SelectedItem.Text) And Not Trim(strOrganization) = "" Then
            Me.Department.Items.Clear()
            Me.Department.Items.Add(" ")
            Me.Department.Items.Item(0).Text = " "
            Me.Department.Items.Item(0).Value = 0
            lngCountSite = 0
            bizObject = CreateObject("EasyAccess.biz")

            rst = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(strOrganization), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("DepartmentName").Value) Then
                        lngCountSite = lngCountSite + 1
                        Me.Department.Items.Add(rst.Fields("DepartmentName").Value)
                        Me.Department.Items.Item(lngCountSite).Text = rst.Fields("DepartmentName").Value
                        Me.Department.Items.Item(lngCountSite).Value = rst.Fields("DepartmentID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            bizObject = Nothing
        End If
        If Trim(strOrganization) = "" Then
            Me.Department.Items.Clear()
            Me.Department.Items.Add(New ListItem("", ""))
        End If
        Exit Sub


ErrorHandler:
        If Not rst Is Nothing AndAlso rst.State <> 0 Then rst.Close()
        bizObject = Nothing
    End Sub

    ''' <summary>
    ''' Lists the ContactIDs that fit the company and every chosen level, refilling AssignedTo.
    ''' </summary>
    Private Sub Department_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst = New ADODB.Recordset
        Dim lngCountSite
        Dim bizObject
        lngCountSite = 0

        Dim strBusinessUnit As String = BusinessUnit.SelectedItem.Text
        Dim strCompany As String = Company.SelectedItem.Text
        Dim strSite As String = ScheduleSite.SelectedItem.Text
        Dim strOrganization As String = Organization.SelectedItem.Text
        Dim strDepartment As String = Department.SelectedItem.Text

        ' AssignedTo is cleared before the check below, so a blank department still leaves just
        ' the " " placeholder.
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items.Item(0).Text = " "
        If Not IsNothing(Me.Department.SelectedItem) And Not Trim(strDepartment) = "" Then
            lngCountSite = 0
            bizObject = CreateObject("EasyAccess.biz")

            ' A contact with NULL at a level matches any choice there, e.g. a contact with company
            ' Acme, unit North and NULL site, organization and department appears for every site
            ' under North. Only the company name is trimmed; the other names are used as selected.
            rst = bizObject.EAGet("Contact", _
            "ContactID", _
                  "CompanyName = '" & Replace(Trim(strCompany), "'", "''") & "' and (BusinessUnitName = '" & Replace(strBusinessUnit, "'", "''") & "' OR BusinessUnitName IS NULL )" _
                & "and (SiteName = '" & Replace(strSite, "'", "''") & "'OR SiteName IS NULL) and (OrganizationName = '" & Replace(strOrganization, "'", "''") & "' OR OrganizationName IS NULL) and " _
                & "(DepartmentName = '" & Replace(strDepartment, "'", "''") & "' OR DepartmentName IS NULL)" _
                , 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("ContactID").Value) Then
                        lngCountSite = lngCountSite + 1
                        ' Only the text is set; a ListItem with no value of its own reports its
                        ' text, so the ContactID serves as both.
                        AssignedTo.Items.Add(rst.Fields("ContactID").Value)
                        AssignedTo.Items.Item(lngCountSite).Text = rst.Fields("ContactID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            bizObject = Nothing
        End If

        Exit Sub

' Same cleanup as the other handlers: close an open recordset and drop the business object,
' leaving AssignedTo as far as it was filled.
ErrorHandler:
        If Not rst Is Nothing AndAlso rst.State <> 0 Then rst.Close()
        bizObject = Nothing
    End Sub

End Class
