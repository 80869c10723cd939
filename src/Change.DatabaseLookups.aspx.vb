' Handles three postback events of the Change page: starting a new change, reacting to a new
' database choice, and asking to delete. Each handler first reads Session("Tracing"). When it is
' "False", any error jumps to a WrapItUp label that ends the sub. A missing LoggedIn session value
' sends the user back to the login page. When group assignments are enabled, the database handler
' rebuilds AssignedToGroup from COM business objects and preselects a rule-matched group. It then
' refills AssignedTo with that group's available agents. Deletion here only arms a Yes/No
' confirmation.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class Change
    Inherits Page

    Private Sub StartNewChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewChange.Click
        ' Errors are swallowed only when tracing is off; otherwise they propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo WrapItUp

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ClearChange()

WrapItUp:

    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged
        Dim oAssignedGroup As Object
        Dim rs As ADODB.Recordset
        ' Five slots, indices 0 to 4; only 0 to 3 are filled, in product, version, platform,
        ' database order.
        Dim Parameters(4)
        Dim DS As DataSet
        Dim dr As DataRow
        Dim OldGroup As String
        Dim OldAgent As String

        If Session("Tracing") = "False" Then On Error GoTo WrapItUp

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rs = New ADODB.Recordset

        ' With assignments disabled, the handler does nothing but move focus.
        If Session("GroupAssignments") = "Enabled" Then
            ' A missing selection becomes an empty string, so every lookup parameter is a string.
            If Not IsNothing(Product.SelectedItem) Then
                Parameters(0) = Trim(Product.SelectedItem.Text)
            Else
                Parameters(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) Then
                Parameters(1) = Trim(Version.SelectedItem.Text)
            Else
                Parameters(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) Then
                Parameters(2) = Trim(Platform.SelectedItem.Text)
            Else
                Parameters(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) Then
                Parameters(3) = Trim(Database.SelectedItem.Text)
            Else
                Parameters(3) = ""
            End If

            oAssignedGroup = CreateObject("EasyAccess.biz")
            rs = oAssignedGroup.getAssignToGroup("Change", Parameters, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            ' The current group is remembered so it can be restored after the list is rebuilt.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                OldGroup = Trim(AssignedToGroup.SelectedItem.Text)
            End If

            ' Two blank placeholders occupy indices 0 and 1; index 0 may later take the single
            ' rule-matched group name.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add("")
            AssignedToGroup.Items.Add("")

            ' If no groups come back for these parameters, the list is rebuilt as the old group
            ' plus two blanks, followed by every group name.
            If rs.EOF Then
                rs.Close()
                oAssignedGroup = Nothing

                AssignedToGroup.Items.Clear()
                AssignedToGroup.Items.Add(OldGroup)
                AssignedToGroup.Items.Add("")
                AssignedToGroup.Items.Add("")
                oAssignedGroup = CreateObject("EasyAccess.biz")
                rs = oAssignedGroup.getGroupNameList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    rs.MoveFirst()
                End If

                While Not rs.EOF
                    AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                End While

                rs.Close()
                oAssignedGroup = Nothing
            Else
                ' Groups are appended after the two placeholders, and a trailing " " item is
                ' added.
                While Not rs.EOF
                    AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
                    rs.MoveNext()
                End While

                rs.Close()
                oAssignedGroup = Nothing

                AssignedToGroup.Items.Add(" ")

                ' The old group is reselected by value.
                If OldGroup <> "" Then
                    AssignedToGroup.SelectedIndex = AssignedToGroup.Items.IndexOf(AssignedToGroup.Items.FindByValue(OldGroup))
                End If
            End If

            DS = New DataSet
            oAssignedGroup = CreateObject("BizClass.NET")
            ' Apostrophes are doubled so the four values stay inside their quoted SQL literals.
            DS = oAssignedGroup.EAGet("GroupAssignments", "GroupName", "EAModule = 'Change' and AssignProduct = '" & Trim(Replace(Parameters(0), "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Parameters(1), "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Parameters(2), "'", "''")) & "' and AssignDatabase = '" & Trim(Replace(Parameters(3), "'", "''")) & "'", 200, "GroupName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            ' Exactly one matching row, e.g. "Network", renames item 0 to "Network" and selects
            ' it. Zero or several rows leave the selection alone.
            If DS.Tables(0).Rows.Count = 1 Then
                dr = DS.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = dr.Item("GroupName").ToString
                AssignedToGroup.SelectedIndex = 0
            End If
            DS.Dispose()
            oAssignedGroup = Nothing

            ' Three items occur only in the fallback branch when the group list is empty. Index 2
            ' is then a blank.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            ' A blank group name skips the agent reload, leaving AssignedTo untouched.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    oAssignedGroup = CreateObject("EasyAccess.biz")
                    rs = oAssignedGroup.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    ' A single space counts as no agent chosen.
                    If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                        OldAgent = AssignedTo.SelectedItem.Text
                    Else
                        OldAgent = ""
                    End If

                    ' The previous agent is kept as the first entry, and " " follows it as the
                    ' empty choice.
                    AssignedTo.Items.Clear()
                    If OldAgent <> "" Then
                        AssignedTo.Items.Add(OldAgent)
                    End If

                    AssignedTo.Items.Add(" ")
                    If Not rs.EOF Then
                        While Not rs.EOF
                            ' Skips the previous agent so it is not listed twice.
                            If rs.Fields("AgentID").Value <> OldAgent Then
                                AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                            End If
                            rs.MoveNext()
                        End While
                    Else
                        ' With no available agents, the handler exits before SetFocus. AssignedTo
                        ' keeps only the old agent and " ".
                        rs.Close()
                        oAssignedGroup = Nothing
                        Exit Sub
                    End If

                    rs.Close()
                    oAssignedGroup = Nothing
                End If
            End If
        End If
        ' Reached only when no early exit or trapped error occurred.
        SetFocus(Sequence)
WrapItUp:
    End Sub

    Private Sub DeleteChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteChange.Click
        If Session("Tracing") = "False" Then On Error GoTo WrapItUp

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID has apostrophes doubled before the permission check.
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Change") Then
            ' The refusal is shown as a client-side VBScript MsgBox written into the ErrorMessage
            ' control. The text is looked up in Application by language-prefixed key.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Delete a Change Request.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' No record is removed here; the button turns into a prompt, and Yes or No becomes the
            ' next step.
            DeleteChange.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteChange.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        End If

        ' Runs only when the user has delete permission.
        ClearDirtyData()
WrapItUp:
    End Sub

End Class
