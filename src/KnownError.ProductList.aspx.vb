' Handles a product change on the known-error form: it clears the Version, Platform and Database
' lists and refills Version from the categorization records for that product. When group
' assignments are on in the session, it also rebuilds the assignable groups for the current
' selections. If exactly one group matches, it picks that group and lists that group's available
' agents. All data comes from recordsets returned by the late-bound "EasyAccess.biz" object,
' passing the session's login type, login ID and session ID. The logged-in state and the feature
' switches are read from session values.
Imports ADODB
Imports System.Web.UI

Partial Class KnownError

    Inherits System.Web.UI.Page

    Private Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        ' Errors are trapped only when session tracing is "False"; otherwise they are raised as
        ' usual.
        If Session("Tracing") = "False" Then 'Summer 2007 Debugging
            On Error GoTo ProductChangedError
        End If 'Summer 2007 Debugging
        ' A missing login sends the user to the login page, flagged as a timeout, before any list
        ' is touched.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim bizObject As Object
        Dim arguments(4) As Object
        Dim ProductString As String
        Dim currentVersion As String
        Dim oldAssignedTo As String

        ProductString = Product.SelectedItem.Value
        ' Each dependent list starts over with a single " " item, and later checks treat that
        ' value as "nothing chosen".
        Version.Items.Clear()
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            currentVersion = ""

            bizObject = CreateObject("EasyAccess.biz")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Matches versions of the product that belong to the Incident module or to no
                ' module, and either to the chosen company, to no company, or to any group the
                ' logged-in agent is a member of. Single quotes are doubled inside the literals.
                rs = bizObject.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ( (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' Same query with no company list selection, so only records with no company or
                ' with the agent's own groups match.
                rs = bizObject.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("Version").Value) Then
                    ' Rows are sorted by version, so comparing with the last added value drops
                    ' adjacent duplicates: 1.0, 1.0, 2.0 becomes " ", 1.0, 2.0. Null versions are
                    ' skipped and do not reset the comparison.
                    If currentVersion <> (rs.Fields("Version").Value) Then
                        Version.Items.Add(rs.Fields("Version").Value)
                    End If
                    currentVersion = rs.Fields("Version").Value
                End If
                rs.MoveNext()
            End While

            rs.Close()
            bizObject = Nothing

        End If

        If Session("GroupAssignments") = "Enabled" Then

            ' Each selection passes through as is, but a missing selection or the blank
            ' placeholder is sent as "".
            If Not IsNothing(Product.SelectedItem) AndAlso (Product.SelectedItem.Value <> " ") Then
                arguments(0) = Product.SelectedItem.Value
            Else
                arguments(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso (Version.SelectedItem.Value <> " ") Then
                arguments(1) = Version.SelectedItem.Value
            Else
                arguments(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso (Platform.SelectedItem.Value <> " ") Then
                arguments(2) = Platform.SelectedItem.Value
            Else
                arguments(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso (Database.SelectedItem.Value <> " ") Then
                arguments(3) = Database.SelectedItem.Value
            Else
                arguments(3) = ""
            End If
            bizObject = CreateObject("EasyAccess.biz")

            rs = bizObject.getAssignToGroup("KnownError", arguments, Session("LoginType"), Session("LoginID"), Session.SessionID)
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            While Not rs.EOF
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                rs.MoveNext()
            End While

            rs.Close()
            bizObject = Nothing

            ' A count of two means the blank plus exactly one group, so that group is selected and
            ' its agents are loaded.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                bizObject = CreateObject("EasyAccess.biz")

                ' Only agents marked Available in the selected group are returned, ordered by
                ' agent ID.
                rs = bizObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    oldAssignedTo = AssignedTo.SelectedItem.Text
                Else
                    oldAssignedTo = ""
                End If
                AssignedTo.Items.Clear()
                ' The previously shown agent is kept first, followed by the blank, and it is left
                ' out of the loop below so it appears once. With old "A12" and agents A12 and B3,
                ' the list becomes A12, " ", B3.
                If oldAssignedTo <> "" Then
                    AssignedTo.Items.Add(oldAssignedTo)
                End If
                AssignedTo.Items.Add(" ")
                While Not rs.EOF
                    If rs.Fields("AgentID").Value <> oldAssignedTo Then
                        AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                    End If
                    rs.MoveNext()
                End While

                rs.Close()
                bizObject = Nothing
            End If
        End If

        ' Auto-selects the only agent, but only when the list is the blank followed by one agent
        ' and no earlier agent was kept in front.
        If Session("AgentAssignments") = "Enabled" And AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then

            AssignedTo.SelectedIndex = 1

        End If

        SetFocus(Version)

' A trapped error jumps here; a recordset left open is closed and the handler ends without any message.
ProductChangedError:
        ' Normal completion also reaches this label, and by then the recordset is already closed,
        ' so the state check prevents a second Close.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then
            rs.Close()
        End If

    End Sub

End Class
