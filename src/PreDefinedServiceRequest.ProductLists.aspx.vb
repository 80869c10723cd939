Imports System.Web
Partial Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    Private Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        On Error GoTo 0

        ' Errors jump to err_handler only when Tracing is "False". Otherwise the earlier On Error
        ' GoTo 0 leaves trapping off, so a failure propagates and can be seen.
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' A request whose session has no LoggedIn value is sent back to the login page with
            ' the timeout flag.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' General error trapping variable declarations
        Dim Msg As String
        Dim Command As String

        ' Variable declarations for storing returns from middle-tier objects
        Dim obj As Object
        Dim mrs As New ADODB.Recordset
        Dim Parms() As Object

        ReDim Parms(4)
        Dim tempStr As String
        If Not IsNothing(Product.SelectedItem) Then
            tempStr = Replace(Product.SelectedItem.Text, "'", "''")
            ' Choosing a product resets the dependent Version, Platform and Database lists to one
            ' blank entry each, so no choice from an earlier product survives.
            Version.Items.Clear()
            Version.Items.Add(" ")

            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")

            Version.Items.Clear()
            Version.Items.Add(" ")

            Dim lastValue As String = ""
            ' Each handler creates its own late-bound EasyAccess.biz object and drops it once the
            ' recordset has been read.
            obj = CreateObject("EasyAccess.biz")

            ' The filter keeps rows for the selected product whose Company is NULL or empty.
            ' Doubling single quotes keeps the product text inside its SQL literal, so O'Neil
            ' becomes O''Neil.
            mrs = obj.EAGet("Categorizations", _
                            "Version", _
                            "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And " & _
                            "(Company is NULL or Company = '')", _
                            9999, _
                            "Version Asc", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)

            ' MoveFirst runs only when rows exist, because MoveFirst on an empty ADO recordset
            ' raises an error.
            If Not mrs.EOF Then
                mrs.MoveFirst()
            End If
            ' Rows arrive sorted by Version, so equal values sit next to each other and comparing
            ' with lastValue drops the repeats. For rows 1.0, 1.0, 2.0 the list becomes blank,
            ' 1.0, 2.0. Null rows are skipped without changing lastValue.
            Do While Not mrs.EOF
                If Not IsDBNull(mrs.Fields("Version").Value) Then
                    If (lastValue <> mrs.Fields("Version").Value) Then
                        Version.Items.Add(mrs.Fields("Version").Value)
                    End If
                    lastValue = mrs.Fields("Version").Value
                End If
                mrs.MoveNext()
            Loop

            mrs.Close()
            obj = Nothing
        End If
' A trapped error lands here and ends the handler silently, so a list may be left partly filled.
err_handler:
    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        ' Trapping is set before the session check here, and the handler has no On Error GoTo 0.
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        ' General error trapping variable declarations
        Dim Msg As String
        Dim Command As String

        ' Variable declarations for storing returns from middle-tier objects
        Dim obj As Object
        Dim mrs As ADODB.Recordset
        Dim Parms() As Object

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ReDim Parms(4)
        mrs = New ADODB.Recordset
        ' Platform and Database are reset before the selection check, so they end up blank even
        ' when the query does not run.
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        ' The platform query needs both a product and a version. Its filter adds the selected
        ' version to the product and Company conditions.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            Dim lastValue As String = ""
            obj = CreateObject("EasyAccess.biz")

            mrs = obj.EAGet("Categorizations", _
                            "Platform", _
                            "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And " & _
                            "Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And " & _
                            "(Company is NULL or Company = '')", _
                            9999, _
                            "Platform Asc", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)

            If Not mrs.EOF Then
                mrs.MoveFirst()
            End If
            ' Same adjacent-duplicate removal as the version loop, relying on the Platform Asc
            ' ordering.
            Do While Not mrs.EOF
                If Not IsDBNull(mrs.Fields("Platform").Value) Then
                    If (lastValue <> mrs.Fields("Platform").Value) Then
                        Platform.Items.Add(mrs.Fields("Platform").Value)
                    End If
                    lastValue = mrs.Fields("Platform").Value
                End If
                mrs.MoveNext()
            Loop

            mrs.Close()
            obj = Nothing

        End If
err_handler:
    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        ' General error trapping variable declarations
        Dim Msg As String
        Dim Command As String

        ' Variable declarations for storing returns from middle-tier objects
        Dim obj As Object
        Dim mrs As ADODB.Recordset
        Dim Parms() As Object

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ReDim Parms(4)
        mrs = New ADODB.Recordset

        ' The database list is narrowed by product, version and platform together, and all three
        ' must be selected.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim lastValue As String = ""
            obj = CreateObject("EasyAccess.biz")

            mrs = obj.EAGet("Categorizations", _
                            "DB", _
                            "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And " & _
                            "Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And " & _
                            "Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And " & _
                            "(Company is NULL or Company = '')", _
                            9999, _
                            "DB Asc", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)

            If Not mrs.EOF Then
                mrs.MoveFirst()
            End If
            ' Database is cleared only inside this branch. When a selection is missing, the
            ' Database list keeps its previous items.
            Database.Items.Clear()
            Database.Items.Add(" ")
            Do While Not mrs.EOF
                If Not IsDBNull(mrs.Fields("DB").Value) Then
                    If (lastValue <> mrs.Fields("DB").Value) Then
                        Database.Items.Add(mrs.Fields("DB").Value)
                    End If
                    lastValue = mrs.Fields("DB").Value
                End If
                mrs.MoveNext()
            Loop

            mrs.Close()
            obj = Nothing
        End If
