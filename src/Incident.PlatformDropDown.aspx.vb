' Two postback handlers on the incident page make the categorization and assignment drop-downs
' depend on one another, and each one reads its data through the late-bound BizClass.NET object. A
' platform change rebuilds the Database list from Categorizations rows that match the chosen
' product, version and platform. When group assignments are enabled, it also rebuilds
' AssignedToGroup and, if there is a single group, picks that group and fills AssignedTo with its
' available agents. A change of assigned group rebuilds AssignedTo from that group's members and
' Manager from the group's managers. Both handlers read the same Session keys and keep any agent
' that was already chosen at the top of AssignedTo.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.Mail
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class Incident
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        ' Errors are trapped only when Session("Tracing") is "False". The handler label below is
        ' empty, so a trapped error ends the sub without notice. With any other Tracing value, the
        ' exception propagates.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The login check runs before any lookup so that an expired session never reaches the
        ' business object.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        
        Dim Results As DataSet
        Dim dr As DataRow
        
        'array of arguments to pass to component
        Dim Arguments(4) As Object

        ' Database is reset to a single blank entry even when the lookup below is skipped, so a
        ' stale list never survives a platform change.
        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim oldDB As String = ""
        
            'Call business object
            Dim objBiz As Object = CreateObject("BizClass.NET")

            ' With a company chosen, a row matches when it names that company, has no company, or
            ' names a group the logged-in agent belongs to. Without a company, only the last two
            ' kinds match. Each single quote is doubled so the text stays inside its SQL literal.
            ' At most 9999 rows are returned, sorted by DB.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                'Get Database for Incident Categorizations
                Results = objBiz.EAGet("Categorizations", "DB", "(EAModule='Incident' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                'Get Database for Incident Categorizations
                Results = objBiz.EAGet("Categorizations", "DB", "(EAModule='Incident' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' Only consecutive duplicates are dropped, so this relies on the DB Asc sort. For
            ' example, rows A, A, null, B produce the items " ", A, B. A null row is skipped and
            ' leaves oldDB unchanged.
            For Each dr In Results.Tables(0).Rows
                If Not IsDBNull(dr("DB")) Then
                    If oldDB <> dr("DB").ToString Then
                        Database.Items.Add(dr("DB").ToString)
                    End If
                    oldDB = dr("DB").ToString
                End If
            Next
            Results.Dispose()
            objBiz = Nothing
        End If

        ' Arguments has five slots, but only slots 0 to 3 are filled here, so slot 4 stays
        ' Nothing. A blank " " selection is sent as an empty string.
        If Session("GroupAssignments") = "Enabled" Then
            'Assign arguments to array
            If Not IsNothing(Product.SelectedItem) AndAlso Not Product.SelectedItem.Value = " " Then
                Arguments(0) = Product.SelectedItem.Value
            Else
                Arguments(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Not Version.SelectedItem.Value = " " Then
                Arguments(1) = Version.SelectedItem.Value
            Else
                Arguments(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Not Platform.SelectedItem.Value = " " Then
                Arguments(2) = Platform.SelectedItem.Value
            Else
                Arguments(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Not Database.SelectedItem.Value = " " Then
                Arguments(3) = Database.SelectedItem.Value
            Else
                Arguments(3) = ""
            End If

            'Call business object
            Dim objBiz As Object = CreateObject("BizClass.NET")
            'Pass the array of arguments to the component
            Results = CType(objBiz.getAssignToGroup("Incident", Arguments, Session("LoginType"), Session("LoginID"), Session.SessionID), DataSet)

            '******Assigned Groups Information******
            If Results.Tables(0).Rows.Count < 1 Then
                ' When no group matches, both assignment lists are emptied and the sub exits
                ' before SetFocus.
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                Results.Dispose()
                objBiz = Nothing
                Exit Sub
            End If
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            For Each dr In Results.Tables(0).Rows
                AssignedToGroup.Items.Add(dr("GroupName").ToString)
            Next
            Results.Dispose()
            objBiz = Nothing

            ' A count of two means the blank entry plus one group. That group is selected and its
            ' agents are loaded as if the user had picked it. Only agents whose status is
            ' Available are listed here.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                objBiz = CreateObject("BizClass.NET")
                Results = objBiz.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                Dim lngOldAssignedTo As String
                ' The agent chosen earlier is kept as the first item, followed by the blank. Rows
                ' with the same AgentID are skipped below so that the agent does not appear twice.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then lngOldAssignedTo = AssignedTo.SelectedItem.Text Else lngOldAssignedTo = ""
                AssignedTo.Items.Clear()
                If lngOldAssignedTo <> "" Then AssignedTo.Items.Add(lngOldAssignedTo)
                AssignedTo.Items.Add(" ")
                ' With no available agents, the list holds just the old agent and the blank, and
                ' the sub exits before SetFocus.
                If Results.Tables(0).Rows.Count < 1 Then
                    Results.Dispose()
                    objBiz = Nothing
                    Exit Sub
                End If

                For Each dr In Results.Tables(0).Rows
                    If dr("AgentID").ToString <> lngOldAssignedTo Then
                        AssignedTo.Items.Add(dr("AgentID").ToString)
                    End If
                Next
                Results.Dispose()
                objBiz = Nothing
            End If


            If Session("AgentAssignments") = "Enabled" Then
                ' An agent is picked automatically only when there was no earlier agent and
                ' exactly one agent is listed. For example, the list " ", "a1" selects a1. A list
                ' that starts with an earlier agent has " " at index 1, so nothing is picked.
                If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(1).Text <> " " Then
                    AssignedTo.SelectedIndex = 1
                End If
            End If

        End If
        SetFocus(Database)
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Rebuilds AssignedTo from every member of the chosen group, with no status filter, and
    ''' rebuilds Manager from that group's Manager column.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Results As DataSet
        Dim dr As DataRow

        Dim objBiz As Object = CreateObject("BizClass.NET")
        Results = objBiz.EAGet("GroupMembers, Groups", "GroupMembers.AgentID", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And GroupMembers.GroupID = Groups.GroupID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim lngOldAssignedTo As String
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then lngOldAssignedTo = AssignedTo.SelectedItem.Text Else lngOldAssignedTo = ""
        Else
            lngOldAssignedTo = ""
        End If
        AssignedTo.Items.Clear()
        ' Unlike the platform handler, the old value is added even when it is empty, and it is
        ' followed by an empty string. With no earlier agent, the list therefore starts with two
        ' empty items.
        AssignedTo.Items.Add(lngOldAssignedTo)
        AssignedTo.Items.Add("")

        If Results.Tables(0).Rows.Count > 0 Then
            For Each dr In Results.Tables(0).Rows
                If dr("AgentID").ToString <> lngOldAssignedTo Then
                    AssignedTo.Items.Add(dr("AgentID").ToString)
                End If
            Next
        End If

        Results.Dispose()
        objBiz = Nothing

        objBiz = CreateObject("BizClass.NET")
        ' Manager values come from the Groups row or rows that match the group name, sorted by
        ' Manager.
        Results = objBiz.EAGet("Groups", "Manager", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "'", 200, "Manager", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Manager.Items.Clear()
        If Results.Tables(0).Rows.Count > 0 Then
            For Each dr In Results.Tables(0).Rows
                Manager.Items.Add(New WebControls.ListItem(dr("Manager").ToString, dr("Manager").ToString))
            Next
        End If
        ' The empty entry is appended after the managers, so it comes last in the list rather than
        ' first.
        Manager.Items.Add("")
        Results.Dispose()
        objBiz = Nothing

        ' Focus moves to AssignedTo only on the normal path. A trapped error jumps past this line.
        SetFocus(AssignedTo)
        Exit Sub
ErrorHandler:
    End Sub

End Class
