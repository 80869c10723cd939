Option Strict Off

Imports System.Web.HttpApplication
Imports ADODB
Imports System.Security.Principal
Imports System.Web.Mail

Partial Public Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' When the platform changes, this refills Database with the distinct database names for the
    ''' chosen product, version and platform. When group assignments are enabled, it also rebuilds
    ''' ImplementorGroup and Implementor for the new selection, then moves focus to Database.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        Dim Sql As String
        Dim Rs As ADODB.Recordset
        Dim Result As DataSet
        Dim oDB As Object
        Dim args(4) As Object
        Dim sDB As String
        Dim S As String

        ' When Tracing is anything but "False", errors propagate. Otherwise any failure jumps to
        ' PlatformError, which also skips the SetFocus call.
        If Session("Tracing") = "False" Then
            On Error GoTo PlatformError
        End If

        ' A missing LoggedIn value means the session has expired, and the redirect ends the
        ' request.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Database.Items.Clear()
        Database.Items.Add(" ")

        Rs = New ADODB.Recordset
        sDB = ""
        ' The three selected values have single quotes doubled. args(3) is empty because the
        ' database is what is being listed.
        args(0) = Replace(Product.SelectedItem.Value, "'", "''")

        args(1) = Replace(Version.SelectedItem.Value, "'", "''")
        args(2) = Replace(Platform.SelectedItem.Value, "'", "''")
        args(3) = ""

        oDB = CreateObject("EasyAccess.biz")
        Rs = oDB.getDatabaseList("Change", args, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no rows, Database keeps only its blank entry and control goes straight to the group
        ' handling.
        If Rs.EOF = True Then
            Rs.Close()
            oDB = Nothing
            GoTo PlatformGroups
        End If

        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not Rs.EOF Then Rs.MoveFirst()
        Do While Not Rs.EOF
            ' Only adjacent duplicates are skipped, because sDB holds the last name added. Rows A,
            ' A, B give items A and B, but A, B, A would list A twice. Null names are skipped and
            ' leave sDB unchanged.
            If IsDBNull(Rs.Fields("DB").Value) = False Then
                If sDB <> Rs.Fields("DB").Value Then
                    Database.Items.Add(Rs.Fields("DB").Value)
                End If
                sDB = Rs.Fields("DB").Value
            End If
            Rs.MoveNext()
        Loop
        Rs.Close()
        oDB = Nothing

PlatformGroups:
        ' The group lookup uses each list's trimmed Text, not the Value used for the database
        ' lookup above.
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) Then
                args(0) = Trim(Product.SelectedItem.Text)
            Else
                args(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) Then
                args(1) = Trim(Version.SelectedItem.Text)
            Else
                args(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) Then
                args(2) = Trim(Platform.SelectedItem.Text)
            Else
                args(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) Then
                args(3) = Trim(Database.SelectedItem.Text)
            Else
                args(3) = ""
            End If
            oDB = CreateObject("EasyAccess.biz")
            Rs = oDB.getAssignToGroup("Task", args, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' S keeps the current group so it can be restored after the list is rebuilt.
            If Not IsNothing(ImplementorGroup.SelectedItem) Then
                S = Trim(ImplementorGroup.SelectedItem.Text)
            End If

            ' Two blank placeholders come first. When the list ends up as just these plus one
            ' group, the count check below selects index 2.
            ImplementorGroup.Items.Clear()
            ImplementorGroup.Items.Add("")
            ImplementorGroup.Items.Add("")
            ' When no groups are assigned to this selection, the list starts with the previous
            ' group and then holds every group name.
            If Rs.EOF = True Then
                Rs.Close()
                oDB = Nothing

                ImplementorGroup.Items.Clear()
                ImplementorGroup.Items.Add(S)
                ImplementorGroup.Items.Add("")


                oDB = CreateObject("EasyAccess.biz")
                Rs = oDB.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then Rs.MoveFirst()
                Do While Not Rs.EOF
                    ImplementorGroup.Items.Add(Rs.Fields("GroupName").Value)
                    Rs.MoveNext()
                Loop
                Rs.Close()
                oDB = Nothing

            Else
                Do While Not Rs.EOF
                    ImplementorGroup.Items.Add(Rs.Fields("GroupName").Value)
                    Rs.MoveNext()
                Loop
                Rs.Close()
                oDB = Nothing
                If S <> "" Then
                    ' FindByValue returns Nothing when S is no longer listed. IndexOf then gives
                    ' -1 and the selection is cleared.
                    ImplementorGroup.SelectedIndex = ImplementorGroup.Items.IndexOf(ImplementorGroup.Items.FindByValue(S))
                End If
            End If

            Result = New DataSet
            oDB = CreateObject("BizClass.NET")
            ' Looks for a group assigned to this product, version and platform with no database.
            ' Exactly one match is written into the first placeholder and selected.
            Result = oDB.EAGet("GroupAssignments", "GroupName", "EAModule = 'Task' and AssignProduct = '" + Trim(Replace(Product.SelectedItem.Text, "'", "''")) + "' and AssignVersion = '" + Trim(Replace(Version.SelectedItem.Text, "'", "''")) + "' and AssignPlatform = '" + Trim(Replace(Platform.SelectedItem.Text, "'", "''")) + "' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Result.Tables(0).Rows.Count = 1 Then
                Dim oRow As DataRow
                oRow = Result.Tables(0).Rows(0)
                ImplementorGroup.Items(0).Text = oRow.Item("GroupName").ToString
                ImplementorGroup.SelectedIndex = 0
            End If
            Result.Dispose()
            oDB = Nothing

            ' Three items means the two placeholders plus exactly one group, so that group is
            ' selected. This overrides any selection made just above.
            If ImplementorGroup.Items.Count = 3 Then
                ImplementorGroup.SelectedIndex = 2
            End If

            If Not IsNothing(ImplementorGroup.SelectedItem) Then
                If Trim(ImplementorGroup.SelectedItem.Text) <> "" Then
                    oDB = CreateObject("EasyAccess.biz")
                    Rs = oDB.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" + Replace(ImplementorGroup.SelectedItem.Text, "'", "''") + "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    ' The first Implementor item, unless it is the single-space blank, is treated
                    ' as the current implementor and kept at the top of the rebuilt list. The loop
                    ' below skips that agent so it is not listed twice.
                    If CStr(Implementor.Items(0).Text) <> " " Then
                        sDB = Implementor.Items(0).Text
                    Else
                        sDB = ""
                    End If


                    Implementor.Items.Clear()
                    If sDB <> "" Then
                        Implementor.Items.Add(sDB)
                    End If
                    Implementor.Items.Add(" ")


                    ' With no available agents, Exit Sub also skips the SetFocus call.
                    If Rs.EOF Then
                        Rs.Close()
                        oDB = Nothing
                        Exit Sub
                    End If
                    Do While Not Rs.EOF
                        If Rs.Fields("AgentID").Value <> sDB Then
                            Implementor.Items.Add(Rs.Fields("AgentID").Value)
                        End If
                        Rs.MoveNext()
                    Loop
                    Rs.Close()
                    oDB = Nothing
                End If
            End If


        End If
        'Always last things to do
        SetFocus(Database)
PlatformError:
    End Sub

    ''' <summary>
    ''' Only sends the user to the login page when the session has expired. Its error label ends the
    ''' method either way.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo AssignToGroupError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

AssignToGroupError:
    End Sub


End Class
