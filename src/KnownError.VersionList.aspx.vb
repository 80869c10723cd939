' Handles a change of Version on the known-error page by reloading the Platform choices and, when
' group assignment is on, the assignable groups and agents. Platform rows come from the
' Categorizations table through the EasyAccess.biz component. Groups come from its
' getAssignToGroup call and from a GroupAssignments lookup through BizClass.NET. Agents come from
' a join of GroupMembers, Groups and Agents. Each later step reads the dropdowns that the earlier
' steps just filled, so the order of the blocks matters.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class KnownError
    Inherits System.Web.UI.Page


    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        ' Only when Session("Tracing") is "False" are errors sent to PROC_ERR, which ends the
        ' handler quietly; otherwise a runtime error propagates.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR 'Tracing
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim bizObject
        Dim rs As New ADODB.Recordset
        Dim LastValue As String
        Dim o(4)
        Dim AssignedToValue As String

        ' Platform and Database depend on the version, so both are reset to a single blank entry
        ' before anything is reloaded.
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False Then
            LastValue = ""
            bizObject = CreateObject("EasyAccess.biz")
            If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                ' The filter keeps rows for this product and version whose module is Incident or
                ' blank and whose company is the selected company, blank, or a group the logged-in
                ' agent belongs to. Single quotes are doubled so names with apostrophes stay
                ' inside the SQL literals.
                rs = bizObject.EAGet("Categorizations", "Platform", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' This is the same query without a company match, used when no company is
                ' selected.
                rs = bizObject.EAGet("Categorizations", "Platform", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If rs.EOF <> True Then rs.MoveFirst()
            Do While Not rs.EOF
                If IsDBNull(rs.Fields("Platform").Value) = False Then

                    ' The rows are sorted by Platform, so duplicates sit next to each other and
                    ' comparing with LastValue is enough to drop them. For example, Linux, Linux,
                    ' Windows gives Linux, Windows.
                    If LastValue <> rs.Fields("Platform").Value Then Platform.Items.Add(rs.Fields("Platform").Value)
                    LastValue = rs.Fields("Platform").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
        End If
        If Session("GroupAssignments") = "Enabled" Then
            ' A blank " " entry counts as no choice. Platform and Database were just reset, so
            ' o(2) and o(3) normally come out empty here.
            If IsNothing(Product.SelectedItem) = False AndAlso Product.SelectedItem.Value <> " " Then o(0) = Product.SelectedItem.Value Else o(0) = ""
            If IsNothing(Version.SelectedItem) = False AndAlso Version.SelectedItem.Value <> " " Then o(1) = Version.SelectedItem.Value Else o(1) = ""
            If IsNothing(Platform.SelectedItem) = False AndAlso Platform.SelectedItem.Value <> " " Then o(2) = Platform.SelectedItem.Value Else o(2) = ""
            If IsNothing(Database.SelectedItem) = False AndAlso Database.SelectedItem.Value <> " " Then o(3) = Database.SelectedItem.Value Else o(3) = ""
            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.getAssignToGroup("KnownError", o, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no matching groups, both assignment lists are emptied and the handler returns
            ' early, skipping agent preselection and SetFocus.
            If rs.EOF = True Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                rs.Close()
                bizObject = Nothing
                Exit Sub
            End If
            AssignedToGroup.Items.Clear()
            ' There are two blank slots. Slot 0 may be renamed below to the group assigned exactly
            ' to this product and version.
            AssignedToGroup.Items.Add(" ")
            AssignedToGroup.Items.Add(" ")
            Do While rs.EOF <> True
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
            Dim dsGroup As New DataSet
            Dim dr As DataRow
            bizObject = CreateObject("BizClass.NET")
            ' This finds assignments for this product and version with blank platform and
            ' database. A single hit becomes the text of slot 0.
            dsGroup = bizObject.EAGet("GroupAssignments", "GroupName", "EAModule = 'KnownError' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsGroup.Tables(0).Rows.Count = 1 Then
                dr = dsGroup.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = dr("GroupName").ToString
            End If
            dsGroup.Dispose()
            bizObject = Nothing
            ' A count of 3 means exactly one group came back, and that group at index 2 is
            ' selected.
            If AssignedToGroup.Items.Count = 3 Then AssignedToGroup.SelectedIndex = 2
            If IsNothing(AssignedToGroup.SelectedItem) = False Then
                If Trim(AssignedToGroup.SelectedItem.Text) = "" Then
                Else
                    bizObject = CreateObject("EasyAccess.biz")
                    rs = bizObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' The agent already chosen is kept at the top, followed by a blank and then
                    ' the other available agents. For example, if X is chosen and the query
                    ' returns X and Y, the list becomes X, " ", Y.
                    If IsNothing(AssignedTo.SelectedItem) = False AndAlso AssignedTo.SelectedItem.Text <> " " Then AssignedToValue = AssignedTo.SelectedItem.Text Else AssignedToValue = ""
                    AssignedTo.Items.Clear()
                    If AssignedToValue <> "" Then AssignedTo.Items.Add(AssignedToValue)
                    AssignedTo.Items.Add(" ")

                    If rs.EOF <> True Then
                        Do While rs.EOF <> True
                            If rs.Fields("AgentID").Value <> AssignedToValue Then AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                            rs.MoveNext()
                        Loop
                    Else
                        ' With no available agents, the list keeps only the carried-over agent and
                        ' the blank, and the handler exits before SetFocus.
                        rs.Close()
                        bizObject = Nothing
                        Exit Sub
                    End If
                    rs.Close()
                    bizObject = Nothing
                End If
            End If
        End If
        If Session("AgentAssignments") = "Enabled" Then
            ' If the list is just a blank plus one agent, that single agent is selected.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then AssignedTo.SelectedIndex = 1
        End If
        ' Focus moves to Platform, the field the user fills in next.
        SetFocus(Platform)
        Exit Sub
PROC_ERR: 'Tracing
        ' The error description goes only to debug output, and the page is left in whatever state
        ' it reached.
        Debug.WriteLine(Err.Description) 'Tracing
    End Sub

End Class
