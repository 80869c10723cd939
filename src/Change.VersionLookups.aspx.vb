' Refreshes the Platform, Database, group and agent drop-downs when the Version selection changes
' on the change form. First it loads the distinct platforms for the chosen product, version and
' company through the EasyAccess.biz component. When group assignments are enabled, it then
' rebuilds AssignedToGroup from the matching assignment groups, or from all group names if none
' match. For a selected group, it lists that group's available agents in AssignedTo, keeping the
' agent already shown first.
Imports System.Data.SqlClient
Imports System.Web.Mail
Partial Public Class Change
    Inherits System.Web.UI.Page

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        Dim AssignToGrp As String

        ' The local handler is set only when tracing is off. With it set, any error jumps to the
        ' end of the method and leaves the lists as far as they had been rebuilt; otherwise errors
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oldproduct As String
        oldproduct = ""

        Dim settingsRS As ADODB.Recordset
        Dim agntObj As Object
        Dim grpmembersRS As ADODB.Recordset
        Dim assignedto As String
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            settingsRS = New ADODB.Recordset
            agntObj = CreateObject("EasyAccess.biz")

            ' Single quotes are doubled so that the selected texts fit inside the SQL literals.
            ' With a company selected, rows for that company or with a blank or null company
            ' match; without one, only rows with a blank or null company match.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                settingsRS = agntObj.EAGet("Categorizations", "Platform", "Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' and Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' and (Company = '" + Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") + "' or Company is Null or Company = '') and (EAModule='Change' or EAModule = '' or EAModule is Null)  Group by Platform", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                settingsRS = agntObj.EAGet("Categorizations", "Platform", "Product = '" + Replace(Product.SelectedItem.Text, "'", "''") + "' and Version = '" + Replace(Version.SelectedItem.Text, "'", "''") + "' and (Company = '' or Company is Null) and (EAModule='Change' or EAModule = '' or EAModule is Null)  Group by Platform", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' When no platform matches, the Platform and Database lists are reset to a blank entry
            ' and the group lists are refreshed below.
            If settingsRS.EOF Then
                Platform.Items.Clear()
                Platform.Items.Add(" ")
                Database.Items.Clear()
                Database.Items.Add(" ")
                settingsRS.Close()
                agntObj = Nothing
                GoTo VersionGroups
            End If

            ' A blank first entry leaves no platform preselected. Database is emptied too, so it
            ' starts blank for the new version.
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")

            If Not settingsRS.EOF Then
                settingsRS.MoveFirst()
            End If

            Do While Not settingsRS.EOF
                If Not IsDBNull(settingsRS.Fields("Platform").Value) Then
                    ' Rows arrive sorted by Platform, so comparing with the previous value skips
                    ' repeats; for example, rows A, A, B add only A and B.
                    If oldproduct <> settingsRS.Fields("Platform").Value Then
                        Platform.Items.Add(settingsRS.Fields("Platform").Value)
                    End If
                    oldproduct = settingsRS.Fields("Platform").Value
                End If

                settingsRS.MoveNext()
            Loop
            settingsRS.Close()
            agntObj = Nothing
        End If

VersionGroups:
        ' Group and agent lists are rebuilt only when the session has group assignments enabled.
        If Session("GroupAssignments") = "Enabled" Then
            Dim pDataRR As ADODB.Recordset
            Dim pDataR As System.Data.DataRow

            ' Slots 0 to 3 carry the trimmed product, version, platform and database, with an
            ' empty string when nothing is selected; slot 4 is not set here.
            Dim parms(4) As Object

            pDataRR = New ADODB.RecordsetClass

            If Not IsNothing(Product.SelectedItem) Then
                parms(0) = Trim(Product.SelectedItem.Text)
            Else
                parms(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) Then
                parms(1) = Trim(Version.SelectedItem.Text)
            Else
                parms(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) Then
                parms(2) = Trim(Platform.SelectedItem.Text)
            Else
                parms(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) Then
                parms(3) = Trim(Database.SelectedItem.Text)
            Else
                parms(3) = ""
            End If

            Dim Obj2 As Object
            Obj2 = CreateObject("EasyAccess.biz")
            pDataRR = Obj2.getAssignToGroup("Change", parms, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The current group is saved before the list is cleared so that it can be selected
            ' again after the reload.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                AssignToGrp = Trim(AssignedToGroup.SelectedItem.Text)
            End If


            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add("")

            ' When no group is assigned to this combination, the full list of group names is
            ' offered instead.
            If pDataRR.EOF Then
                pDataRR.Close()
                Obj2 = Nothing

                AssignedToGroup.Items.Clear()
                AssignedToGroup.Items.Add("")

                Obj2 = CreateObject("EasyAccess.biz")

                pDataRR = Obj2.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not pDataRR.EOF Then
                    pDataRR.MoveFirst()
                End If

                Do While Not pDataRR.EOF
                    AssignedToGroup.Items.Add(pDataRR.Fields("GroupName").Value)
                    pDataRR.MoveNext()
                Loop
                pDataRR.Close()
                Obj2 = Nothing
            Else
                Do While Not pDataRR.EOF
                    AssignedToGroup.Items.Add(pDataRR.Fields("GroupName").Value)
                    pDataRR.MoveNext()
                Loop
                pDataRR.Close()
                Obj2 = Nothing
                AssignedToGroup.Items.Add(" ")

                If AssignToGrp <> "" Then
                    ' If the saved group is absent, FindByValue gives Nothing, IndexOf gives -1
                    ' and the selection is cleared.
                    AssignedToGroup.SelectedIndex = AssignedToGroup.Items.IndexOf(AssignedToGroup.Items.FindByValue(AssignToGrp))
                End If
            End If

            Dim pDataSet As System.Data.DataSet
            pDataSet = New System.Data.DataSet

            Obj2 = CreateObject("BizClass.NET")
            pDataSet = Obj2.EAGet("GroupAssignments", "GroupName", "EAModule = 'Change' and AssignProduct = '" + Trim(Replace(Product.SelectedItem.Text, "'", "''")) + "' and AssignVersion = '" + Trim(Replace(Version.SelectedItem.Text, "'", "''")) + "' and AssignPlatform = '' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' When exactly one group is assigned to this product and version with a blank platform
            ' and database, that name replaces the text of the leading blank entry and is
            ' selected.
            If pDataSet.Tables(0).Rows.Count = 1 Then
                pDataR = pDataSet.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = pDataR("GroupName").ToString()
                AssignedToGroup.SelectedIndex = 0
            End If

            pDataSet.Dispose()
            Obj2 = Nothing

            ' With exactly three entries, index 2 is selected; for example, a leading blank, one
            ' group and the trailing blank.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            If Not IsNothing(AssignedToGroup.SelectedItem) Then

                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then

                    obj2 = CreateObject("EasyAccess.biz")
                    grpmembersRS = obj2.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" + Replace(AssignedToGroup.SelectedItem.Text, "'", "''") + "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' The agent in the first AssignedTo entry is kept at the top, followed by a
                    ' blank. Only members whose status is Available are returned.
                    If Trim(Me.AssignedTo.Items(0).Text) <> "" Then
                        assignedto = Me.AssignedTo.Items(0).Text
                    Else
                        assignedto = ""
                    End If
                    Me.AssignedTo.Items.Clear()

                    If assignedto <> "" Then
                        Me.AssignedTo.Items.Add(assignedto)
                    End If
                    Me.AssignedTo.Items.Add(" ")

                    ' With no available members the method returns here, so the focus is not moved
                    ' to Platform.
                    If grpmembersRS.EOF Then
                        grpmembersRS.Close()
                        obj2 = Nothing
                        Exit Sub
                    End If

                    Do While Not grpmembersRS.EOF
                        ' The kept agent is skipped so that it is not listed twice; for example,
                        ' kept agent A7 with members A1, A7 and A9 gives A7, blank, A1, A9, blank.
                        If grpmembersRS.Fields("AgentID").Value <> assignedto Then
                            Me.AssignedTo.Items.Add(grpmembersRS.Fields("AgentID").Value)
                        End If
                        grpmembersRS.MoveNext()
                    Loop
                    grpmembersRS.Close()
                    obj2 = Nothing
                    Me.AssignedTo.Items.Add(" ")
                End If
            End If

        End If
        ' Focus moves to Platform, since its list has just been rebuilt.
        SetFocus(Platform)

ErrorHandler:
    End Sub

End Class
