' Code-behind event handlers for an incident page that chain its drop-down lists together:
' choosing a product rebuilds the version list, and choosing a version rebuilds the platform list.
' Each downstream list is cleared to a single blank entry before it is refilled. Both handlers
' fetch categorization rows through a late-bound middle-tier object created with CreateObject,
' keeping rows for the Incident module that match the selected company, no company, or a company
' named after a group the logged-in agent belongs to. When the session's GroupAssignments flag is
' "Enabled", each handler then asks the middle tier which groups can take the incident for the
' current selections. If exactly one group comes back, the handler selects it and fills the agent
' list with that group's available agents.
Partial Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on each product change and resets Version, Platform and Database before refilling
    ''' Version. When the product changes, any earlier version, platform or database choice no
    ''' longer applies.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged  'Version list changes when Product changes
        ' Errors are trapped only when the Tracing session value is "False". In that case, any
        ' runtime error jumps to PageError and the handler returns quietly, keeping whatever lists
        ' were filled so far.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Dim l_rstVersion As DataSet
        Dim l_rstAssignTo As DataSet
        Dim lcObject As Object
        Dim lcArray(4) As Object
        Dim versionRow As DataRow
        Dim assigned As DataRow
        Dim lastVersion As String
        Dim currentAssignee As String

        'get the current logged in agent 
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn session value is treated as an expired session, and the user is
            ' sent to the login page with a flag saying so.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim selectedProduct As String = Product.SelectedItem.Value

        ' The blank " " entry stands for "nothing chosen". The assignment code below tests each
        ' list's value against " " and maps that value to an empty string.
        Version.Items.Clear()
        Version.Items.Add(" ")

        'Platform list changes when product changes
        Platform.Items.Clear()
        Platform.Items.Add(" ")

        'Database list changes when product changes
        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) Then
            'Set version list
            Version.Items.Clear()
            Version.Items.Add(" ") '(biz130:tb118)
            ' lastVersion holds the previous row's value so repeated versions are skipped.
            lastVersion = ""

            lcObject = CreateObject("BizClass.NET")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Single quotes in the product, company and login ID are doubled so they can sit
                ' inside SQL string literals. The filter keeps rows for the selected product that
                ' belong either to the chosen company or to no company, or to a company whose name
                ' matches a group the agent belongs to. The result is capped at 9999 rows and
                ' sorted by Version ascending.
                l_rstVersion = lcObject.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & _
                                Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company = '" & _
                                Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') " & _
                                " or ( Product = '" & _
                                Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in " & _
                                 "(select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & _
                                Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Else
                ' With no company selected, only company-less rows and rows for the agent's own
                ' group companies are returned.
                l_rstVersion = lcObject.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & _
                                Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') " & _
                                " or ( Product = '" & _
                                Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in " & _
                                "(select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & _
                                Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' Because rows arrive sorted by Version, duplicates sit next to each other, so
            ' checking only against the previous row is enough. For example, rows 1.0, 1.0, 2.0,
            ' NULL produce the items " ", "1.0", "2.0".
            For Each versionRow In l_rstVersion.Tables(0).Rows
                If Not IsDBNull(versionRow.Item("Version")) Then

                    If lastVersion <> versionRow.Item("Version").ToString() Then
                        Version.Items.Add(versionRow.Item("Version").ToString)
                    End If

                    lastVersion = versionRow.Item("Version").ToString()
                End If
            Next

            ' The dataset is disposed and the middle-tier reference is dropped. A new object is
            ' created for each later call.
            l_rstVersion.Dispose()
            lcObject = Nothing
        End If


        ' The group and agent lists are rebuilt only when group assignment is switched on for this
        ' session.
        If Session("GroupAssignments") = "Enabled" Then
            'Here we fill the assigned to group
            '-----------------------------------------
            ' Build the array for the Assigned to Group 
            '-----------------------------------------
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                ' lcArray positions 0 to 3 hold product, version, platform and database, with a
                ' blank choice sent as an empty string. Version, Platform and Database were just
                ' refilled with a blank first entry, so their selection is normally that blank and
                ' the product alone narrows the lookup.
                lcArray(0) = Product.SelectedItem.Value
            Else
                lcArray(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                lcArray(1) = Version.SelectedItem.Value
            Else
                lcArray(1) = ""
            End If

            'Build the array for the Assigned to Group according to the assigned fields
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                lcArray(2) = Platform.SelectedItem.Value
            Else
                lcArray(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                lcArray(3) = Database.SelectedItem.Value
            Else
                lcArray(3) = ""
            End If

            lcObject = CreateObject("BizClass.NET")

            ' The middle tier returns the groups that can take an Incident with these field
            ' values. Each row's GroupName becomes a list entry.
            l_rstAssignTo = lcObject.getAssignToGroup("Incident", lcArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The group list is always rebuilt with a leading blank, so a count of 2 below means
            ' exactly one group was found.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            For Each assigned In l_rstAssignTo.Tables(0).Rows
                AssignedToGroup.Items.Add(assigned.Item("GroupName").ToString)
            Next

            'Dispose the dataset and kill the remote object 
            '==============================================
            l_rstAssignTo.Dispose()
            lcObject = Nothing
            '==============================================
            If AssignedToGroup.Items.Count = 2 Then
                'Selects the assigned to group
                AssignedToGroup.SelectedIndex = 1

                'Here we fill the assigned to agent list with the 
                'available agents of the assigned to group.

                'Creates the object to call the Middle tier
                lcObject = CreateObject("BizClass.NET")

                ' This runs only when a single group exists and has been selected. The three-table
                ' join returns up to 200 agents of that group whose status is 'Available', ordered
                ' by agent ID.
                l_rstAssignTo = lcObject.EAGet("GroupMembers, Groups, Agents", _
                                                 "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                                                  "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And " & _
                                                  "Agents.AgentStatus = 'Available' And " & _
                                                  "GroupMembers.GroupID = Groups.GroupID And " & _
                                                  "GroupMembers.AgentID = Agents.AgentID ", _
                                                  200, "GroupMembers.AgentID", _
                                                  Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The current assignee is remembered by its display text before the list is
                ' cleared, so that the choice survives the rebuild.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    currentAssignee = AssignedTo.SelectedItem.Text
                Else
                    currentAssignee = ""
                End If

                AssignedTo.Items.Clear()

                'Keep the currently selected agent at the top of the list
                If currentAssignee <> "" Then
                    ' The current assignee goes first, then the blank, then the other agents. For
                    ' example, with current assignee A1 and available agents A1 and A2, the list
                    ' becomes A1, " ", A2, and A1 stays in the list even if it is not among the
                    ' available agents.
                    AssignedTo.Items.Add(currentAssignee)
                End If

                AssignedTo.Items.Add(" ")

                For Each assigned In l_rstAssignTo.Tables(0).Rows
                    ' This skips the agent already placed at the top, so it is not listed twice.
                    If assigned.Item("AgentID").ToString <> currentAssignee Then
                        AssignedTo.Items.Add(assigned.Item("AgentID").ToString)
                    End If
                Next

                'Dispose the dataset and kill the remote object 
                '==============================================
                l_rstAssignTo.Dispose()
                lcObject = Nothing
                '==============================================
            End If

            'Assigned to agent and group assigned to agent fields must be implemented in this page but not necessary in
            'customer portal
        End If

        ' This is separate from the group flag and also runs when group assignment is off, using
        ' whatever the agent list already holds.
        If Session("AgentAssignments") = "Enabled" Then
            ' If the list is blank plus one agent (for example " ", A7), that agent is selected.
            ' If it is current assignee plus blank, item 1 is the blank, so nothing changes and
            ' the first entry keeps its selection.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(1).Text <> " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to the next list in the chain, Version.
        SetFocus(Version)

' This is the target of the error trap, and normal execution also ends here.
PageError:
        'Do nothing
    End Sub

    ''' <summary>
    ''' Runs on each version change. It resets Platform and Database and refills Platform for the
    ''' chosen product and version, then redoes the group and agent assignment the same way the
    ''' product handler does.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged       'Platform, database lists change when version changes
        ' This uses the same Tracing-controlled error trap as the product handler.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Dim l_rstPlatform As DataSet
        Dim l_rstAssignTo As DataSet
        Dim lcObject As Object
        Dim platformRow As DataRow
        Dim assigned As DataRow
        Dim lastPlatform As String
        Dim currentAssignee As String

        'get the current logged in agent 
        If Session("LoggedIn") Is Nothing Then
            ' An expired session goes to the login page before any list is touched.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' This array carries product, version, platform and database to the group lookup in
        ' positions 0 to 3.
        Dim lcArray(4) As Object

        'Platform list changes when version changes
        Platform.Items.Clear()
        ' Any platform or database chosen earlier may not exist for the new version, so both lists
        ' are reset to a blank entry.
        Platform.Items.Add(" ")

        'Database list changes when version changes
        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            'Set Platform list
            lastPlatform = ""

            ' The platform list is refilled only when both a product and a version are selected.
            lcObject = CreateObject("BizClass.NET")

            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' This filter is the same as the version lookup but also requires the selected
                ' version. It returns Platform values sorted ascending, which the loop below
                ' relies on to drop duplicates.
                l_rstPlatform = lcObject.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & _
                              Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & _
                              Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company = '" & _
                              Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & _
                              Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & _
                              Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in " & _
                              "(select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & _
                              Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company selected, only company-less rows and rows for companies matching
                ' the agent's groups are returned.
                l_rstPlatform = lcObject.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & _
                              Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & _
                              Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & _
                              Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & _
                              Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in " & _
                              "(select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & _
                              Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' Adjacent duplicate platforms are skipped and NULL platforms are ignored. For
            ' example, rows Win, Win, Unix produce " ", "Unix", "Win".
            For Each platformRow In l_rstPlatform.Tables(0).Rows
                If Not IsDBNull(platformRow.Item("Platform")) Then

                    If lastPlatform <> platformRow.Item("Platform").ToString() Then
                        Platform.Items.Add(platformRow.Item("Platform").ToString)
                    End If

                    lastPlatform = platformRow.Item("Platform").ToString()
                End If
            Next

            ' The platform dataset and the middle-tier object are released before the assignment
            ' step creates a new one.
            l_rstPlatform.Dispose()
            lcObject = Nothing
        End If


        If Session("GroupAssignments") = "Enabled" Then
            'Here we fill the assigned to group
            '-----------------------------------------
            ' Build the array for the Assigned to Group 
            '-----------------------------------------
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                ' Here Version holds the user's new choice. Platform and Database were just reset,
                ' so they are normally sent as empty strings.
                lcArray(0) = Product.SelectedItem.Value
            Else
                lcArray(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                lcArray(1) = Version.SelectedItem.Value
            Else
                lcArray(1) = ""
            End If

            'Build the array for the Assigned to Group according to the assigned fields
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                lcArray(2) = Platform.SelectedItem.Value
            Else
                lcArray(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                lcArray(3) = Database.SelectedItem.Value
            Else
                lcArray(3) = ""
            End If

            lcObject = CreateObject("BizClass.NET")

            ' This asks the middle tier for the groups that can take an Incident with these
            ' product and version values.
            l_rstAssignTo = lcObject.getAssignToGroup("Incident", lcArray, Session("LoginType"), Session("LoginID"), Session.SessionID)


            ' When no group qualifies, both lists are emptied without a blank entry and the
            ' handler exits early. That skips the agent auto-selection and the focus change below.
            If l_rstAssignTo.Tables(0).Rows.Count < 1 Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                l_rstAssignTo.Dispose()
                lcObject = Nothing
                Exit Sub
            End If

            ' The group list is rebuilt with a leading blank, so a count of 2 below means exactly
            ' one group matched.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            For Each assigned In l_rstAssignTo.Tables(0).Rows
                AssignedToGroup.Items.Add(assigned.Item("GroupName").ToString)
            Next

            'Dispose the dataset and kill the remote object 
            '==============================================
            l_rstAssignTo.Dispose()
            lcObject = Nothing
            '==============================================
            If AssignedToGroup.Items.Count = 2 Then
                'Selects the assigned to group
                AssignedToGroup.SelectedIndex = 1

                'Here we fill the assigned to agent list with the 
                'available agents of the assigned to group.

                'Creates the object to call the Middle tier
                lcObject = CreateObject("BizClass.NET")
                ' Once the single group is selected, this loads up to 200 of its agents with
                ' status 'Available', ordered by agent ID.
                l_rstAssignTo = lcObject.EAGet("GroupMembers, Groups, Agents", _
                                                 "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                                                  "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And " & _
                                                  "Agents.AgentStatus = 'Available' And " & _
                                                  "GroupMembers.GroupID = Groups.GroupID And " & _
                                                  "GroupMembers.AgentID = Agents.AgentID ", _
                                                  200, "GroupMembers.AgentID", _
                                                  Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The current assignee's text is kept so it can be placed back at the top of the
                ' rebuilt list.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    currentAssignee = AssignedTo.SelectedItem.Text
                Else
                    currentAssignee = ""
                End If

                ' After the clear, the list becomes the current assignee (if any) followed by a
                ' blank.
                AssignedTo.Items.Clear()

                'Keep the currently selected agent at the top of the list
                If currentAssignee <> "" Then
                    AssignedTo.Items.Add(currentAssignee)
                End If

                AssignedTo.Items.Add(" ")

                ' If the group has no available agents, the list keeps only those entries. The
                ' handler then exits, skipping the AgentAssignments auto-selection and SetFocus.
                If l_rstAssignTo.Tables(0).Rows.Count < 1 Then
                    l_rstAssignTo.Dispose()
                    lcObject = Nothing
                    Exit Sub
                End If

                ' Every available agent except the current assignee is added, so the top entry is
                ' not repeated.
                For Each assigned In l_rstAssignTo.Tables(0).Rows
                    If assigned.Item("AgentID").ToString <> currentAssignee Then
                        AssignedTo.Items.Add(assigned.Item("AgentID").ToString)
                    End If
                Next

                'Dispose the dataset and kill the remote object 
                '==============================================
                l_rstAssignTo.Dispose()
                lcObject = Nothing
                '==============================================
            End If

            'Assigned to agent and group assigned to agent fields must be implemented in this page but not necessary in
            'customer portal
        End If

        ' With only a blank and one agent, that agent is selected. With current assignee plus
        ' blank, item 1 is blank and the selection stays as it is.
        If Session("AgentAssignments") = "Enabled" Then
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(1).Text <> " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to the next list in the chain, Platform.
        SetFocus(Platform)

' This is the target of the error trap and also the normal end of the handler.
PageError:
        'Do nothing
    End Sub

End Class