err_handler:
    End Sub

    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim obj As Object
        Dim mrs As New ADODB.Recordset
        Dim selected As String

        obj = CreateObject("EasyAccess.biz")

        ' The query joins group members to their group and agent rows for the group named by the
        ' selected value. It keeps only agents whose status is Available, ordered by AgentID, and
        ' passes 200 in the row-count position.
        mrs = obj.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available'" & " And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The current agent is kept unless nothing is selected or the selection is the blank
        ' entry.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
            selected = AssignedTo.SelectedItem.Text
        Else
            selected = ""
        End If

        AssignedTo.Items.Clear()

        ' The kept agent goes first, so it stays selected, and the blank follows.
        If selected <> "" Then
            AssignedTo.Items.Add(selected)
        End If
        AssignedTo.Items.Add(" ")


        While Not mrs.EOF
            ' The kept agent was already added at the top, so it is skipped here to avoid listing
            ' it twice.
            If (mrs.Fields("AgentID").Value <> selected) Then
                AssignedTo.Items.Add(mrs.Fields("AgentID").Value)
            End If
            mrs.MoveNext()
        End While
        mrs.Close()
        obj = Nothing
err_handler:
    End Sub
    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ' Both clears run before the redirect, which ends the processing of this request and
        ' reloads the page fresh.
        ClearDirtyData()
        ClearIncident()

        Response.Redirect("PreDefinedServiceRequest.aspx")

err_handler:
        'Error Trap

    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' General error trapping variable declarations
        Dim Msg As String

        ' Variable declarations for storing returns from middle-tier objects
        Dim obj As Object
        Dim mrs As ADODB.Recordset
        Dim Parms() As Object
        Dim assignedGroup As String

        ReDim Parms(4)
        mrs = New ADODB.Recordset
        ' The current group text is read before the list is cleared so that it can be put back as
        ' the first item. AssignedToGroup must have a selected item here.
        assignedGroup = AssignedToGroup.SelectedItem.Text

        ' Group suggestions are rebuilt only when the session's GroupAssignments value is
        ' "Enabled". In every other case the group list is left untouched.
        If Session("GroupAssignments") = "Enabled" Then
            ' Parms(0) to Parms(3) hold product, version, platform and database in that order.
            ' Having no selection or choosing the blank " " entry both become "". Parms(4) is
            ' never set.
            If Not IsNothing(Product.SelectedItem) AndAlso Not (Product.SelectedItem.Value = " ") Then
                Parms(0) = Product.SelectedItem.Value
            Else
                Parms(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Not (Version.SelectedItem.Value = " ") Then
                Parms(1) = Version.SelectedItem.Value
            Else
                Parms(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) AndAlso Not (Platform.SelectedItem.Value = " ") Then
                Parms(2) = Platform.SelectedItem.Value
            Else
                Parms(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Not (Database.SelectedItem.Value = " ") Then
                Parms(3) = Database.SelectedItem.Value
            Else
                Parms(3) = ""
            End If

            obj = CreateObject("EasyAccess.biz")
            ' The four categorization values are passed with the "Incident" type and the session
            ' identity, and the groups come back in a GroupName column.
            mrs = obj.getAssignToGroup("Incident", Parms, Session("LoginType"), Session("LoginID"), Session.SessionID)
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(assignedGroup)

            While Not mrs.EOF
                ' Returned group names are appended after the kept group in the order the
                ' recordset gives them.
                AssignedToGroup.Items.Add(mrs.Fields("GroupName").Value)
                mrs.MoveNext()
            End While
            mrs.Close()
            obj = Nothing

        End If

err_handler:

    End Sub


    Private Sub DeleteIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteIncident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check permissions
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox " & Chr(34) & "You do not have permission to delete an Incident.  " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If

        ' Delete works in two steps. The first click turns the button into a disabled "Are you
        ' sure?" prompt and enables Yes and No. Any other button text restores the idle state with
        ' Yes and No disabled.
        If DeleteIncident.Text = "Delete" Then
            DeleteIncident.Text = "Are you sure?"
            DeleteIncident.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        Else
            DeleteIncident.Text = "Delete"
            DeleteIncident.Enabled = True
            YesButton.Enabled = False
            NoButton.Enabled = False
        End If
        Exit Sub

err_handler:
    End Sub

End Class
