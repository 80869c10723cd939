' Keeps a chain of cascading dropdowns in step: business unit, then ComponentSite, then
' Organization, then Department. Changing one level clears the lists below it and refills them
' from lookups on the "EasyAccess.biz" COM object's EAGet, passing the session's LoginType,
' LoginID and SessionID. Each refill puts a blank placeholder at index 0 and then adds one item
' per row, in the order EAGet returns them. Rows come in sorted by name, with the row ID as the
' item value. All filters match on the selected item's display text, not its value. After a
' refill, focus moves to the next dropdown down.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class c
    Inherits System.Web.UI.Page

    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' When Session("Tracing") is exactly "False", any runtime error jumps to Err_Handler and
        ' ends the handler, leaving the lists as far as they got; with any other value, errors
        ' surface normally.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' A session without LoggedIn is sent to the login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim Oint As Object, Obj As Object
        ' Oint holds the index of the last item added; it starts at 0 because the placeholder
        ' takes index 0.
        Oint = 0

        Dim Business As String = Me.BusinessUnit.SelectedItem.Text
        ' A blank business unit leaves ComponentSite with just the " " placeholder, value 0, and
        ' the lookups below are skipped.
        If Trim(Business) = "" Then
            ComponentSite.Items.Clear()
            ComponentSite.Items.Add(" ")
            ComponentSite.Items(0).Text = " "
            ComponentSite.Items(0).Value = 0
        End If
        If Not IsNothing(Me.BusinessUnit.SelectedItem) And Not Trim(Business) = "" Then
            Dim strSQL As String = ""
            ComponentSite.Items.Clear()
            ComponentSite.Items.Add(" ")
            ComponentSite.Items(0).Text = " "
            ComponentSite.Items(0).Value = 0

            'Load 3rd level dropdown "ComponentSite"
            Oint = 0
            ' Single quotes in the name are doubled so it stays one SQL literal: O'Neil becomes
            ' 'O''Neil'.
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(Business), "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An empty result leaves only the placeholder; the recordset is closed either way.
            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("SiteName").Value) Then
                        ' Rows with a null name are skipped without touching Oint, so it always
                        ' matches the new item's index. For example, rows A, null, B give A at
                        ' index 1 and B at index 2.
                        Oint = Oint + 1
                        ComponentSite.Items.Add(rst.Fields("SiteName").Value)
                        ComponentSite.Items(Oint).Text = rst.Fields("SiteName").Value
                        ComponentSite.Items(Oint).Value = rst.Fields("SiteID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing
        End If

        ' Organization and Department are reset on every run that gets this far, so a stale lower
        ' choice does not outlast a business unit change.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0


        'Load 4th level dropdown "Organization"
        If Not IsNothing(Me.BusinessUnit.SelectedItem) And Not Trim(Business) = "" Then
            ' SiteID=0 limits organizations to those attached directly to the business unit rather
            ' than to one of its sites.
            Oint = 0
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Organization", "OrganizationID, OrganizationName", "BusinessUnitName = '" & Replace(Trim(Business), "'", "''") & "' AND " & " SiteID=0", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("OrganizationName").Value) Then
                        Oint = Oint + 1
                        Organization.Items.Add(rst.Fields("OrganizationName").Value)
                        Organization.Items(Oint).Text = rst.Fields("OrganizationName").Value
                        Organization.Items(Oint).Value = rst.Fields("OrganizationID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing

            'Load 5th level dropdown "Department"
            Oint = 0
            ' OrganizationID = 0 AND SiteID = 0 limits departments to those attached directly to
            ' the business unit.
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Department", "DepartmentID, DepartmentName", "BusinessUnitName = '" & Replace(Trim(Business), "'", "''") & "' AND OrganizationID = 0 AND SiteID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("DepartmentName").Value) Then
                        Oint = Oint + 1
                        Department.Items.Add(rst.Fields("DepartmentName").Value)
                        Department.Items(Oint).Text = rst.Fields("DepartmentName").Value
                        Department.Items(Oint).Value = rst.Fields("DepartmentID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing
        End If

        ' Focus goes to ComponentSite even when the business unit is blank.
        SetFocus(ComponentSite)

Err_Handler:
    End Sub

    Private Sub ComponentSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComponentSite.SelectedIndexChanged
        ' Uses the same Tracing rule as the other handlers; errors end the handler at Err_Handler.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim rst As New ADODB.Recordset
        Dim Oint As Object, Obj As Object
        Oint = 0

        ' The site's display text, not its SiteID value, drives both lookups below.
        Dim CompSite As String = ComponentSite.SelectedItem.Text

        'Load 3rd level dropdown "Organization"
        If Not IsNothing(ComponentSite.SelectedItem.Text) And Not Trim(CompSite) = "" Then
            ' Organization is cleared only for a nonblank site; a blank site is handled further
            ' down.
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            Oint = 0
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(CompSite), "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("OrganizationName").Value) Then
                        Oint = Oint + 1
                        Organization.Items.Add(rst.Fields("OrganizationName").Value)
                        Organization.Items(Oint).Text = rst.Fields("OrganizationName").Value
                        Organization.Items(Oint).Value = rst.Fields("OrganizationID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing
        End If

        ' For a blank site, the Organization placeholder is an empty ListItem with value ""
        ' instead of " " with value 0.
        If Trim(CompSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(New ListItem("", ""))
        End If

        ' Department is cleared on every run that gets this far, before the optional refill, so
        ' departments from the previous site never linger. Its placeholder is always the empty ""
        ' item here.
        Department.Items.Clear()
        Department.Items.Add(New ListItem("", ""))

        'Load 4th level dropdown "Department"
        If Not IsNothing(ComponentSite.SelectedItem.Text) And Not Trim(ComponentSite.SelectedItem.Text) = "" Then
            ' OrganizationID = 0 keeps only departments attached to the site itself, not to one of
            ' its organizations.
            Oint = 0
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Department", "DepartmentID, DepartmentName", "SiteName = '" & Replace(Trim(CompSite), "'", "''") & "' AND OrganizationID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("DepartmentName").Value) Then
                        Oint = Oint + 1
                        Department.Items.Add(rst.Fields("DepartmentName").Value)
                        Department.Items(Oint).Text = rst.Fields("DepartmentName").Value
                        Department.Items(Oint).Value = rst.Fields("DepartmentID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing
        End If

        ' Focus moves to Organization whether or not a site was chosen.
        SetFocus(Organization)

Err_Handler:
    End Sub

    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim Oint As Object, Obj As Object
        Oint = 0

        Dim Organ As String = Organization.SelectedItem.Text

        ' Only Department depends on Organization, so it is the only list rebuilt here.
        If Not IsNothing(Organization.SelectedItem.Text) And Not Trim(Organ) = "" Then


            'Load 5th level dropdown "Department"
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            Oint = 0
            ' Departments are matched on organization name alone, with no business unit or site
            ' condition.
            Obj = CreateObject("EasyAccess.biz")
            'With {RecPerPg, col, sort, rest}
            rst = Obj.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(Organ), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rst.EOF Then
                rst.MoveFirst()
                Do While Not rst.EOF
                    If Not IsDBNull(rst.Fields("DepartmentName").Value) Then
                        Oint = Oint + 1
                        Department.Items.Add(rst.Fields("DepartmentName").Value)
                        Department.Items(Oint).Text = rst.Fields("DepartmentName").Value
                        Department.Items(Oint).Value = rst.Fields("DepartmentID").Value
                    End If
                    rst.MoveNext()
                Loop
            End If
            rst.Close()
            Obj = Nothing

        End If

        ' For a blank organization, Department is left with a single empty "" item.
        If Trim(Organ) = "" Then
            Department.Items.Clear()
            Department.Items.Add(New ListItem("", ""))
        End If
        SetFocus(Department)

' Normal completion also falls through to this label, which does nothing more.
Err_Handler:
    End Sub
End Class
