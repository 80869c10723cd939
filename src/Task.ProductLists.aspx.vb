Option Strict Off
Option Explicit On
Imports System.Web
Imports System.Web.UI.WebControls

Imports System.Data

Partial Public Class Task
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' When the product changes, this clears Version, Platform and Database down to one blank entry
    ''' and fills Version with the product's distinct versions. When group assignments are enabled,
    ''' it rebuilds ImplementorGroup and, if exactly one group fits, loads that group's available
    ''' agents into Implementor.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ProductChangeErr
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objSearch As Object
        Dim rsResults As New ADODB.Recordset()
        Dim searchArgs(4) As Object
        Dim groupString As String
        Dim selectString As String = ""
        Dim productText As String

        ' Read before the lists are cleared. Only a single-space entry counts as no product.
        productText = Me.Product.SelectedItem.Text

        ' Platform and Database depend on the version, so they are reset here and filled later by
        ' the version and platform change handlers.
        Me.Version.Items.Clear()
        Me.Version.Items.Add(" ")
        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If productText <> " " Then

            objSearch = CreateObject("EasyAccess.biz")
            rsResults = objSearch.getVersionList("Change", Replace(productText, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsResults.EOF = False Then rsResults.MoveFirst()
            Do While Not rsResults.EOF
                ' Only consecutive duplicates are dropped, because selectString holds the last
                ' version added. Rows 1.0, 1.0, 2.0 give 1.0 and 2.0.
                If Not IsDBNull(rsResults.Fields("Version").Value) Then ' exclude DBNull values
                    If selectString <> rsResults.Fields("Version").Value Then
                        Me.Version.Items.Add(rsResults.Fields("Version").Value)
                    End If

                    selectString = rsResults.Fields("Version").Value
                End If

                rsResults.MoveNext()
            Loop

            rsResults.Close()
            objSearch = Nothing
        End If


        ' If Group Assignment is enabled, populate the Implementor Group DropDown with valid Groups for this Product

        If Session("GroupAssignments") = "Enabled" Then

            ' A single-space selection is sent as an empty string.
            If Not IsNothing(Me.Product.SelectedItem) AndAlso Me.Product.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Product.SelectedItem.Value, 0)
            Else
                searchArgs.SetValue("", 0)
            End If

            ' Version, Platform and Database were just reset to one blank item, so these three
            ' slots go as empty strings.
            If Not IsNothing(Me.Version.SelectedItem) AndAlso Me.Version.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Version.SelectedItem.Value, 1)
            Else
                searchArgs.SetValue("", 1)
            End If

            If Not IsNothing(Me.Platform.SelectedItem) AndAlso Me.Platform.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Platform.SelectedItem.Value, 2)
            Else
                searchArgs.SetValue("", 2)
            End If

            If Not IsNothing(Me.Database.SelectedItem) AndAlso Me.Database.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Database.SelectedItem.Value, 3)
            Else
                searchArgs.SetValue("", 3)
            End If

            objSearch = CreateObject("EasyAccess.biz")
            rsResults = objSearch.getAssignToGroup("Task", searchArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Here only one blank placeholder precedes the groups, so a count of 2 means exactly
            ' one group.
            Me.ImplementorGroup.Items.Clear()
            Me.ImplementorGroup.Items.Add(" ")

            Do While Not rsResults.EOF
                Me.ImplementorGroup.Items.Add(rsResults.Fields("GroupName").Value)
                rsResults.MoveNext()
            Loop

            rsResults.Close()
            objSearch = Nothing

            If Me.ImplementorGroup.Items.Count = 2 Then
                ' only 1 group, so select it and load Implementors
                Me.ImplementorGroup.SelectedIndex = 1
                ' The member query joins GroupMembers, Groups and Agents and keeps only agents
                ' whose status is Available, up to 200 rows ordered by agent ID.
                objSearch = CreateObject("EasyAccess.biz")
                rsResults = objSearch.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(Me.ImplementorGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The first Implementor item, when not blank, is kept as the current implementor
                ' at the top of the new list. The loop below skips that agent ID so it is not
                ' added twice.
                If Trim(Me.Implementor.Items.Item(0).Text) <> "" Then
                    groupString = Me.Implementor.Items(0).Text
                Else
                    groupString = ""
                End If

                Me.Implementor.Items.Clear()
                If groupString <> "" Then Me.Implementor.Items.Add(groupString)
                Me.Implementor.Items.Add(" ")

                ' When the group has no available agents, Exit Sub returns before focus moves to
                ' Version.
                If rsResults.EOF Then
                    rsResults.Close()
                    objSearch = Nothing
                    Exit Sub
                End If

                Do While Not rsResults.EOF
                    If rsResults.Fields("AgentID").Value <> groupString Then
                        Me.Implementor.Items.Add(rsResults.Fields("AgentID").Value)
                    End If

                    rsResults.MoveNext()
                Loop

                rsResults.Close()
                objSearch = Nothing
            End If

        End If

        ' Reached only when no earlier Exit Sub or trapped error came first.
        SetFocus(Version)

        ' Keeps normal runs from falling into the error label.
        Exit Sub

ProductChangeErr:
    End Sub

    ''' <summary>
    ''' When the version changes, this clears Platform and Database and fills Platform with the
    ''' distinct platforms for the product and version. With group assignments enabled, it then
    ''' rebuilds the groups and implementors in the same way as the platform handler.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo VersionChangeErr
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objSearch As Object
        Dim rsResults As ADODB.Recordset
        Dim searchArgs(4) As Object
        rsResults = New ADODB.Recordset

        Dim selectString, groupString As String
        selectString = ""

        ' A blank product or version leaves its slot as Nothing, not an empty string. Slots 2 and
        ' 3 are set to a single space.
        If Me.Product.SelectedItem.Value <> " " Then
            searchArgs.SetValue(Replace(Me.Product.SelectedItem.Value, "'", "''"), 0)
        End If

        If Version.SelectedItem.Value <> " " Then
            searchArgs.SetValue(Replace(Me.Version.SelectedItem.Value, "'", "''"), 1)
        End If

        searchArgs.SetValue(" ", 2)
        searchArgs.SetValue(" ", 3)

        objSearch = CreateObject("EasyAccess.biz")
        rsResults = objSearch.getPlatformList("Change", searchArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no platforms, the lists are reset and control jumps to the group handling, skipping
        ' the fill loop.
        If rsResults.EOF Then
            Me.Platform.Items.Clear()
            Me.Platform.Items.Add(" ")
            Me.Database.Items.Clear()
            Me.Database.Items.Add(" ")
            rsResults.Close()
            objSearch = Nothing
            GoTo VersionGroups
        End If

        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If rsResults.EOF = False Then rsResults.MoveFirst()
        ' The same adjacent-duplicate rule as the version list applies: selectString holds the
        ' last platform added.
        Do While Not rsResults.EOF
            If Not IsDBNull(rsResults.Fields("Platform").Value) Then ' exclude DBNull values
                If selectString <> rsResults.Fields("Platform").Value Then
                    Me.Platform.Items.Add(rsResults.Fields("Platform").Value)
                End If

                selectString = rsResults.Fields("Platform").Value
            End If

            rsResults.MoveNext()
        Loop

        rsResults.Close()
        objSearch = Nothing

        ' If Group Assignment is enabled, populate the Implementor Group DropDown with valid Groups for this Product/Version

VersionGroups:
        If Session("GroupAssignments") = "Enabled" Then

            If Not IsNothing(Me.Product.SelectedItem) AndAlso Me.Product.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Product.SelectedItem.Value, 0)
            Else
                searchArgs.SetValue("", 0)
            End If

            If Not IsNothing(Me.Version.SelectedItem) AndAlso Me.Version.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Version.SelectedItem.Value, 1)
            Else
                searchArgs.SetValue("", 1)
            End If

            If Not IsNothing(Me.Platform.SelectedItem) AndAlso Me.Platform.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Platform.SelectedItem.Value, 2)
            Else
                searchArgs.SetValue("", 2)
            End If

            If Not IsNothing(Me.Database.SelectedItem) AndAlso Me.Database.SelectedItem.Value <> " " Then
                searchArgs.SetValue(Me.Database.SelectedItem.Value, 3)
            Else
                searchArgs.SetValue("", 3)
            End If

            objSearch = CreateObject("EasyAccess.biz")

            rsResults = objSearch.getAssignToGroup("Task", searchArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Unlike the platform handler, finding no groups empties both ImplementorGroup and
            ' Implementor completely, with no blank entry, and returns without setting focus.
            If rsResults.EOF Then
                Me.ImplementorGroup.Items.Clear()
                Me.Implementor.Items.Clear()
                rsResults.Close()
                objSearch = Nothing
                Exit Sub
            End If

            ' Two blank placeholders lead the list. The first may be replaced below by the
            ' directly assigned group.
            Me.ImplementorGroup.Items.Clear()
            Me.ImplementorGroup.Items.Add(" ")
            Me.ImplementorGroup.Items.Add(" ")

            Do While Not rsResults.EOF
                Me.ImplementorGroup.Items.Add(rsResults.Fields("GroupName").Value)
                rsResults.MoveNext()
            Loop

            rsResults.Close()
            objSearch = Nothing


            ' Look up Group Assignments
            Dim myDataSet As New DataSet
            Dim myDataRow As DataRow
            objSearch = CreateObject("BizClass.NET")
            ' Matches an assignment for this product and version with empty platform and database.
            ' One match is written into the first placeholder and selected.
            myDataSet = objSearch.EAGet("GroupAssignments", "GroupName", "EAModule = 'Task' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If myDataSet.Tables(0).Rows.Count = 1 Then
                myDataRow = myDataSet.Tables(0).Rows(0)
                ImplementorGroup.Items(0).Text = myDataRow.Item("GroupName").ToString
                ImplementorGroup.SelectedIndex = 0
            End If
            myDataSet.Dispose()
            objSearch = Nothing


            ' Three items are the two placeholders plus one group. Selecting index 2 overrides the
            ' assignment match chosen above.
            If Me.ImplementorGroup.Items.Count = 3 Then
                ' only 1 group, so select it and load Implementors
                Me.ImplementorGroup.SelectedIndex = 2
            End If

            If Not IsNothing(Me.ImplementorGroup.SelectedItem) Then

                If Trim(Me.ImplementorGroup.SelectedItem.Text) <> "" Then

                    objSearch = CreateObject("EasyAccess.biz")
                    rsResults = objSearch.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(Me.ImplementorGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' As in the product handler, the first Implementor item is kept unless it is
                    ' the single-space blank, and that agent is skipped in the loop.
                    If Me.Implementor.Items(0).Text <> " " Then
                        groupString = Me.Implementor.Items(0).Text
                    Else
                        groupString = ""
                    End If

                    Me.Implementor.Items.Clear()
                    If groupString <> "" Then
                        Me.Implementor.Items.Add(groupString)
                    End If
                    Me.Implementor.Items.Add(" ")

                    If rsResults.EOF Then
                        rsResults.Close()
                        objSearch = Nothing
                        Exit Sub
                    End If

                    Do While Not rsResults.EOF
                        If rsResults.Fields("AgentID").Value <> groupString Then
                            Me.Implementor.Items.Add(rsResults.Fields("AgentID").Value)
                        End If

                        rsResults.MoveNext()
                    Loop

                    rsResults.Close()
                    objSearch = Nothing

                End If

            End If

        End If

        ' Reached only when no Exit Sub or trapped error came first.
        SetFocus(Platform)

VersionChangeErr:
    End Sub

End Class
