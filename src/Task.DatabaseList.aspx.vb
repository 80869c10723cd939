' Event handlers for a task page: one resets the form for a new task, and the other rebuilds the
' implementor group and implementor drop-downs when the database choice changes. Both first check
' the session login. When tracing is off, both send any runtime error to the PROC_ERR label, so
' the handler simply returns. The group choices come from an assignment lookup keyed on the
' product, version, platform and database selections, and fall back to every group name when
' nothing is assigned. The implementor list is then filled with the available agents of the
' selected group.
Imports Biz.BizTalk.XML
Imports System.Data.SqlClient

Partial Class Task

    Inherits System.Web.UI.Page

    Private Sub StartNewTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewTask.Click
        ' Only a "False" tracing flag installs the error jump; any other value lets errors reach
        ' the page.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        If Session("LoggedIn") Is Nothing Then
            ' The one-argument Redirect ends the request, so a timed-out session runs none of the
            ' code below.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' ClearDirtyData runs before ClearTask, and neither runs for a timed-out session.
        ClearDirtyData()
        ClearTask()

PROC_ERR:

    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged

        Dim AgentList As String
        Dim TempGroupName As String
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Access As Object
        Dim rs As ADODB.Recordset
        Dim searchResults() As Object
        ' ReDim creates indexes 0 to 4, but only 0 to 3 are filled; index 4 stays Nothing.
        ReDim searchResults(4)

        rs = New ADODB.Recordset
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) Then
                ' An empty selection becomes "", so the lookup always receives four values.
                searchResults(0) = Trim(Product.SelectedItem.Text)
            Else
                searchResults(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) Then
                searchResults(1) = Trim(Version.SelectedItem.Text)
            Else
                searchResults(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) Then
                searchResults(2) = Trim(Platform.SelectedItem.Text)
            Else
                searchResults(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) Then
                searchResults(3) = Trim(Database.SelectedItem.Text)
            Else
                searchResults(3) = ""
            End If

            Access = CreateObject("EasyAccess.biz")
            rs = Access.getAssignToGroup("Change", searchResults, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The current group is remembered so it can be re-selected or kept at index 0 after
            ' the list is rebuilt.
            If Not IsNothing(ImplementorGroup.SelectedItem) Then
                TempGroupName = Trim(ImplementorGroup.SelectedItem.Text)
            End If

            ImplementorGroup.Items.Clear()
            ' Two blank items come first; slot 0 may later take the single assigned group name.
            ImplementorGroup.Items.Add("")
            ImplementorGroup.Items.Add("")
            If rs.EOF Then
                'if No ImplementorGroups assigned reload All Groups                
                rs.Close()
                Access = Nothing
                ImplementorGroup.Items.Clear()
                ' In the fallback, the previous group stays at index 0, followed by two blanks and
                ' then every group name.
                ImplementorGroup.Items.Add(TempGroupName)
                ImplementorGroup.Items.Add("")
                ImplementorGroup.Items.Add("")

                Access = CreateObject("EasyAccess.biz")
                rs = Access.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    rs.MoveFirst()
                End If
                Do While Not rs.EOF
                    ImplementorGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                Loop
                rs.Close()
                Access = Nothing
            Else
                Do While Not rs.EOF
                    ImplementorGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                Loop
                rs.Close()
                Access = Nothing
                If TempGroupName <> "" Then
                    ' Items added as plain strings have value equal to text. If the old group is
                    ' missing, IndexOf(Nothing) gives -1 and the selection is cleared.
                    ImplementorGroup.SelectedIndex = ImplementorGroup.Items.IndexOf(ImplementorGroup.Items.FindByValue(TempGroupName))
                End If
            End If
            Dim tds As New DataSet

            Access = CreateObject("BizClass.NET")
            ' Single quotes are doubled before the values go into the filter, so a product text
            ' It's becomes It''s inside the quoted literal.
            tds = Access.EAGet("GroupAssignments", "GroupName", "EAModule = 'Task' and AssignProduct = '" & _
                Replace(CStr(searchResults(0)), "'", "''") & "' and AssignVersion = '" & _
                Replace(CStr(searchResults(1)), "'", "''") & "' and AssignPlatform = '" & _
                Replace(CStr(searchResults(2)), "'", "''") & "' and AssignDatabase = '" & _
                Replace(CStr(searchResults(3)), "'", "''") & "'", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim tdr0 As DataRow

            ' Exactly one matching assignment row puts its group name into slot 0 and selects it.
            If tds.Tables(0).Rows.Count = 1 Then
                tdr0 = tds.Tables(0).Rows(0)
                ImplementorGroup.Items(0).Text = tdr0("GroupName").ToString
                ImplementorGroup.SelectedIndex = 0
            End If

            tds.Dispose()
            Access = Nothing

            ' Three items mean the two blanks plus one group, so the only real group at index 2 is
            ' chosen.
            If ImplementorGroup.Items.Count = 3 Then
                ImplementorGroup.SelectedIndex = 2
            End If

            'reload Implementor list

            If Not IsNothing(ImplementorGroup.SelectedItem) Then
                If Trim(ImplementorGroup.SelectedItem.Text) <> "" Then
                    Access = CreateObject("EasyAccess.biz")
                    rs = Access.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(ImplementorGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    ' Reading Items(0) assumes the implementor list is not empty; a lone space
                    ' counts as no previous implementor.
                    If Implementor.Items(0).Text <> " " Then
                        AgentList = Implementor.Items(0).Text
                    Else
                        AgentList = ""
                    End If
                    Implementor.Items.Clear()
                    If AgentList <> "" Then
                        Implementor.Items.Add(AgentList)
                    End If
                    Implementor.Items.Add(" ")
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            ' This prevents a duplicate: with A12 kept and rows A12 and B7, the
                            ' list becomes A12, " ", B7.
                            If rs.Fields("AgentID").Value <> AgentList Then  ' the AgentList value is already first
                                Implementor.Items.Add(rs.Fields("AgentID").Value)
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    Access = Nothing
                End If
            End If
        End If
' This label is both the normal exit and the target of the error jump.
PROC_ERR:

    End Sub


End Class
