Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine

Imports System.Security.Cryptography

Imports System.Web.UI.HtmlControls

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        ' When the session's Tracing flag is "False", any run-time error jumps to ErrorHandler and
        ' the sub ends silently; otherwise errors propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        
        ' A missing LoggedIn value means the session has expired, so the browser is sent back to
        ' the login page with a timeout flag and the lookups below do not run.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Categorizations As DataSet
        ' Late-bound object created with CreateObject, so EAGet and getAssignToGroup are resolved
        ' only at run time, with no compile-time check of names or arguments.
        Dim bizObject As Object

        Dim Row As DataRow
        Dim tempDatabase As String
        ' Five slots, 0 to 4; the auto-assignment block fills 0 to 3 with product, version,
        ' platform and database, in that order.
        Dim RSArray(4) As Object

        'Use db values to repopulate the combo boxes
        Database.Items.Clear()
        ' A single blank entry leads the list so that no database is picked until the user chooses
        ' one.
        Database.Items.Add(" ")

        ' The database list is filled only when product, version and platform all have a
        ' selection; otherwise it keeps just the blank entry.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then

            tempDatabase = ""

            '----------------------------------------------------'---------------------------------------
            'Get the Recordset for the Database pulldown

            bizObject = CreateObject("BizClass.NET")

            ' The session's request type picks the module filter: "Incident Request" matches
            ' Incident categorizations, and any other value matches Change ones.
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

                If Not IsNothing(CompanyDropDownList.SelectedItem) Then

                    ' Each matching row has the chosen product, version and platform, and either
                    ' belongs to the selected company or has no company. A row also matches if its
                    ' company names a group that the logged-in agent is a member of. Rows with a
                    ' blank or null EAModule match either module. Single quotes are doubled before
                    ' the values are placed in the filter text.
                    Categorizations = bizObject.EAGet(
                        "Categorizations",
                        "DB",
                        "(EAModule='Incident' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))",
                        9999,
                        "DB Asc",
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)

                Else

                    ' Same filter as above, except that with no company selected only rows with a
                    ' null or empty company, or the agent's groups, can match.
                    Categorizations = bizObject.EAGet(
                        "Categorizations",
                        "DB",
                        "(EAModule='Incident' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))",
                        9999,
                        "DB Asc",
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)

                End If

            Else

                If Not IsNothing(CompanyDropDownList.SelectedItem) Then

                    Categorizations = bizObject.EAGet(
                        "Categorizations",
                        "DB",
                        "(EAModule='Change' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))",
                        9999,
                        "DB Asc",
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)

                Else

                    Categorizations = bizObject.EAGet(
                        "Categorizations",
                        "DB",
                        "(EAModule='Change' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))",
                        9999,
                        "DB Asc",
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)

                End If

            End If

            ' Adjacent duplicates are dropped by comparing each DB value with the previous one.
            ' This relies on the "DB Asc" ordering: rows A, A, B add A then B.
            For Each Row In Categorizations.Tables(0).Rows

                ' Null DB values are skipped and leave tempDatabase unchanged, so a null between
                ' two equal values does not cause a duplicate.
                If Not IsDBNull(Row.Item("DB")) Then

                    If tempDatabase <> Row.Item("DB").ToString() Then
                        Database.Items.Add(Row.Item("DB").ToString())
                    End If

                    tempDatabase = Row.Item("DB").ToString()

                End If

            Next

            Categorizations.Dispose()
            bizObject = Nothing
            '-------------------------------------------------------------------------------------------

        End If

        'to setup Auto assignment
        If Session("GroupAssignments") = "Enabled" Then

            ' A lone space is the blank placeholder used in these lists, and it is sent to the
            ' assignment lookup as an empty string.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                RSArray(0) = Product.SelectedItem.Value
            Else
                RSArray(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                RSArray(1) = Version.SelectedItem.Value
            Else
                RSArray(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                RSArray(2) = Platform.SelectedItem.Value
            Else
                RSArray(2) = ""
            End If
            ' Database was cleared and refilled above, so this reads the rebuilt list rather than
            ' any earlier choice.
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                RSArray(3) = Database.SelectedItem.Value
            Else
                RSArray(3) = ""
            End If

            bizObject = CreateObject("BizClass.NET")

            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                Categorizations = bizObject.getAssignToGroup("Incident", RSArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                Categorizations = bizObject.getAssignToGroup("Change", RSArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' When no assignment group applies, both assignment lists are emptied and the sub
            ' returns early, which skips agent auto-selection and SetFocus.
            If Categorizations.Tables(0).Rows.Count < 1 Then
                'below will reset the AssignedToGroup and AssignedTo dropdown
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                Categorizations.Dispose()
                bizObject = Nothing
                Exit Sub
            Else
                'below will reset the AssignedToGroup and AssignedTo dropdown
                AssignedToGroup.Items.Clear()
                ' Two blank entries come before the group names, so real groups start at index 2.
                ' The first blank may later take a default group name.
                AssignedToGroup.Items.Add(" ")
                AssignedToGroup.Items.Add(" ")
            End If

            For Each Row In Categorizations.Tables(0).Rows
                AssignedToGroup.Items.Add(Row.Item("GroupName").ToString())
            Next

            Categorizations.Dispose()
            bizObject = Nothing

            bizObject = CreateObject("BizClass.NET")
            ' This looks for group-assignment rules for the same module, product, version and
            ' platform that have an empty database.
            Categorizations = bizObject.EAGet(
                "GroupAssignments",
                "GroupName",
                "EAModule = '" & If(Session("RecordLockPreDefinedServiceRequestType") = "Incident Request", "Incident", "Change") & "' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "' and AssignDatabase = ''",
                200,
                "GroupName",
                Session("LoginType"),
                Session("LoginID"),
                Session.SessionID)
            ' Only one such rule counts as a default. Its group name replaces the text of the
            ' first blank entry, while the second blank stays as the empty choice.
            If Categorizations.Tables(0).Rows.Count = 1 Then

                Row = Categorizations.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = Row.Item("GroupName").ToString()

            End If

            Categorizations.Dispose()
            bizObject = Nothing

            ' Three items means two placeholders plus exactly one group, so that lone group at
            ' index 2 is selected.
            If AssignedToGroup.Items.Count = 3 Then
                'select the 1st and only item in the list
                AssignedToGroup.SelectedIndex = 2
            End If

            ' Agents are listed only for a non-blank group selection, and only agents whose status
            ' is 'Available' are returned.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then

                    bizObject = CreateObject("BizClass.NET")
                    Categorizations = bizObject.EAGet(
                        "GroupMembers, Groups, Agents",
                        "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name",
                        "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ",
                        200,
                        "GroupMembers.AgentID",
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)

                    ' The agent already chosen is kept at the top of the rebuilt list.
                    ' tempDatabase is reused here to hold that agent's ID.
                    If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                        tempDatabase = AssignedTo.SelectedItem.Text
                    Else
                        tempDatabase = ""
                    End If

                    AssignedTo.Items.Clear()
                    ' The list becomes the kept agent (if any), then a blank entry, then the
                    ' remaining available agents. For example, with agent A kept and agents A and
                    ' B available, the list is A, blank, B.
                    If tempDatabase <> "" Then
                        AssignedTo.Items.Add(tempDatabase)
                    End If
                    AssignedTo.Items.Add(" ")

                    ' With no available agents, the list keeps only the kept agent and the blank,
                    ' and the sub returns before auto-selection and SetFocus.
                    If Categorizations.Tables(0).Rows.Count < 1 Then
                        Categorizations.Dispose()
                        bizObject = Nothing
                        Exit Sub
                    End If

                    For Each Row In Categorizations.Tables(0).Rows

                        ' Skipping the kept agent stops it from appearing twice.
                        If Row.Item("AgentID").ToString() <> tempDatabase Then
                            AssignedTo.Items.Add(Row.Item("AgentID").ToString())
                        End If

                    Next
                    Categorizations.Dispose()
                    bizObject = Nothing
                End If
            End If

            'Auto Select - if this is active and there is only 1 then select it
            If Session("AgentAssignments") = "Enabled" Then
                ' Two items with a leading blank can only mean that no agent was kept and exactly
                ' one agent is available, so that agent is selected.
                If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                    AssignedTo.SelectedIndex = 1
                End If
            End If

        End If

        ' Focus moves to the database list only on a path that reaches the end; the early exits
        ' above leave focus where it was.
        SetFocus(Database)
        ' The explicit exit stops normal flow from running into the error label.
        Exit Sub
' The handler is empty: after an error the sub simply ends, and the lists stay in whatever partly
' rebuilt state they had reached.
ErrorHandler:

    End Sub

End Class
