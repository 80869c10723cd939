Partial Class Problem
    Inherits System.Web.UI.Page

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        Dim strLastPlatform As String
        Dim objEasy As Object 'object reference for easy queries
        Dim objRs As New ADODB.Recordset 'used as a reference to the returned recordset
        Dim ds As DataSet
        Dim dr As DataRow
        Dim strAssignedString As String
        Dim categorizationValues(4) As Object


        'Error handling levels
        'False - All errors are 'trapped'
        'True - Errors ARE NOT trapped so we can see what is going on
        If Session("Tracing") = "False" Then
            ' Only when tracing is "False" are errors trapped; ErrorTrap does nothing, so a
            ' failure ends the handler quietly with the lists left half rebuilt.
            On Error GoTo ErrorTrap
        End If

        'if sessions have ended then go to the logon page
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Initialization
        Platform.Items.Clear()
        ' The blank " " first entry is the "nothing chosen" value that the checks below compare
        ' against.
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        strLastPlatform = ""


        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            'load corresponding platforms based on version and product selected
            objEasy = CreateObject("EasyAccess.biz")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Single quotes are doubled to keep each value inside its SQL literal. Rows match
                ' the selected company, rows with no company, or a company named after a group the
                ' logged-in agent belongs to.
                objRs = objEasy.EAGet("Categorizations", "Platform", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                        "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                        "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')" & _
                        " or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company selected, only rows without a company or for the agent's own
                ' groups are listed.
                objRs = objEasy.EAGet("Categorizations", "Platform", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & _
                        "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & _
                        "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '')" & _
                        " or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            'now put the platforms in the drop down list
            If Not objRs.EOF Then
                objRs.MoveFirst()
                While Not objRs.EOF
                    If Not IsDBNull(objRs.Fields("Platform").Value) Then
                        ' This skips duplicates only because the query sorts by platform, so equal
                        ' names sit next to each other; e.g. A, A, B lists A, B.
                        If strLastPlatform <> objRs.Fields("Platform").Value Then
                            Platform.Items.Add(objRs.Fields("Platform").Value)
                        End If
                        ' A null platform leaves the last name unchanged, so it cannot break the
                        ' duplicate check.
                        strLastPlatform = objRs.Fields("Platform").Value
                    End If
                    objRs.MoveNext()
                End While
            End If

            'clean up before leaving this block as variables set in this block will be disposed
            objRs.Close()
            objEasy = Nothing
        End If

        'find out if we are assigning automatically the incident by group, if so, try to assign it automatically
        If Session("GroupAssignments") = "Enabled" Then
            'set the array of assigned product, version, platform, and database
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                categorizationValues(0) = Product.SelectedItem.Value
            Else
                categorizationValues(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                categorizationValues(1) = Version.SelectedItem.Value
            Else
                categorizationValues(1) = ""
            End If

            ' The platform and database lists were just rebuilt with only the blank selected, so
            ' these two entries end up empty.
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                categorizationValues(2) = Platform.SelectedItem.Value
            Else
                categorizationValues(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                categorizationValues(3) = Database.SelectedItem.Value
            Else
                categorizationValues(3) = ""
            End If

            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                strAssignedString = AssignedToGroup.SelectedItem.Text
            End If

            objEasy = CreateObject("EasyAccess.biz")
            objRs = objEasy.getAssignToGroup("Problem", categorizationValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

            AssignedToGroup.Items.Clear()
            ' The two blank entries are placeholders. Index 0 may be renamed below and suggested
            ' groups start at index 2.
            AssignedToGroup.Items.Add(" ")
            AssignedToGroup.Items.Add(" ")
            If objRs.EOF Then
                ' With no suggested group, the earlier choice is put back so it is not lost.
                AssignedToGroup.Items.Add(strAssignedString)
            End If
            While Not objRs.EOF
                AssignedToGroup.Items.Add(objRs.Fields("GroupName").Value)
                objRs.MoveNext()
            End While

            'clean up before leaving this block as variables set in this block will be disposed
            objRs.Close()
            objEasy = Nothing

            ds = New DataSet
            objEasy = CreateObject("BizClass.NET")
            'sort the assignment table by group name
            ds = objEasy.EAGet("GroupAssignments", "GroupName", "EAModule = 'Problem' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) _
                                    & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) _
                                    & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) _
                                    & "' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'we need to assign it only if there is only one assignment
            If ds.Tables(0).Rows.Count = 1 Then
                ' An assignment is used only when exactly one row matches. AssignDatabase must be
                ' empty and Platform is the blank just rebuilt.
                dr = ds.Tables(0).Rows(0)
                ' Only the text of the first placeholder changes, so the selection stays where it
                ' was.
                AssignedToGroup.Items(0).Text = dr("GroupName").ToString
            End If

            'clean up before leaving this block as variables set in this block will be disposed
            ds.Dispose()
            objEasy = Nothing

            'If we don't assign it to one person by group, assign it to a person
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    'load all the agents attached to the assigned group
                    objEasy = CreateObject("EasyAccess.biz")
                    objRs = objEasy.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' " & _
                        "And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    'this is here in case there is more than one group chosen
                    If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                        strAssignedString = AssignedTo.SelectedItem.Text
                    Else
                        strAssignedString = ""
                    End If
                    AssignedTo.Items.Clear()


                    If strAssignedString <> "" Then
                        AssignedTo.Items.Add(strAssignedString)

                    End If
                    AssignedTo.Items.Add(" ")

                    While Not objRs.EOF
                        ' This skips the kept agent so it is not listed twice.
                        If objRs.Fields("AgentID").Value <> strAssignedString Then
                            AssignedTo.Items.Add(objRs.Fields("AgentID").Value)
                        End If
                        objRs.MoveNext()
                    End While

                    'clean up before leaving this block as variables set in this block will be disposed
                    objRs.Close()
                    objEasy = Nothing
                End If
            End If
        End If

        'Here we want to set the assignedto field to the first entry. When we do the automatic assignments
        'to a single person we always set it to the second entry in the drop down list
        'if there isn't anyone assigned just set it back to the regular ' ' entry
        If Session("AgentAssignments") = "Enabled" Then
            ' Two items mean either a blank and a single available agent, which selects that
            ' agent, or the kept agent and a blank, which selects the blank.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to Platform, the next field to fill after the list is rebuilt.
        SetFocus(Platform)

        Exit Sub
ErrorTrap:

    End Sub
End Class
