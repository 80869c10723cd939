Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Net.Mail
Imports ADODB
Partial Public Class Requisition
    Inherits System.Web.UI.Page

    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        ' The error trap is set only when tracing is "False". A trapped error stores its
        ' description in Session("Error") and redirects to CheckError.aspx, so this handler does
        ' not end silently.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' Value carries the assignment keys to the group lookup: slots 0 to 3 hold product,
        ' version, platform and database. Slot 4 stays Nothing.
        Dim objBizClass As Object, objRecordset As System.Data.DataSet, objRow As System.Data.DataRow, Value(4) As Object
        Dim oldValue2 As String

        ' The Database list is reloaded only when product, version and platform all have a
        ' selection. Otherwise it keeps its previous items.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim TempDB1 As String = ""

            objBizClass = CreateObject("BizClass.NET")

            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' A row qualifies when its module is Requisition, blank or null and it matches the
                ' chosen product, version and platform. Its company must also be the selected one,
                ' blank or null, or a group name the logged-in agent belongs to. Quotes are
                ' doubled inside literals, so O'Brien is sent as O''Brien.
                objRecordset = objBizClass.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company selected, only blank or null companies and the agent's own group
                ' names are allowed.
                objRecordset = objBizClass.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' The list is rebuilt with a blank entry at index 0, which the argument checks below
            ' read as "no choice".
            Database.Items.Clear()
            Database.Items.Add(" ")
            For Each objRow In objRecordset.Tables(0).Rows
                If Not IsDBNull(objRow("DB")) Then
                    ' Rows arrive sorted by "DB Asc", so duplicates are adjacent and only a repeat
                    ' of the previous value is skipped. For example, rows A, A, B give blank, A,
                    ' B.
                    If TempDB1 <> objRow("DB").ToString Then
                        Database.Items.Add(objRow("DB").ToString)
                    End If
                    TempDB1 = objRow("DB").ToString
                End If
            Next
            objRecordset.Dispose()
            objBizClass = Nothing
        End If

        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then Value(0) = Product.SelectedItem.Value Else Value(0) = ""
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then Value(1) = Version.SelectedItem.Value Else Value(1) = ""
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then Value(2) = Platform.SelectedItem.Value Else Value(2) = ""
            ' Database was just refilled, so unless an item was chosen elsewhere its selection is
            ' the blank entry and this passes "".
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then Value(3) = Database.SelectedItem.Value Else Value(3) = ""

            objBizClass = CreateObject("BizClass.NET")
            objRecordset = objBizClass.getAssignToGroup("Requisition", Value, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no matching group, both assignment lists are left completely empty, without a
            ' blank item. The method returns before agent auto-selection and the focus move.
            If objRecordset.Tables(0).Rows.Count < 1 Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                objRecordset.Dispose()
                objBizClass = Nothing
                Exit Sub
            End If

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            For Each objRow In objRecordset.Tables(0).Rows
                AssignedToGroup.Items.Add(objRow("GroupName").ToString)
            Next
            objRecordset.Dispose()
            objBizClass = Nothing

            ' Two items means the blank plus exactly one group. That group is selected and its
            ' available members are loaded, ordered by agent ID.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                objBizClass = CreateObject("BizClass.NET")
                objRecordset = objBizClass.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The agent already chosen is kept at the top of the rebuilt list. It is skipped
                ' in the loop below so it isn't listed twice.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso Not AssignedTo.SelectedItem.Text = " " Then
                    oldValue2 = AssignedTo.SelectedItem.Text
                Else
                    oldValue2 = ""
                End If
                AssignedTo.Items.Clear()
                If Not oldValue2 = "" Then AssignedTo.Items.Add(oldValue2)
                AssignedTo.Items.Add(" ")
                ' With no available agents, the method returns before the focus move. AssignedTo
                ' then holds only the retained agent, if any, and the blank.
                If (objRecordset.Tables(0).Rows.Count) < 1 Then
                    objRecordset.Dispose()
                    objBizClass = Nothing
                    Exit Sub
                End If
                For Each objRow In objRecordset.Tables(0).Rows
                    If Not objRow("AgentID").ToString = oldValue2 Then
                        AssignedTo.Items.Add(objRow("AgentID").ToString)
                    End If
                Next
                objRecordset.Dispose()
                objBizClass = Nothing
            End If

            ' The check on item 0 means no agent was retained. Two items are then the blank and
            ' one agent, so index 1 picks that agent.
            If Session("AgentAssignments") = "Enabled" AndAlso AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to the Database list, the next one in the product, version, platform chain.
        SetFocus(Database)
        Exit Sub

ErrorHandler: Session("Error") = Err.Description : Response.Redirect("CheckError.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds AssignedTo from the available members of the chosen group, read through an ADO
    ''' Recordset rather than a DataSet.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim objRecordset As New Recordset, oldValue As String

        Dim objBizClass As Object
        objBizClass = CreateObject("EasyAccess.biz")
        objRecordset = objBizClass.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' If no agent is chosen, oldValue stays Nothing. VB compares Nothing as equal to "", so
        ' nothing is retained.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso Not AssignedTo.SelectedItem.Text = " " Then
            oldValue = AssignedTo.SelectedItem.Text
        End If

        AssignedTo.Items.Clear()
        If oldValue <> "" Then AssignedTo.Items.Add(oldValue)
        AssignedTo.Items.Add(" ")

        ' EOF straight after the fetch means no rows. The list is then left with the retained
        ' agent, if any, and the blank.
        If objRecordset.EOF Then
            objRecordset.Close()
            objBizClass = Nothing
            Exit Sub
        End If

        Do While Not objRecordset.EOF
            ' The retained agent is skipped here because it already sits at the top of the list.
            If objRecordset.Fields("AgentID").Value <> oldValue Then
                AssignedTo.Items.Add(objRecordset.Fields("AgentID").Value)
            End If
            objRecordset.MoveNext()
        Loop

        objRecordset.Close()
        objBizClass = Nothing

        Exit Sub
' A trapped error stores its description and redirects to the shared error page.
ErrorHandler: Session("Error") = Err.Description : Response.Redirect("CheckError.aspx")
    End Sub

End Class
