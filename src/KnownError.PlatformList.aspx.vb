Option Strict Off
Option Explicit On

Imports System.Web
Imports FreeTextBoxControls
Imports Crystal = CrystalDecisions.CrystalReports.Engine
Imports ADODB
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class KnownError
    Inherits System.Web.UI.Page

    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            ' Errors are trapped only when tracing is off; with tracing on they propagate so the
            ' fault is visible.
            On Error GoTo ErrorHandler
        End If
        'Redirect to the Login page if it timed out and they attempt to submit the form.
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request, so nothing below runs for a timed-out session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As ADODB.Recordset
        Dim bizObject As Object
        Dim Args(4) As Object

        RS = New ADODB.Recordset

        'Load the Database dropdown.
        Database.Items.Clear()
        ' The blank first entry leaves no database chosen until the user picks one.
        Database.Items.Add(" ")

        'Only enter if they selected a Product.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then

            Dim TempDB As String = ""
            bizObject = CreateObject("EasyAccess.biz")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Matches Incident rows (or rows with no module) for this product, version and
                ' platform whose company is the chosen one, blank, or a group the login belongs
                ' to. Quotes are doubled so names with apostrophes stay inside the SQL literal.
                RS = bizObject.EAGet("Categorizations", "DB", _
                 ("(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))") _
                 , 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' Without a company only company-blank rows or the login's group rows match.
                RS = bizObject.EAGet("Categorizations", "DB", _
                   ("(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))") _
                   , 9999, "DB Asc")

            End If

            'Copy the Categorizations to the Categorization dropdowns.
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            ' Duplicates are dropped only when adjacent, which relies on the "DB Asc" order: A, A,
            ' B adds A, B. Null DB values are skipped without resetting TempDB.
            Do While RS.EOF = False
                If IsDBNull(RS("DB").Value) = False Then
                    If TempDB <> RS("DB").Value Then
                        Database.Items.Add(RS("DB").Value)
                    End If
                    TempDB = RS("DB").Value
                End If
                RS.MoveNext()
            Loop
            'Close the recordset.
            RS.Close()
            bizObject = Nothing
        End If
        'Load the AssignedToGroup dropdown.
        If Session("GroupAssignments") = "Enabled" Then

            ' The " " placeholder is sent as an empty string; slots 0-3 are product, version,
            ' platform, database.
            If Not IsNothing(Product.SelectedItem) AndAlso Not Product.SelectedItem.Value = " " Then
                Args(0) = Product.SelectedItem.Value
            Else
                Args(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Not Version.SelectedItem.Value = " " Then
                Args(1) = Version.SelectedItem.Value
            Else
                Args(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Not Platform.SelectedItem.Value = " " Then
                Args(2) = Platform.SelectedItem.Value
            Else
                Args(2) = ""
            End If
            ' Database was just rebuilt with the blank first, so this normally sends an empty
            ' string.
            If Not IsNothing(Database.SelectedItem) AndAlso Not Database.SelectedItem.Value = " " Then
                Args(3) = Database.SelectedItem.Value
            Else
                Args(3) = ""
            End If

            bizObject = CreateObject("EasyAccess.biz")

            RS = bizObject.getAssignToGroup("KnownError", Args, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no groups both lists are emptied and the handler exits before setting focus.
            If RS.EOF = True Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                'Close the recordset.
                RS.Close()
                bizObject = Nothing
                Exit Sub
            End If
            AssignedToGroup.Items.Clear()
            ' Two placeholders: entry 0 may be renamed to the default group below, and entry 1
            ' stays blank.
            AssignedToGroup.Items.Add(" ")
            AssignedToGroup.Items.Add(" ")
            'Create a loop to zip through the recordset adding items to the drop-down 

            ' Loop while not at the end of the recordset
            Do While RS.EOF = False
                ' Add the item to the drop-down list
                AssignedToGroup.Items.Add(RS("GroupName").Value)
                ' Go on to the next record
                RS.MoveNext()
            Loop

            'Close the recordset.
            RS.Close()
            bizObject = Nothing

            Dim DataSet1 As New System.Data.DataSet
            Dim row1 As System.Data.DataRow

            ' This component returns a DataSet, not a Recordset.
            bizObject = CreateObject("BizClass.NET")

            DataSet1 = bizObject.EAGet("GroupAssignments", "GroupName", ("EAModule = 'KnownError' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "' and AssignDatabase = ''"), 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Only a single matching row names the default; zero or several leave entry 0 blank.
            If DataSet1.Tables(0).Rows.Count = 1 Then
                row1 = DataSet1.Tables(0).Rows(0)
                AssignedToGroup.Items.Item(0).Text = row1("GroupName").ToString()
            End If

            DataSet1.Dispose()
            bizObject = Nothing

            ' Three entries means the two placeholders plus exactly one group, so that group is
            ' selected.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            'Load the AssignedTo dropdown.
            If IsNothing(AssignedToGroup.SelectedItem) = False AndAlso Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                bizObject = CreateObject("EasyAccess.biz")

                RS = bizObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Dim TempAgent As String
                'To prevent the drop-down list from being reloaded every page it is fact checked.
                'If it is checked reassign it back to itself. If not assign it back to blank.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    TempAgent = AssignedTo.SelectedItem.Text
                Else
                    TempAgent = ""
                End If
                AssignedTo.Items.Clear()
                If TempAgent <> "" Then
                    AssignedTo.Items.Add(TempAgent)
                End If

                AssignedTo.Items.Add(" ")

                ' With no available agents the list holds only the kept agent and the blank, and
                ' focus is not set.
                If RS.EOF = True Then
                    'Close the recordset.
                    RS.Close()

                    bizObject = Nothing
                    Exit Sub
                End If

                Do While RS.EOF = False
                    ' The kept agent is skipped so it appears only once.
                    If RS.Fields("AgentID").Value <> TempAgent Then
                        AssignedTo.Items.Add(RS.Fields("AgentID").Value)
                    End If
                    RS.MoveNext()
                Loop
                'Close the recordset.
                RS.Close()

                bizObject = Nothing

            End If

            If Session("AgentAssignments") = "Enabled" Then
                ' Example: blank plus one agent gives two entries, and index 1 selects that agent.
                If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then ' If there is only one agent to assign, and Use Assign Agents is on, then make it the default.
                    AssignedTo.SelectedIndex = 1
                End If
            End If

        End If
        SetFocus(Database)
' The normal path also falls through here; after a trapped error the lists stay partly loaded.
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'Redirect to the Login page if it timed out and they attempt to submit the form.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As ADODB.Recordset
        Dim bizObject As Object
        Dim TempAgent As String

        RS = New ADODB.Recordset
        bizObject = CreateObject("EasyAccess.biz")
        ' Only agents marked Available in the chosen group, ordered by AgentID and capped at 200
        ' rows.
        RS = bizObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        'To prevent the drop-down list from being reloaded every page it is fact checked.
        'If it is checked reassign it back to itself. If not assign it back to blank.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
            TempAgent = AssignedTo.SelectedItem.Text
        Else
            TempAgent = ""
        End If
        AssignedTo.Items.Clear()
        ' Here the kept agent goes first, so it stays selected, and the blank follows.
        If TempAgent <> "" Then
            AssignedTo.Items.Add(TempAgent)
        End If
        AssignedTo.Items.Add(" ")

        ' No available agents: only the blank and the kept agent remain, and focus is not moved.
        If RS.EOF = True Then
            'Close the recordset.
            RS.Close()
            bizObject = Nothing
            Exit Sub
        End If

        Do While RS.EOF = False
            If RS.Fields("AgentID").Value <> TempAgent Then
                AssignedTo.Items.Add(RS.Fields("AgentID").Value)
            End If
            RS.MoveNext()
        Loop
        'Close the recordset.
        RS.Close()

        bizObject = Nothing
        SetFocus(AssignedTo)
ErrorHandler:
        Exit Sub
    End Sub
End Class
