Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports FreeTextBoxControls
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared

Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the Database list from categorization rows that match the chosen product, version
    ''' and platform. If session group assignments are enabled, it then rebuilds AssignedToGroup
    ''' and, for a non-blank group, the AssignedTo agent list. Focus moves to Database unless the
    ''' agent lookup returns no rows, in which case the handler exits early.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        ' Only when Tracing is "False" does a runtime error jump to the empty Err_Renamed label,
        ' ending the handler quietly with the lists as far as they were built; otherwise errors
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim CurrentItem As String

        '
        'redirect to login page in case of timeout
        '
        If Session("LoggedIn") Is Nothing Then
            ' Redirect with a single argument ends the current response, so nothing below runs for
            ' a timed-out session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Clearing first and adding a blank entry means Database always offers an empty choice,
        ' even when the lookup below is skipped or finds nothing.
        Database.Items.Clear()
        Database.Items.Add(" ") 'add an empty list item

        ' Plain And evaluates all three tests, and all three lists must have a selection before
        ' any database lookup is made.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim databaseRS As New ADODB.Recordset
            Dim bizObj1 As Object = CreateObject("EasyAccess.biz")

            '
            'Trim values and replace apostrophes
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Apostrophes are doubled so the texts stay valid inside quoted SQL literals. Rows
                ' with a blank or null Company or EAModule count as shared and match any company.
                ' Grouping by DB, sorted ascending, yields one row per database name, at most
                ' 9999.
                databaseRS = bizObj1.EAGet("Categorizations", "DB", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' and Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' and Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' and (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company = '' or Company is Null) and (EAModule='Change'  or EAModule = '' or EAModule is Null) Group by DB", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company chosen, only company-neutral rows are matched.
                databaseRS = bizObj1.EAGet("Categorizations", "DB", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' and Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' and Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' and (Company = '' or Company is Null) and (EAModule='Change'  or EAModule = '' or EAModule is Null) Group by DB", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' An empty result jumps straight to the group logic, leaving Database with just its
            ' blank item.
            If databaseRS.EOF Then
                databaseRS.Close()
                bizObj1 = Nothing
                GoTo PlatformGroups
            Else
                Database.Items.Clear()
                Database.Items.Add(" ") 'add an empty list item
            End If

            If (databaseRS.EOF = False) Then
                databaseRS.MoveFirst()
            End If
            ' CurrentItem holds the last name added, so a name equal to the previous row is
            ' skipped; with rows A, A, B the list gets A then B. This relies on the DB Asc sort
            ' placing duplicates next to each other. Null names are skipped without updating
            ' CurrentItem.
            Do While databaseRS.EOF = False
                If IsDBNull(databaseRS.Fields("DB").Value) = False Then
                    If CurrentItem <> databaseRS.Fields("DB").Value Then
                        Database.Items.Add(databaseRS.Fields("DB").Value)
                    End If
                    CurrentItem = databaseRS.Fields("DB").Value
                End If
                databaseRS.MoveNext()
            Loop
            databaseRS.Close()
            bizObj1 = Nothing
        End If ' not isnothing

' Reached both after the database list is filled and from the empty-result jump above.
PlatformGroups:
        'Group Assignments
        If Session("GroupAssignments") = "Enabled" Then

            ' The array has five slots (0 to 4). Only slots 0 to 3 are filled, each with the
            ' trimmed product, version, platform and database text, or "" when that list has no
            ' selection.
            Dim iParameters(4) As Object
            Dim rs As New ADODB.Recordset
            If Not IsNothing(Product.SelectedItem) Then
                iParameters(0) = Trim(Product.SelectedItem.Text)
            Else
                iParameters(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) Then
                iParameters(1) = Trim(Version.SelectedItem.Text)
            Else
                iParameters(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) Then
                iParameters(2) = Trim(Platform.SelectedItem.Text)
            Else
                iParameters(2) = ""
            End If

            ' Database here is the list that was just rebuilt above, not a choice carried over
            ' from before this event.
            If Not IsNothing(Database.SelectedItem) Then
                iParameters(3) = Trim(Database.SelectedItem.Text)
            Else
                iParameters(3) = ""
            End If

            Dim bizObj As Object = CreateObject("EasyAccess.biz")
            rs = bizObj.getAssignToGroup("Change", iParameters, Session("LoginType"), Session("LoginID"), Session.SessionID)

            '
            'if there is already a selected item then replicate it to the top of the list
            '
            Dim selectedGroupName As String


            ' The current group name is captured before the list is cleared, so it can be restored
            ' or shown again afterwards.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                selectedGroupName = Trim(AssignedToGroup.SelectedItem.Text)
            End If
            '
            'clear the assigned to group dropdown
            '
            AssignedToGroup.Items.Clear()
            ' The two placeholders hold fixed positions: item 0 may later take the single
            ' exact-match group name, item 1 stays blank, and returned groups start at index 2.
            AssignedToGroup.Items.Add("")
            AssignedToGroup.Items.Add("")


            ' With no groups assigned for this combination, the list falls back to the previous
            ' group name, a blank, and then every group name from getGroupNameList.
            If rs.EOF Then
                '
                'close recordset and set to nothing to avoid memory leaks
                '
                rs.Close()
                bizObj = Nothing

                AssignedToGroup.Items.Clear()
                AssignedToGroup.Items.Add(selectedGroupName)
                AssignedToGroup.Items.Add("")

                '
                'call business component
                '
                bizObj = CreateObject("EasyAccess.biz")
                rs = bizObj.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

                If rs.EOF = False Then
                    rs.MoveFirst()
                End If
                Do While rs.EOF = False
                    AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                Loop
                '
                'close recordset
                '
                rs.Close()
                bizObj = Nothing
            Else
                ' Assigned groups follow the two placeholders, and a trailing blank is added after
                ' them. The previous group is then reselected by value if it is still present.
                Do While rs.EOF = False
                    AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                Loop
                '
                'close recordset and set to nothing to avoid memory leaks
                '
                rs.Close()
                bizObj = Nothing
                AssignedToGroup.Items.Add(" ")
                If selectedGroupName <> "" Then AssignedToGroup.SelectedIndex = AssignedToGroup.Items.IndexOf(AssignedToGroup.Items.FindByValue(selectedGroupName))
            End If

            'add the item
            Dim selectDS As New DataSet
            Dim myRow As DataRow

            ' A GroupAssignments row whose AssignDatabase is blank and which matches product,
            ' version and platform exactly is a platform-level default. When exactly one such row
            ' exists, its name replaces item 0 and becomes selected.
            bizObj = CreateObject("BizClass.NET")
            selectDS = bizObj.EAGet("GroupAssignments", "GroupName", "EAModule = 'Change' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If selectDS.Tables(0).Rows.Count = 1 Then
                myRow = selectDS.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = myRow.Item("GroupName").ToString
                AssignedToGroup.SelectedIndex = 0
            End If
            selectDS.Dispose()
            bizObj = Nothing

            '
            'select the first group
            '
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2

            End If
            '
            'Get agent names for selected group
            '
            If Not IsNothing(AssignedToGroup.SelectedItem) AndAlso Trim(AssignedToGroup.SelectedItem.Text) <> "" Then

                bizObj = CreateObject("EasyAccess.biz")

                'Issue the query.
                rs = bizObj.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                '
                'if there is already a selected item then replicate it to the top of the list
                '
                Dim selectedAgentName As String

                ' A single space marks the blank entry, so it is not treated as a real previous
                ' agent.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    selectedAgentName = AssignedTo.SelectedItem.Text
                Else
                    selectedAgentName = ""
                End If
                '
                'clear the assigned to list
                '
                AssignedTo.Items.Clear()
                ' A still-valid previous agent stays first in the list, followed by a blank entry.
                If selectedAgentName <> "" Then
                    AssignedTo.Items.Add(selectedAgentName)
                End If

                AssignedTo.Items.Add(" ")
                '
                'check for recordset errors or no records found
                '
                If rs.EOF Then
                    '
                    'close the record set
                    '
                    rs.Close()
                    bizObj = Nothing

                    ' Leaving here skips the SetFocus call below, so focus is not moved when the
                    ' group has no available agents.
                    Exit Sub
                Else
                    Do While rs.EOF = False
                        ' The previous agent is already at the top of the list, so a matching
                        ' AgentID is not added a second time.
                        If rs.Fields("AgentID").Value <> selectedAgentName Then
                            AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                        End If
                        rs.MoveNext()
                    Loop
                    '
                    'close the record set
                    '
                    rs.Close()
                    bizObj = Nothing
                    AssignedTo.Items.Add(" ")
                End If
            End If
        End If

        '
        'set focus to database
        '
        SetFocus(Database)

        ' Normal completion must exit here rather than fall into the error label.
        Exit Sub
Err_Renamed:


    End Sub ' Platform_SelectedIndexChanged

    ''' <summary>
    ''' Rebuilds AssignedTo with every member of the newly chosen group, regardless of agent status.
    ''' It keeps any previously chosen agent at the top and finishes by focusing AssignedTo unless
    ''' the group has no members.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        '
        'Event Triggered when the Assigned To Dropdown changes
        '

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        '
        'redirect to login page in case of timeout
        '
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '
        'populate Assigned To dropdown by calling search business object
        '

        Dim rs As New ADODB.Recordset
        ' The query below reads AssignedToGroup.SelectedItem without a null check, so the change
        ' event is expected to fire with a group selected.
        Dim bizObj As Object = CreateObject("EasyAccess.biz")

        'Issue the query.
        rs = bizObj.EAGet("GroupMembers, Groups", "GroupMembers.AgentID", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And GroupMembers.GroupID = Groups.GroupID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        '
        'if there is already a selected item then replicate it to the top of the list
        '
        Dim selectedAgentName As String

        ' A previous agent is kept only if its text is not the single-space blank marker.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
            selectedAgentName = AssignedTo.SelectedItem.Text
        Else
            selectedAgentName = ""
        End If
        '
        'clear the assigned to list
        '
        AssignedTo.Items.Clear()
        ' The list is rebuilt as the previous agent (if any), a blank, and then the group's
        ' members.
        If selectedAgentName <> "" Then
            AssignedTo.Items.Add(selectedAgentName)
        End If
        AssignedTo.Items.Add(" ")
        '
        'check for recordset errors or no records found
        '
        If rs.EOF Then
            '
            'close the record set
            '
            rs.Close()
            bizObj = Nothing

            ' With no members, the handler ends here without moving focus.
            Exit Sub
        Else
            Do While rs.EOF = False
                ' Skips the AgentID already placed at the top, so the previous agent is not listed
                ' twice.
                If rs.Fields("AgentID").Value <> selectedAgentName Then
                    AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                End If
                rs.MoveNext()
            Loop
            '
            'close the record set
            '
            rs.Close()
            bizObj = Nothing
        End If

        'set focus to assigned to
        SetFocus(AssignedTo)

        ' Exits before the empty error label that errors jump to when Tracing is "False".
        Exit Sub
Err_Renamed:


    End Sub ' AssignedToGroup_SelectedIndexChanged
End Class
