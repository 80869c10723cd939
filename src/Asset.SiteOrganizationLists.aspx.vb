' Rebuilds the page's cascading dropdowns when the user picks a site or an organization. Each
' handler turns the current Company, BusinessUnit, Site and (for the second) Organization
' selections into one SQL-style criteria string. That string is reused for every child list the
' handler refills. Rows come through the late-bound "EasyAccess.biz" object's EAGet, which
' receives the session's LoginType, LoginID and SessionID with each query. The Site handler
' refills Organization, Department and AssignedTo, and the Organization handler refills Department
' and AssignedTo, so changing a parent discards any child selection except the current assignee.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports ADODB
Imports Microsoft.VisualBasic
Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub AssetSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetSite.SelectedIndexChanged
        ' When Session("Tracing") is "False", any runtime error jumps to BarErrorHandler, which
        ' just ends the sub and leaves the lists as far as they were filled; otherwise errors
        ' surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo BarErrorHandler
        End If

        Dim AssignedTo_Text As String

        Dim rs As New ADODB.Recordset
        Dim rsRecordCount As Object
        Dim bizObject As Object
        Dim sCriteria As String
        Dim LastContactID As String

        rsRecordCount = 0

        ' A blank company restricts rows to those with no company (ID 0 or Null); otherwise it
        ' matches by name, doubling quotes so a name like O'Neil becomes 'O''Neil' inside the
        ' literal.
        If Trim(Company.SelectedItem.Text) = "" Then
            sCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            sCriteria = " CompanyName = " & "'" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            sCriteria = sCriteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            sCriteria = sCriteria & " and BusinessUnitName = " & "'" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank site adds no site condition here, so every site under the company and business
        ' unit matches; the Organization handler instead restricts a blank site to SiteID 0 or
        ' Null.
        If Trim(AssetSite.SelectedItem.Text) <> "" Then
            sCriteria = sCriteria & " and SiteName = " & "'" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Fill the Organization List
        Organization.Items.Clear()
        ' The placeholder at index 0 makes the counter double as the item index: the nth non-null
        ' row is added at index n, which the Text/Value assignments below rely on.
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0

        rsRecordCount = 0
        bizObject = CreateObject("EasyAccess.biz")
        ' Arguments are table, column list, criteria, a row cap of 9999, sort order, then the
        ' caller's session identity.
        rs = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", sCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                ' Rows with a Null name are skipped without bumping the counter, so later rows
                ' still land on the right index.
                If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                    rsRecordCount += 1
                    Me.Organization.Items.Add(rs.Fields.Item("OrganizationName").Value)
                    Me.Organization.Items.Item(rsRecordCount).Text = rs.Fields.Item("OrganizationName").Value
                    Me.Organization.Items.Item(rsRecordCount).Value = rs.Fields.Item("OrganizationID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        bizObject = Nothing

        ' Fill the Department List
        Me.Department.Items.Clear()
        ' Unlike the Organization placeholder, this blank Department entry carries an empty value
        ' rather than 0.
        Me.Department.Items.Add(New ListItem("", ""))

        rsRecordCount = 0
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("Department", "DepartmentID, DepartmentName", sCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                    rsRecordCount += 1
                    Me.Department.Items.Add(rs.Fields.Item("DepartmentName").Value)
                    Me.Department.Items.Item(rsRecordCount).Text = rs.Fields.Item("DepartmentName").Value
                    Me.Department.Items.Item(rsRecordCount).Value = rs.Fields.Item("DepartmentID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        bizObject = Nothing

        ' Fill the Contacts List
        If Not IsNothing(AssetSite.SelectedItem) Then
            ' The current assignee's text is kept and re-added first, so refreshing the list does
            ' not lose an existing assignment.
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    AssignedTo_Text = AssignedTo.SelectedItem.Text
                End If
            End If
            AssignedTo.Items.Clear()
            If Trim(AssignedTo_Text) <> "" Then
                AssignedTo.Items.Add(AssignedTo_Text)
            End If
            ' A blank entry follows the kept assignee, or sits alone at the top when there was
            ' none.
            AssignedTo.Items.Add("")

            bizObject = CreateObject("EasyAccess.biz")
            ' The criteria here carry no organization condition, so contacts for the whole site
            ' (or company and unit) are listed.
            rs = bizObject.EAGet("Contact", "ContactID", sCriteria, 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            ' The loop test also covers an empty recordset, where MoveFirst was skipped.
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    ' Rows are sorted by ContactID, so repeats are adjacent and comparing with the
                    ' previous ID drops them; the kept assignee is also skipped to avoid listing
                    ' it twice. Example: IDs 5, 5, 7 with kept "7" adds only 5.
                    If LastContactID <> rs.Fields("ContactID").Value AndAlso CType(rs.Fields("ContactID").Value, String) <> AssignedTo_Text Then
                        AssignedTo.Items.Add(rs.Fields.Item("ContactID").Value)
                    End If
                    LastContactID = rs.Fields.Item("ContactID").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
        End If

        ' Focus moves to the next dropdown in the cascade.
        SetFocus(Organization)

        Exit Sub
' Target of the On Error jump; falling here simply exits.
BarErrorHandler:
    End Sub

    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo BarErrorHandler
        End If

        ' A lost session sends the user to the login page, flagged as a timeout, before any list
        ' is touched.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AssignedTo_Text As String

        Dim rs As New ADODB.Recordset
        Dim rsRecordCount As Object
        Dim bizObject As Object
        Dim sCriteria As Object
        Dim LastContactID As String

        rsRecordCount = 0

        If Trim(Company.SelectedItem.Text) = "" Then
            sCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            sCriteria = " CompanyName = " & "'" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            sCriteria = sCriteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            sCriteria = sCriteria & " and BusinessUnitName = " & "'" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Here a blank site means "no site" (ID 0 or Null), not "any site".
        If Trim(AssetSite.SelectedItem.Text) = "" Then
            sCriteria = sCriteria & " and (SiteID = 0 or SiteID is Null) "
        Else
            sCriteria = sCriteria & " and SiteName = " & "'" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
        End If

        ' The organization condition is added only when one is chosen, narrowing both the
        ' Department and Contact queries below.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            sCriteria = sCriteria & " and OrganizationName = " & "'" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Fill the Department List
        Me.Department.Items.Clear()
        ' This placeholder uses value 0 and keeps index alignment with the counter in the loop
        ' below.
        Me.Department.Items.Add(" ")
        Me.Department.Items.Item(0).Text = " "
        Me.Department.Items.Item(0).Value = 0

        rsRecordCount = 0
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("Department", "DepartmentID, DepartmentName", sCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                    rsRecordCount += 1
                    Me.Department.Items.Add(rs.Fields.Item("DepartmentName").Value)
                    Me.Department.Items.Item(rsRecordCount).Text = rs.Fields.Item("DepartmentName").Value
                    Me.Department.Items.Item(rsRecordCount).Value = rs.Fields.Item("DepartmentID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        bizObject = Nothing

        ' Fill the Contacts List
        If Not IsNothing(Organization.SelectedItem) Then
            ' Same assignee-preserving rebuild as in the Site handler, but the contact query now
            ' also filters by organization.
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    AssignedTo_Text = AssignedTo.SelectedItem.Text
                End If
            End If
            AssignedTo.Items.Clear()
            If Trim(AssignedTo_Text) <> "" Then
                AssignedTo.Items.Add(AssignedTo_Text)
            End If
            AssignedTo.Items.Add("")

            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.EAGet("Contact", "ContactID", sCriteria, 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    ' Consecutive duplicate IDs and the kept assignee are skipped, as in the Site
                    ' handler.
                    If LastContactID <> rs.Fields("ContactID").Value AndAlso CType(rs.Fields("ContactID").Value, String) <> AssignedTo_Text Then
                        AssignedTo.Items.Add(rs.Fields.Item("ContactID").Value)
                    End If
                    LastContactID = rs.Fields.Item("ContactID").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
        End If

        ' After an organization change the cascade continues at Department.
        SetFocus(Department)

        Exit Sub
BarErrorHandler:
    End Sub

End Class
