Imports System.Data.SqlClient
Imports ADODB
Partial Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Clears this page's unsaved values through bizClass. The error label sits before the release
    ''' line, so DirtyClass is set to Nothing even when the clear call fails with trapping on.
    ''' </summary>
    Public Sub ClearDirtyData()
        Dim DirtyClass As New bizClass
        ' Errors are trapped only when Session("Tracing") is exactly "False". Any other value,
        ' including a missing one, lets the error surface.
        If Session("Tracing") = "False" Then
            On Error GoTo NoTracing
        End If
        DirtyClass.ClearChangeDirtyData()
NoTracing:
        DirtyClass = Nothing
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        ' SaveDirtyData has to run before Redirect, because the redirect ends the response and no
        ' later line runs.
        Call SaveDirtyData()
        ' Removing the key and then adding it leaves one JustLoggedIn entry, holding "True", for
        ' the search page.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("ChangeSearch.aspx")
NoTrace:
    End Sub

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo NoTracing
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim EACOM As Object
        Dim EACOMRecordset As Recordset = New Recordset
        Dim AssignedToSearchArgs(4) As Object
        Dim CurrentAssignedToGroup As String
        Dim CurrentAssignedTo As String
        Dim ProductString As String = Product.SelectedItem.Text
        Dim Version_Renamed As String = ""
        ' Version, platform and database depend on the product, so each is reset to a single blank
        ' entry before the versions are reloaded.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Trim(ProductString) <> "" Then
            EACOM = CreateObject("EasyAccess.biz")
            ' With a company selected, the query takes versions for that company plus versions
            ' with a blank or null company. Without one, it takes only the blank or null ones.
            ' "Group by Version" is added to the end of the criteria string, and quotes are
            ' doubled in every name.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                EACOMRecordset = EACOM.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' and (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company Is Null or Company = '') and (EAModule='Change' or EAModule = '' or EAModule is Null)  Group by Version", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                EACOMRecordset = EACOM.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' and (Company = '' or Company is Null) and (EAModule='Change' or EAModule = '' or EAModule is Null) Group by Version", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not EACOMRecordset.EOF Then
                EACOMRecordset.MoveFirst()
            End If
            Do While Not EACOMRecordset.EOF
                If Not IsDBNull(EACOMRecordset.Fields("Version").Value) Then
                    ' Rows come back sorted, so a version that matches the one just before it is
                    ' skipped. For example, 1.0, 1.0, 2.0 adds 1.0 and 2.0. A null row does not
                    ' update the previous value.
                    If Version_Renamed <> EACOMRecordset.Fields("Version").Value Then
                        Version.Items.Add(EACOMRecordset.Fields("Version").Value)
                    End If
                    Version_Renamed = EACOMRecordset.Fields("Version").Value
                End If
                EACOMRecordset.MoveNext()
            Loop
            EACOMRecordset.Close()
            EACOM = Nothing
        End If
        ' The group lookup uses the product and the three lists that were just reset. A missing
        ' selection is sent as an empty string.
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) Then
                AssignedToSearchArgs(0) = Trim(Product.SelectedItem.Text)
            Else
                AssignedToSearchArgs(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) Then
                AssignedToSearchArgs(1) = Trim(Version.SelectedItem.Text)
            Else
                AssignedToSearchArgs(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) Then
                AssignedToSearchArgs(2) = Trim(Platform.SelectedItem.Text)
            Else
                AssignedToSearchArgs(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) Then
                AssignedToSearchArgs(3) = Trim(Database.SelectedItem.Text)
            Else
                AssignedToSearchArgs(3) = ""
            End If
            EACOM = CreateObject("EasyAccess.biz")
            EACOMRecordset = EACOM.getAssignToGroup("Change", AssignedToSearchArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The current group is saved before the list is cleared, so it can be kept or
            ' reselected afterwards.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                CurrentAssignedToGroup = Trim(AssignedToGroup.SelectedItem.Text)
            End If
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add("")
            ' When no group matches, the list is rebuilt with the saved group first, then a blank,
            ' then every group name. The saved group sits at index 0.
            If EACOMRecordset.EOF Then
                EACOMRecordset.Close()

                EACOM = Nothing
                AssignedToGroup.Items.Clear()
                AssignedToGroup.Items.Add(CurrentAssignedToGroup)
                AssignedToGroup.Items.Add("")
                EACOM = CreateObject("EasyAccess.biz")
                EACOMRecordset = EACOM.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EACOMRecordset.EOF Then
                    EACOMRecordset.MoveFirst()
                End If
                Do While Not EACOMRecordset.EOF
                    AssignedToGroup.Items.Add(EACOMRecordset.Fields("GroupName").Value)
                    EACOMRecordset.MoveNext()
                Loop

                EACOMRecordset.Close()
                EACOM = Nothing
            Else
                Do While Not EACOMRecordset.EOF
                    AssignedToGroup.Items.Add(EACOMRecordset.Fields("GroupName").Value)
                    EACOMRecordset.MoveNext()
                Loop
                EACOMRecordset.Close()
                EACOM = Nothing

                AssignedToGroup.Items.Add(" ")
                If CurrentAssignedToGroup <> "" Then
                    ' FindByValue returns Nothing when the saved group is no longer listed.
                    ' IndexOf then gives -1, which clears the selection.
                    AssignedToGroup.SelectedIndex = AssignedToGroup.Items.IndexOf(AssignedToGroup.Items.FindByValue(CurrentAssignedToGroup))
                End If
            End If
            ' A count of two happens only when the fallback list found no group names. In that
            ' case the blank second entry is selected.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
            End If
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    EACOM = CreateObject("EasyAccess.biz")
                    ' At most 200 agents are returned, ordered by AgentID. They are the members of
                    ' the selected group whose status is 'Available'. The three tables are joined
                    ' through the criteria string.
                    EACOMRecordset = EACOM.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    ' A single-space entry counts as no assignee. That keeps the blank placeholder
                    ' from being carried over as a real agent.
                    If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                        CurrentAssignedTo = AssignedTo.SelectedItem.Text
                    Else
                        CurrentAssignedTo = ""
                    End If
                    AssignedTo.Items.Clear()
                    If CurrentAssignedTo <> "" Then
                        AssignedTo.Items.Add(CurrentAssignedTo)
                    End If
                    AssignedTo.Items.Add(" ")
                    If Not EACOMRecordset.EOF Then
                        Do While Not EACOMRecordset.EOF
                            ' The current agent is already at the top of the list, so skipping it
                            ' here keeps it from appearing twice.
                            If EACOMRecordset.Fields("AgentID").Value <> CurrentAssignedTo Then
                                AssignedTo.Items.Add(EACOMRecordset.Fields("AgentID").Value)
                            End If
                            EACOMRecordset.MoveNext()
                        Loop
                        EACOMRecordset.Close()
                        EACOM = Nothing
                        AssignedTo.Items.Add(" ")
                    Else
                        EACOMRecordset.Close()
                        EACOM = Nothing
                        ' When the group has no available agents, AssignedTo keeps only the
                        ' current agent and a blank, and Exit Sub skips the focus move below.
                        Exit Sub
                    End If

                End If
            End If
        End If
        ' Focus moves to the version list, because choosing a product is normally followed by
        ' choosing a version.
        Call SetFocus(Version)
NoTracing:
    End Sub
End Class
