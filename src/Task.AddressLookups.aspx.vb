' Sends the user from the task page to lookup pages (departments and contacts) and rebuilds the
' implementor list when the implementor group changes. Each lookup handler checks Read permission
' on "Contact", calls SaveDirtyData, writes search criteria and an InitialLoad flag of False into
' Session, then redirects. Contact lookups build either an LDAP filter or a SQL LIKE clause,
' depending on Session("ContactViaLDAP"). When Session("Tracing") is "False", runtime errors jump
' to an empty ErrorHandler label and the handler ends silently; otherwise they surface.
Partial Public Class Task
    Inherits System.Web.UI.Page

#Region "Sort Buttons"
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim SearchCriteria As String
        Dim DepartmentID As Long
        Dim CategoryName As String
        Dim Category As Object
        Dim rstGen As ADODB.Recordset

        ' The login ID has its quotes doubled before the check. On failure, a VBScript MsgBox is
        ' injected through ErrorMessage and the handler stops without saving or redirecting.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'v4.2.00
            Exit Sub
        End If

        rstGen = New ADODB.Recordset

        ' A department whose text is exactly one space skips the ID lookup. Session flags are
        ' still set and the redirect still happens.
        If Not Department.SelectedItem.Text = " " Then

            ' Each non-blank selection adds an exact-match condition. The first one starts the
            ' clause and later ones are joined with "and". For example, company "A'B" plus
            ' department "Sales" gives " CompanyName = 'A''B' and DepartmentName = 'Sales'".
            If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                SearchCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(TaskSite.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(Organization.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(Department.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("DepartmentSearchCriteria")
            ' The department criteria kept in Session is a looser substring LIKE on the department
            ' text alone, not the full exact-match clause used for the ID lookup below.
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

            CategoryName = Department.SelectedItem.Text
            Category = CreateObject("EasyAccess.biz")

            ' The combined clause is used to fetch DepartmentID from Department, ordered by
            ' DepartmentName ascending.
            rstGen = Category.EAGet("Department", "DepartmentID", SearchCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Only the first matching row's ID is stored as RecordLockDepartmentID. If nothing
            ' matches, any earlier value in that key is left unchanged.
            If Not rstGen.EOF Then
                rstGen.MoveFirst()
                DepartmentID = rstGen.Fields("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", DepartmentID)
            End If

            rstGen.Close()
            Category = Nothing
        End If

        ' InitialLoad is set to False before saving and redirecting, in both the lookup and the
        ' skipped-lookup paths.
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        SaveDirtyData()
        Response.Redirect("Department.aspx")

ErrorHandler:
    End Sub
#End Region

#Region "Sort Buttons"
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'v4.2.00
            Exit Sub
        End If

        SaveDirtyData()
        ' The SQL criteria are removed in both branches, so an LDAP search never leaves an older
        ' SQL filter behind.
        Session.Remove("ContactSearchCriteria")

        'v4.2.00 start -- Contact LDAP
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then

            Session.Remove("LDAPContactSearchCriteria")
            ' This is a prefix match on postalAddress with the typed text escaped. For example,
            ' "12 Main" becomes "(& (postalAddress=12 Main*) )".
            Session.Add("LDAPContactSearchCriteria", "(& (postalAddress=" & EscapeLdapFilter(Address.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")

            'v4.2.00 end

        Else

            ' Outside LDAP mode, the address becomes a quote-doubled substring LIKE on
            ' StreetAddress.
            Session.Add("ContactSearchCriteria", "StreetAddress Like '%" & Replace(Address.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")

            'v4.2.00
        End If

ErrorHandler:
    End Sub
#End Region

#Region "Sort Buttons"
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'v4.2.00
            Exit Sub
        End If

        SaveDirtyData()
        Session.Remove("ContactSearchCriteria")

        'v4.2.00 start -- Contact LDAP
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then

            Session.Remove("LDAPContactSearchCriteria")
            ' This is the same flow as the address lookup, but it prefix-matches the LDAP "l"
            ' attribute against City.Text.
            Session.Add("LDAPContactSearchCriteria", "(& (l=" & EscapeLdapFilter(City.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")

            'v4.2.00 end

        Else

            ' Outside LDAP mode, the city becomes a quote-doubled substring LIKE on City.
            Session.Add("ContactSearchCriteria", "City Like '%" & Replace(City.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")

            'v4.2.00
        End If

ErrorHandler:
    End Sub
#End Region

#Region "LDAP Filter Escaping"
    ''' <summary>
    ''' Backslash is escaped first, so the backslashes added by the later replacements are not
    ''' escaped again. For example, "a*(b)" becomes "a\2a\28b\29". Nothing returns an empty string.
    ''' </summary>
    Private Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
    End Function
#End Region

#Region "ImplementorGroup Change Event"
    Private Sub ImplementorGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImplementorGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' An expired session, shown by a missing LoggedIn key, sends the user to the login page
        ' before any query runs.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim rstGeneral As ADODB.Recordset
        Dim AgentObj As Object
        Dim CurrentImplementor As String

        rstGeneral = New ADODB.Recordset
        'v4.2.00 start
        AgentObj = CreateObject("EasyAccess.biz")
        ' The three tables are joined in the where clause, returning only agents with status
        ' 'Available' who belong to the selected group, ordered by AgentID.
        rstGeneral = AgentObj.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(ImplementorGroup.SelectedItem.Value, "'", "''") & "' " & _
       "And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The current implementor text is kept so the rebuilt list can still show it. A missing or
        ' blank selection becomes "".
        If Not IsNothing(Implementor.SelectedItem) Then
            If Not Trim(Implementor.SelectedItem.Text) = "" Then
                CurrentImplementor = Implementor.SelectedItem.Text
            Else
                CurrentImplementor = ""
            End If
        Else
            CurrentImplementor = ""
        End If

        ' The list is rebuilt as the current implementor first, then a blank entry, then the
        ' group's agents.
        Implementor.Items.Clear()
        Implementor.Items.Add(CurrentImplementor)
        Implementor.Items.Add("")

        ' With no available agents, the list keeps only the current and blank entries, and focus
        ' is not moved.
        If rstGeneral.EOF Then
            rstGeneral.Close()
            AgentObj = Nothing
            Exit Sub
        End If

        While Not rstGeneral.EOF

            ' Agents whose AgentID equals the current implementor text are skipped, so that value
            ' is not listed twice.
            If rstGeneral.Fields("AgentID").Value <> CurrentImplementor Then
                Implementor.Items.Add(rstGeneral.Fields("AgentID").Value)
            End If

            rstGeneral.MoveNext()
        End While

        rstGeneral.Close()
        AgentObj = Nothing

        SetFocus(Implementor)
ErrorHandler:
    End Sub
#End Region

#Region "Set Focus on Control"
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim script As String = "<script language='javascript'>document.getElementById('" & ctrl.ClientID & "').focus();</script>"
        ' The fixed key "FocusScript" means only one focus script is registered per page request.
        Me.Page.RegisterStartupScript("FocusScript", script)
    End Sub
#End Region

#Region " Help Console "
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
#End Region

End Class
