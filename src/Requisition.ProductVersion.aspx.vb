' Cascading dropdown handlers for the requisition form. Choosing a product reloads the Version
' list, and choosing a version reloads the Platform list; both reset the lists below them. Each
' list comes from categorization rows read through EAGet on a late-bound object created by
' CreateObject. The rows are limited to the Requisition module, the selected company and companies
' named after the logged-in agent's groups. When the session enables group assignments, the
' current selections go to getAssignToGroup to rebuild AssignedToGroup. If only one group matches,
' that group's available agents fill AssignedTo.
Imports System.Web.Mail
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationSettings
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web


Partial Public Class Requisition
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' Runs on postback when a product is picked. It rebuilds Version, resets Platform and
    ''' Database, and may rebuild the group and agent lists, then moves focus to Version.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        ' Error trapping is on only when tracing is the string "False". Then any runtime error
        ' jumps to the empty ErrorHandler label and the handler ends silently; otherwise errors
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A session without LoggedIn is treated as timed out, so the user is sent to the login
        ' page with a flag saying so.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim theVersionDataSet As DataSet
        Dim theGroupDataReader As DataSet
        Dim theListValue1 As String
        Dim theRow As DataRow
        Dim theObject As Object
        Dim theArguments(4) As Object
        Dim theProduct As String
        Dim theListValue As String

        theProduct = Product.SelectedItem.Value
        ' Each dependent list is reset to a single blank item so no stale choice from a previous
        ' product remains selectable.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            'get version list based on product
            theListValue = ""
            ' CreateObject builds the business object from its ProgID at run time, so EAGet and
            ' getAssignToGroup are late-bound and their signatures are not checked at compile
            ' time.
            theObject = CreateObject("BizClass.NET")

            ' When a company is chosen, rows for that company or with no company qualify. Without
            ' one, only company-less rows qualify. In both cases rows whose Company is a group
            ' name of the logged-in agent also qualify.
            If Not (IsNothing(CompanyDropDownList.SelectedItem)) Then
                ' By AND-before-OR precedence the filter is: module matches AND ((Product =
                ' selected AND company matches) OR (Product = selected AND Company is one of the
                ' agent's group names)). Single quotes are doubled so the text stays a valid SQL
                ' literal.
                theVersionDataSet = theObject.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And (Company = '" + Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) + "' or Company is NULL or Company = '')  or ( Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                theVersionDataSet = theObject.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And (Company is NULL or Company = '')  or ( Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' Rows arrive ordered by Version ascending, so comparing with the previous value drops
            ' adjacent duplicates. For example, rows 1.0, 1.0, 2.0 add only 1.0 and 2.0. Null
            ' versions are skipped and leave the remembered value unchanged.
            For Each theRow In theVersionDataSet.Tables(0).Rows()
                If Not (IsDBNull(theRow.Item("Version"))) Then
                    If theListValue <> theRow.Item("Version").ToString() Then
                        Version.Items.Add(theRow.Item("Version").ToString())
                    End If
                    theListValue = theRow.Item("Version").ToString()
                End If
            Next

            theVersionDataSet.Dispose()
            theObject = Nothing
        End If

        'if group assignments enabled and if product is not null
        If Session("GroupAssignments") = "Enabled" Then

            ' A blank placeholder selection is passed as an empty string. Platform and Database
            ' were just reset to their lone blank item, so their arguments come out empty here.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                theArguments(0) = Product.SelectedItem.Value
            Else
                theArguments(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                theArguments(1) = Version.SelectedItem.Value
            Else
                theArguments(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                theArguments(2) = Platform.SelectedItem.Value
            Else
                theArguments(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                theArguments(3) = Database.SelectedItem.Value
            Else
                theArguments(3) = ""
            End If
            theObject = CreateObject("BizClass.NET")
            ' The returned set lists the group names that may take a requisition with this
            ' product, version, platform and database combination.
            theGroupDataReader = theObject.getAssignToGroup("Requisition", theArguments, Session("LoginType"), Session("LoginID"), Session.SessionID)

            'clear out all values
            AssignedToGroup.Items.Clear()

            'add blank starter value for each 
            AssignedToGroup.Items.Add(" ")

            'iterate through groups and add to the dropdown list
            For Each theRow In theGroupDataReader.Tables(0).Rows()
                AssignedToGroup.Items.Add(theRow.Item("GroupName").ToString())
            Next

            theGroupDataReader.Dispose()
            theObject = Nothing

            ' A count of two means the blank starter plus exactly one group. That group is
            ' selected automatically, and its available agents are loaded without another user
            ' step.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                theObject = CreateObject("BizClass.NET")
                ' Joins members, groups and agents to list the IDs of agents in the chosen group
                ' whose status is Available, ordered by agent ID.
                theGroupDataReader = theObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The current agent choice is remembered before the list is cleared so it survives
                ' the rebuild.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    theListValue1 = AssignedTo.SelectedItem.Text
                Else
                    theListValue1 = ""
                End If

                'clear out all values
                AssignedTo.Items.Clear()

                ' A kept agent goes first, ahead of the blank item. For example, with A1 already
                ' chosen and members A1 and A2, the list becomes A1, blank, A2.
                If theListValue1 <> "" Then
                    AssignedTo.Items.Add(theListValue1)
                End If


                'add blank starter value for each 
                AssignedTo.Items.Add(" ")

                'iterate through agents and add to the dropdown list
                For Each theRow In theGroupDataReader.Tables(0).Rows()
                    ' Skipping the kept agent stops it from appearing twice.
                    If theRow.Item("AgentID").ToString() <> theListValue1 Then
                        AssignedTo.Items.Add(theRow.Item("AgentID").ToString())
                    End If
                Next

                theGroupDataReader.Dispose()
                theObject = Nothing

            End If
        End If

        If Session("AgentAssignments") = "Enabled" Then
            ' Exactly one agent and a leading blank means the list is blank plus one agent, so
            ' that agent is selected. When a kept agent sits at index 0 the test fails and the
            ' kept choice stays.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If
        Call SetFocus(Version)
        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Runs on postback when a version is picked. It rebuilds Platform for the chosen product and
    ''' version, resets Database, repeats the group and agent rebuild, and moves focus to Platform.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim thePlatformDataSet As DataSet
        Dim theRow As DataRow
        Dim theGroupDataReader As DataSet
        Dim theListValue As String
        Dim theObject As Object
        Dim theArguments(4) As Object
        Dim theListValue1 As String
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        ' Both a product and a version must be selected before platforms are looked up.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            'get platform list based on product and version
            theListValue = ""
            theObject = CreateObject("BizClass.NET")
            If Not (IsNothing(CompanyDropDownList.SelectedItem)) Then
                ' Same company and group logic as the version lookup, with an added Version match
                ' in both OR branches.
                thePlatformDataSet = theObject.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' And (Company = '" + Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) + "' or Company is NULL or Company = '') or (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                thePlatformDataSet = theObject.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' And (Company is NULL or Company = '') or (Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' Rows are sorted by Platform, so the previous-value check removes adjacent duplicate
            ' platforms.
            For Each theRow In thePlatformDataSet.Tables(0).Rows()
                If Not (IsDBNull(theRow.Item("Platform"))) Then
                    If theListValue <> theRow.Item("Platform").ToString() Then
                        Platform.Items.Add(theRow.Item("Platform").ToString())
                    End If
                    theListValue = theRow.Item("Platform").ToString()
                End If
            Next

            thePlatformDataSet.Dispose()
            theObject = Nothing

        End If

        'if group assignments enabled and if product is not null
        If Session("GroupAssignments") = "Enabled" Then

            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                theArguments(0) = Product.SelectedItem.Value
            Else
                theArguments(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                theArguments(1) = Version.SelectedItem.Value
            Else
                theArguments(1) = ""
            End If

            ' Platform and Database were reset above, so these arguments are empty strings. The
            ' version argument now carries the user's choice.
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                theArguments(2) = Platform.SelectedItem.Value
            Else
                theArguments(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                theArguments(3) = Database.SelectedItem.Value
            Else
                theArguments(3) = ""
            End If
            theObject = CreateObject("BizClass.NET")
            theGroupDataReader = theObject.getAssignToGroup("Requisition", theArguments, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no matching group, both assignment lists are emptied with no blank item. The
            ' handler then leaves early, skipping the agent auto-select and the focus change.
            If theGroupDataReader.Tables(0).Rows.Count < 1 Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                theGroupDataReader.Dispose()
                theObject = Nothing
                Exit Sub
            End If

            'clear out all values
            AssignedToGroup.Items.Clear()

            'add blank starter value for each 
            AssignedToGroup.Items.Add(" ")

            'iterate through groups and add to the dropdown list
            For Each theRow In theGroupDataReader.Tables(0).Rows()
                AssignedToGroup.Items.Add(theRow.Item("GroupName").ToString())
            Next

            theGroupDataReader.Dispose()
            theObject = Nothing

            ' As in the product handler, a single group is selected automatically and its
            ' available agents are loaded.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                theObject = CreateObject("BizClass.NET")
                theGroupDataReader = theObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    theListValue1 = AssignedTo.SelectedItem.Text
                Else
                    theListValue1 = ""
                End If

                'clear out all values
                AssignedTo.Items.Clear()

                If theListValue1 <> "" Then
                    AssignedTo.Items.Add(theListValue1)
                End If


                'add blank starter value for each 
                AssignedTo.Items.Add(" ")
                ' When the group has no available agents, AssignedTo keeps only the remembered
                ' agent, if any, and the blank. The early exit also skips the auto-select and the
                ' focus change.
                If theGroupDataReader.Tables(0).Rows.Count < 1 Then
                    theGroupDataReader.Dispose()
                    theObject = Nothing
                    Exit Sub
                End If

                'iterate through agents and add to the dropdown list
                For Each theRow In theGroupDataReader.Tables(0).Rows()
                    If theRow.Item("AgentID").ToString() <> theListValue1 Then
                        AssignedTo.Items.Add(theRow.Item("AgentID").ToString())
                    End If
                Next

                theGroupDataReader.Dispose()
                theObject = Nothing
            End If
        End If

        If Session("AgentAssignments") = "Enabled" Then
            ' Selects the only agent when the list holds just the blank item and that agent.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If
        ' Moves the cursor to the next cascading list after a successful rebuild.
        Call SetFocus(Platform)

        ' Leaves before the label so the normal path ends here.
        Exit Sub

ErrorHandler:

    End Sub

End Class
