' Handles three postback events of the problem page: starting a new problem, reacting to a change
' in the selected database, and the two-step delete prompt. Each handler first checks for a
' logged-in session and otherwise redirects to the login page with a timeout flag. The database
' handler rebuilds the AssignedToGroup list from the selected product, version, platform and
' database, then rebuilds the AssignedTo agent list for the group that ends up selected. Session
' settings decide whether each of those steps runs. Localized texts are read from Application
' using keys made of the session language followed by the English text.
Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub StartNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewProblem.Click

        ' When the session's Tracing value is "False", any runtime error jumps to the label at the
        ' end and the handler exits silently; otherwise errors propagate.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_StartNewProblem_Click

        ' A missing LoggedIn entry means the session has expired, so the user is sent to the login
        ' page before anything else runs.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' All reset work is delegated to ClearProblem.
        ClearProblem()

Err_StartNewProblem_Click:
        Exit Sub

    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Database_SelectedIndexChanged

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim strAssignedTo As String
        Dim BizObject As Object
        Dim Arguments(4) As Object
        Dim OldAssignedTo As String
        Dim Save_rs As New ADODB.Recordset()
        Dim ds As DataSet
        Dim row As DataRow
        Dim Group As String

        strAssignedTo = AssignedToGroup.SelectedItem.Text

        ' Lists are rebuilt only when group assignments are enabled; otherwise AssignedToGroup and
        ' AssignedTo keep their current items.
        If Session.Item("GroupAssignments") = "Enabled" Then
            'get EasyAccess group assignements RS based upon selection in the Product(s)
            If Not IsNothing(Product.SelectedItem) AndAlso Trim(Product.SelectedItem.Text) <> "" Then
                ' Each of the four arguments falls back to an empty string when its list has no
                ' selection or a blank one, so the business call always receives four strings.
                Arguments(0) = Product.SelectedItem.Text
            Else
                Arguments(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Trim(Version.SelectedItem.Text) <> "" Then
                Arguments(1) = Version.SelectedItem.Text
            Else
                Arguments(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Trim(Platform.SelectedItem.Text) <> "" Then
                Arguments(2) = Platform.SelectedItem.Text
            Else
                Arguments(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Trim(Database.SelectedItem.Text) <> "" Then
                Arguments(3) = Database.SelectedItem.Text
            Else
                Arguments(3) = ""
            End If
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                Group = AssignedToGroup.SelectedItem.Text
            End If

            BizObject = CreateObject("EasyAccess.biz")
            ' The result is an ADODB recordset of GroupName rows, read until EOF below.
            Save_rs = BizObject.getAssignToGroup("Problem", Arguments, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            ' Clearing drops the previous selection; the two blanks added next reserve index 0 for
            ' the product group and index 1 for the empty choice.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add("") 'will be either the product group name based upon what product/version/platform/database returned above in EA DB or blank
            AssignedToGroup.Items.Add("") 'always added to the top of AssignToGroup dropdownlist
            While Not Save_rs.EOF
                AssignedToGroup.Items.Add(Save_rs.Fields("GroupName").Value)
                Save_rs.MoveNext()
            End While
            Save_rs.Close()
            BizObject = Nothing

            ds = New System.Data.DataSet()
            BizObject = CreateObject("BizClass.NET")
            ' Single quotes in each selected text are doubled so that the value can sit inside the
            ' quoted literals of the filter string.
            ds = BizObject.EAGet("GroupAssignments", "GroupName", _
                                 "EAModule = 'Problem' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & _
                                 "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & _
                                 "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & _
                                 "' and AssignDatabase = '" & Trim(Replace(Database.SelectedItem.Text, "'", "''")) & "'", _
                                 200, "GroupName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' Index 0 is filled only when exactly one row matches; zero or several matches leave
            ' it blank.
            If ds.Tables(0).Rows.Count = 1 Then
                row = ds.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = row("GroupName").ToString() 'change 1st entry in AssignToGroup dropdownlist to the product group name
            End If
            ds.Dispose()
            BizObject = Nothing

            ' With one returned group the list is [product group or blank, blank, group], so Count
            ' is 3; two returned groups give a Count of 4, and no group is auto-selected.
            If AssignedToGroup.Items.Count = 3 Then AssignedToGroup.SelectedIndex = 2 'select the only returned group; 0 is the product group name if it exists and 1 is always blank

            ' Agents are reloaded only when the group selection after the rebuild is non-blank.
            If Not IsNothing(AssignedToGroup.SelectedItem) AndAlso Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                'get EasyAccess UserProfiles RS (only Users that are Agents)
                BizObject = CreateObject("EasyAccess.biz")
                ' The filter joins GroupMembers, Groups and Agents and keeps only agents in the
                ' selected group whose status is Available.
                Save_rs = BizObject.EAGet("GroupMembers, Groups, Agents", _
                                          "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", _
                                          "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", _
                                          200, "GroupMembers.AgentID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                'add the Agents to the About To Be Completed By dropdown list if they are set to Available
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    ' The comparison is against a single space because that is the blank
                    ' entry this handler adds.
                    OldAssignedTo = AssignedTo.SelectedItem.Text
                Else
                    OldAssignedTo = ""
                End If
                AssignedTo.Items.Clear()
                ' The earlier agent stays at the top so that an assignment to someone who is no
                ' longer available is still listed.
                If OldAssignedTo <> "" Then 'enter old value into dropdownlist for agents no longer available
                    AssignedTo.Items.Add(OldAssignedTo)
                End If
                AssignedTo.Items.Add(" ")
                While Not Save_rs.EOF
                    ' The earlier agent is skipped here so they are not listed twice.
                    If Save_rs.Fields.Item("AgentID").Value <> OldAssignedTo Then
                        AssignedTo.Items.Add(Save_rs.Fields.Item("AgentID").Value)
                    End If
                    Save_rs.MoveNext()
                End While
                Save_rs.Close()
                BizObject = Nothing
            End If
        End If

        If Session.Item("AgentAssignments") = "Enabled" Then
            ' This holds only when there was no earlier agent and exactly one agent was added, so
            ' [" ", "A12"] selects "A12", while [old, " ", ...] is left alone.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then AssignedTo.SelectedIndex = 1 'select 2nd entry in AssignedTo dropdownlist; 0 is always blank 
        End If

        Call SetFocus(Sequence)

Err_Database_SelectedIndexChanged:
        Exit Sub

    End Sub

    Private Sub DeleteIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteIncident.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_DeleteIncident_Click

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '********  Check the Security of the user  *******
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Incident") Then
            ' On denial, a client-side VBScript MsgBox is written into the ErrorMessage label, and
            ' the handler returns without touching the delete buttons.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You do not have permission to Delete a Problem.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The caption acts as the state. On the first click the button shows the localized "Are
        ' you sure?", disables itself and enables Yes and No. Any other caption restores the
        ' initial state.
        If DeleteIncident.Text = Application.Item(Session.Item("Language") & " Delete Problem") Then
            DeleteIncident.Text = Application.Item(Session.Item("Language") & " Are you sure?")
            DeleteIncident.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        Else
            DeleteIncident.Text = Application.Item(Session.Item("Language") & " Delete Problem")
            DeleteIncident.Enabled = True
            YesButton.Enabled = False
            NoButton.Enabled = False
        End If

Err_DeleteIncident_Click:
        Exit Sub

    End Sub

End Class
