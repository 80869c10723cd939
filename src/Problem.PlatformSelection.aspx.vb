#Region "Imports"

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Partial Public Class Problem
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Runs when the platform changes. It rebuilds the Database list from Categorizations rows for
    ''' the chosen Product, Version and Platform. When group assignments are enabled, it then
    ''' rebuilds the AssignedToGroup list and, if a group ends up selected, the AssignedTo agent
    ''' list.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        ' The error handler is installed only when Session("Tracing") is exactly "False". In any
        ' other case, errors propagate to the page instead of being dropped at LocalError.
        If Session("Tracing") = "False" Then
            On Error GoTo LocalError
        End If

        ' Without a login flag in the session, the user is sent back to the login page with a
        ' timeout marker.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AssignToGroup As String

        ' Add Customized Categorizations Databases that pertain to selected Product/Version/Platform

        Dim objBiz As Object
        Dim rstBiz As New ADODB.Recordset
        Dim Parameters(4) As Object
        Dim LastValue As String

        ' The list restarts with one blank entry so that "no database" stays selectable and
        ' entries from the previous platform do not linger.
        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) And _
            Not IsNothing(Version.SelectedItem) And _
            Not IsNothing(Platform.SelectedItem) Then

            LastValue = ""


            objBiz = CreateObject("EasyAccess.biz")
            ' There are two query variants. With a company chosen, rows for that company, for no
            ' company, or for a group the logged-in agent belongs to all qualify. Without a
            ' company, only company-less or group rows qualify. Quotes are doubled so that names
            ' containing apostrophes stay inside the SQL literals.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                rstBiz = objBiz.EAGet("Categorizations", _
                    "DB", _
                       "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                       "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                       "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & _
                       "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) " & _
                       "and ((Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') " & _
                       "or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                       "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                       "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & _
                       "' And Company in (select GroupName from Groups where GroupID in " & _
                       "(select GroupID from GroupMembers where AgentID = '" & _
                           Replace(Session("LoginID"), "'", "''") & "'))))", _
                       9999, _
                       "DB Asc", _
                       Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' Unlike the branch above, this call passes no login type, login ID or session ID
                ' to EAGet.
                rstBiz = objBiz.EAGet("Categorizations", _
                    "DB", _
                       "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                       "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                       "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & _
                       "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) " & _
                       "and ((Company is NULL or Company = '') " & _
                       "or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                       "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                       "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & _
                       "' And Company in (select GroupName from Groups where GroupID in " & _
                       "(select GroupID from GroupMembers where AgentID = '" & _
                           Replace(Session("LoginID"), "'", "''") & "'))))", _
                       9999, _
                       "DB Asc")
            End If

            ' Rewinds to the first row before walking the results; an empty recordset is left as
            ' is.
            If Not rstBiz.EOF Then rstBiz.MoveFirst()

            ' Rows come back sorted by DB ascending, so equal names are adjacent, and comparing
            ' each one against LastValue drops consecutive repeats. For example, DB values A, A, B
            ' add only A and B. Null DB rows are skipped and leave LastValue unchanged.
            Do While Not rstBiz.EOF

                If Not IsDBNull(rstBiz.Fields("DB").Value) Then
                    If LastValue <> rstBiz.Fields("DB").Value Then
                        Database.Items.Add(rstBiz.Fields("DB").Value)
                    End If
                    LastValue = rstBiz.Fields("DB").Value
                End If

                rstBiz.MoveNext()

            Loop
            rstBiz.Close()
            objBiz = Nothing

        End If

        If Session("GroupAssignments") = "Enabled" Then

            ' A blank " " selection is passed as "" so that the assignment lookup sees an empty
            ' criterion. Only slots 0 to 3 of the five-slot Parameters array are filled; slot 4
            ' stays Nothing.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                Parameters(0) = Product.SelectedItem.Value
            Else
                Parameters(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                Parameters(1) = Version.SelectedItem.Value
            Else
                Parameters(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                Parameters(2) = Platform.SelectedItem.Value
            Else
                Parameters(2) = ""
            End If

            ' Database was just rebuilt with nothing chosen, so a DropDownList reports its first,
            ' blank item here, and this normally yields "".
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                Parameters(3) = Database.SelectedItem.Value
            Else
                Parameters(3) = ""
            End If

            ' Remembers the current group text before the list is cleared; it is reused only when
            ' the lookup below returns no groups.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                AssignToGroup = AssignedToGroup.SelectedItem.Text
            End If

            ' populate AssignToGroup dropdownlist
            objBiz = CreateObject("EasyAccess.biz")
            rstBiz = objBiz.getAssignToGroup("Problem", Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Adds two blank placeholders. Index 0 may later receive a default group name from
            ' GroupAssignments, and index 1 stays blank.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            AssignedToGroup.Items.Add(" ")

            ' When no groups come back, the previously selected group is re-added as the third
            ' entry so that the user's choice is not lost.
            If rstBiz.EOF Then
                AssignedToGroup.Items.Add(AssignToGroup)
            End If

            Do While Not rstBiz.EOF
                AssignedToGroup.Items.Add(rstBiz.Fields("GroupName").Value)
                rstBiz.MoveNext()
            Loop

            rstBiz.Close()
            objBiz = Nothing

            Dim dsBiz As New DataSet
            Dim dsRow As DataRow
            objBiz = CreateObject("BizClass.NET")


            ' A second lookup, returning a DataSet, finds the group configured for this exact
            ' product, version and platform with an empty database.
            dsBiz = objBiz.EAGet("GroupAssignments", "GroupName", _
                       "EAModule = 'Problem' and " & _
                       "AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "'" & _
                       " and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "'" & _
                       " and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "'" & _
                       " and AssignDatabase = ''", _
                    200, _
                    "GroupName", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Only a single unambiguous match becomes the default, written into the text of item
            ' 0; with zero or several matches, item 0 stays blank.
            If dsBiz.Tables(0).Rows.Count = 1 Then
                dsRow = dsBiz.Tables(0).Rows(0)
                AssignedToGroup.Items.Item(0).Text = dsRow("GroupName").ToString
            End If

            dsBiz.Dispose()
            objBiz = Nothing

            ' A count of three means exactly one group besides the two placeholders, so that group
            ' is selected automatically. For example, a lookup returning one group gives " ", " ",
            ' group, and index 2 is selected.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            ' The agent list is rebuilt only when a non-blank group is selected.
            If Not IsNothing(AssignedToGroup.SelectedItem) AndAlso Trim(AssignedToGroup.SelectedItem.Text) <> "" Then

                Dim Agent As String

                'populate AssignToAgent dropdownlist
                objBiz = CreateObject("EasyAccess.biz")
                ' Joins GroupMembers, Groups and Agents to list the available agents in the
                ' selected group, ordered by AgentID.
                rstBiz = objBiz.EAGet("GroupMembers, Groups, Agents", _
                                    "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                                    "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And " & _
                                    "GroupMembers.GroupID = Groups.GroupID And " & _
                                    "GroupMembers.AgentID = Agents.AgentID ", _
                                    200, _
                                    "GroupMembers.AgentID", _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The current agent is captured before clearing so that it can be put back at the
                ' top and stay selected after the rebuild.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    Agent = AssignedTo.SelectedItem.Text
                Else
                    Agent = ""
                End If

                AssignedTo.Items.Clear()

                If Agent <> "" Then
                    AssignedTo.Items.Add(Agent)
                End If

                AssignedTo.Items.Add(" ")

                ' Skips the kept agent so it does not appear twice in the list.
                Do While Not rstBiz.EOF
                    If rstBiz.Fields("AgentID").Value <> Agent Then
                        AssignedTo.Items.Add(rstBiz.Fields("AgentID").Value)
                    End If
                    rstBiz.MoveNext()
                Loop

                rstBiz.Close()
                objBiz = Nothing

            End If

            ' With agent assignments enabled, a list that holds only the blank entry plus one
            ' agent ID (no prior agent kept) gets that agent selected. For example, " ", followed
            ' by one ID, selects index 1.
            If Session("AgentAssignments") = "Enabled" Then
                If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                    AssignedTo.SelectedIndex = 1
                End If
            End If

        End If

        ' Moves focus to Database, the field that was just repopulated.
        SetFocus(Database)

        Exit Sub

' Errors land here only when the handler was installed above; the dropdowns may then be left
' partly filled.
LocalError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Rebuilds the AssignedTo list for the newly chosen group, using the same available-agent
    ''' query and the same keep-current-agent rule as the platform handler. This handler matches
    ''' GroupName on the selected item's text.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo LocalError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Agent As String
        Dim objBiz As Object
        Dim rstBiz As New ADODB.Recordset

        objBiz = CreateObject("EasyAccess.biz")
        rstBiz = objBiz.EAGet("GroupMembers, Groups, Agents", _
                            "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                            "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And " & _
                            "GroupMembers.GroupID = Groups.GroupID And " & _
                            "GroupMembers.AgentID = Agents.AgentID", _
                            200, _
                            "GroupMembers.AgentID", _
                            Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Keeps the current agent so the selection survives the rebuild. A blank " " selection
        ' counts as no agent.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
            Agent = AssignedTo.SelectedItem.Text
        Else
            Agent = ""
        End If

        AssignedTo.Items.Clear()

        If Agent <> "" Then
            AssignedTo.Items.Add(Agent)
        End If

        ' The blank entry follows any kept agent, so a kept agent remains the first, selected
        ' item.
        AssignedTo.Items.Add(" ")

        Do While Not rstBiz.EOF
            If rstBiz.Fields("AgentID").Value <> Agent Then
                AssignedTo.Items.Add(rstBiz.Fields("AgentID").Value)
            End If
            rstBiz.MoveNext()
        Loop

        rstBiz.Close()
        objBiz = Nothing

        ' Moves focus to the agent list that was just rebuilt.
        SetFocus(AssignedTo)

        Exit Sub

LocalError:
        Exit Sub

    End Sub

End Class
