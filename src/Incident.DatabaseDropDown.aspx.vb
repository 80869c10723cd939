' Handles three events of the incident page: starting a new incident, changing the selected
' database, and a two-step delete confirmation. When the Tracing session value is "False", errors
' jump to an empty label at the end of the handler, so the handler ends silently; otherwise errors
' propagate. Each handler redirects to the login page when LoggedIn is missing from the session.
' On a database change, a late-bound BizClass.NET object returns the groups that match the current
' selections, and when exactly one group comes back it also returns that group's available agents.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class Incident
    Inherits System.Web.UI.Page
    
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ClearIncident()

Err_Renamed:

    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objBizClass As Object
        Dim DSAgentMaster As DataSet
        Dim AssignedToAgent As String
        Dim r As DataRow
        Dim SelArray(4) As Object
        Dim GroupText As String

        ' When the Database changes,
        ' requery the list of groups that are assigned to
        ' the selected Product, Version, Platform and Database

        ' Save the AssignedToGroup value
        GroupText = AssignedToGroup.SelectedItem.Text

        ' The group and agent lists are requeried only when group assignments are enabled.
        ' Otherwise only the agent preselection further down can run.
        If Session("GroupAssignments") = "Enabled" Then
            ' A value of a single space, or no selection at all, is sent as an empty string. Only
            ' the first four of SelArray's five slots are filled.
            If ((Not IsNothing(Product.SelectedItem)) AndAlso (Product.SelectedItem.Value <> " ")) Then
                SelArray(0) = Product.SelectedItem.Value
            Else
                SelArray(0) = ""
            End If
            If ((Not IsNothing(Version.SelectedItem)) AndAlso (Version.SelectedItem.Value <> " ")) Then
                SelArray(1) = Version.SelectedItem.Value
            Else
                SelArray(1) = ""
            End If
            If ((Not IsNothing(Platform.SelectedItem)) AndAlso (Platform.SelectedItem.Value <> " ")) Then
                SelArray(2) = Platform.SelectedItem.Value
            Else
                SelArray(2) = ""
            End If
            If ((Not IsNothing(Database.SelectedItem)) AndAlso (Database.SelectedItem.Value <> " ")) Then
                SelArray(3) = Database.SelectedItem.Value
            Else
                SelArray(3) = ""
            End If
            objBizClass = CreateObject("BizClass.NET")
            DSAgentMaster = objBizClass.getAssignToGroup("Incident", SelArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The previously shown group text goes back in at index 0, and the fetched groups
            ' follow it.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(GroupText)

            For Each r In DSAgentMaster.Tables(0).Rows
                ' Write each Group in the list for the selected product
                AssignedToGroup.Items.Add(r.Item("GroupName").ToString)
            Next

            DSAgentMaster.Dispose()
            objBizClass = Nothing

            ' Two items means the saved entry plus exactly one fetched group. For example, " "
            ' plus "Support" gives a count of 2, and "Support" is selected.
            If AssignedToGroup.Items.Count = 2 Then
                ' If only one choice then
                ' pre select it
                AssignedToGroup.SelectedIndex = 1

                objBizClass = CreateObject("BizClass.NET")
                ' Returns the agents of the chosen group whose status is Available. Single quotes
                ' in the group name are doubled so the name stays inside its quoted literal.
                DSAgentMaster = objBizClass.EAGet("GroupMembers, Groups, Agents", _
                    "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                    "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And " & _
                    "GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", _
                    200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    AssignedToAgent = AssignedTo.SelectedItem.Text
                Else
                    AssignedToAgent = ""
                End If

                ' The list is rebuilt as a blank entry, then the previous agent if there was one,
                ' then the fetched agents except that one. For example, previous "A" with rows A
                ' and B gives " ", "A", "B".
                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(" ")
                If AssignedToAgent <> "" Then AssignedTo.Items.Add(AssignedToAgent)

                ' With no available agents the handler returns here, which skips the agent
                ' preselection and the focus change.
                If DSAgentMaster.Tables(0).Rows.Count < 1 Then
                    DSAgentMaster.Dispose()
                    objBizClass = Nothing
                    Exit Sub
                End If

                For Each r In DSAgentMaster.Tables(0).Rows
                    If r.Item("AgentID").ToString <> AssignedToAgent Then AssignedTo.Items.Add(r.Item("AgentID").ToString)
                Next

                DSAgentMaster.Dispose()
                objBizClass = Nothing

            End If

        End If

        If Session("AgentAssignments") = "Enabled" Then
            ' Two items means the blank entry plus one agent.
            If AssignedTo.Items.Count = 2 Then
                ' if only one choice then
                ' pre select it
                AssignedTo.SelectedIndex = 1
            End If
        End If

        SetFocus(Sequence)

Err_Renamed:

    End Sub

    Private Sub DeleteIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Without Delete permission, a VBScript message box is written into ErrorMessage and the
        ' button state stays as it is.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to Delete an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The button caption holds the state. The localized "Delete Incident" caption marks a
        ' first click, which switches the caption to "Are you sure?" and enables Yes and No. Any
        ' other caption restores the starting state.
        If DeleteIncident.Text = Application.Item(Session("Language") & " Delete Incident") Then
            DeleteIncident.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteIncident.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        Else
            DeleteIncident.Text = Application.Item(Session("Language") & " Delete Incident")
            DeleteIncident.Enabled = True
            YesButton.Enabled = False
            NoButton.Enabled = False
        End If

Err_Renamed:

    End Sub
End Class
