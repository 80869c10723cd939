' When the product dropdown changes on the service request page, this handler resets the version,
' platform and database lists and refills the versions from categorization rows fetched through a
' late-bound business object. If group assignments are enabled, it then fills the assigned-to
' group list from the current product, version, platform and database selections. When exactly one
' group comes back, it selects that group and lists the group's available agents, keeping any
' agent already chosen at the top. Session values decide error trapping, the login redirect,
' incident versus change filtering, and whether group and agent assignment run.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Math
Imports System.Web.Mail

Partial Public Class ServiceRequest

    Inherits System.Web.UI.Page

    Private Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        ' -----------------------------------------------------------------------------------------
        '   When Product Changes then load Versions
        '
        ' -----------------------------------------------------------------------------------------

        If Session("Tracing") = "False" Then
            ' With tracing off, any runtime error jumps to ExitSub and skips the rest of the
            ' handler, which can leave the lists only partly filled; with tracing on, errors
            ' propagate instead.
            On Error GoTo ExitSub
        End If

        ' A missing LoggedIn value means the session has expired, so the user is sent to the login
        ' page with the timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '   Onload Dimision Objects
        Dim MyCommand As DataSet
        Dim MyBizCommand As Object
        ' Only slots 0 to 3 are filled before the getAssignToGroup call; VB sizes this array 0 to
        ' 4, so slot 4 stays Nothing.
        Dim aParams(4) As Object


        Dim myrow As DataRow
        '   End of Dimisioning Objects


        Dim myProduct As String
        myProduct = Product.SelectedItem.Value

        ' Each dependent list is reset to a single blank entry so that values from the previous
        ' product cannot stay selected; the blank " " is what the checks below treat as no
        ' selection.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False Then

            'Fill Version Dropdown
            Version.Items.Clear()
            Version.Items.Add(" ")
            Dim PreviousVal As String
            PreviousVal = ""
            ' EAGet is late-bound, so its arguments are resolved only at run time, and a misspelt
            ' member fails only when the call runs.
            MyBizCommand = CreateObject("BizClass.NET")
            ' Incident requests match rows whose EAModule is 'Incident', all other request types
            ' match 'Change', and rows with an empty or null module match either.
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                    ' A row qualifies when its product matches and its company is the selected
                    ' company or blank/null, or when its company is one of the groups the
                    ' logged-in agent belongs to; single quotes are doubled so they stay inside
                    ' the SQL literals.
                    MyCommand = MyBizCommand.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    ' With no company selected, only rows with a blank/null company, plus rows for
                    ' the agent's own groups, qualify.
                    MyCommand = MyBizCommand.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If

            Else
                If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                    MyCommand = MyBizCommand.EAGet("Categorizations", "Version", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    MyCommand = MyBizCommand.EAGet("Categorizations", "Version", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If
            End If


            For Each myrow In MyCommand.Tables(0).Rows
                If IsDBNull(myrow("Version")) = False Then
                    ' Rows come back sorted by Version, so comparing each one with the previous
                    ' value drops consecutive repeats; for example, 1.0, 1.0, 2.0 adds only 1.0
                    ' and 2.0. Null versions are skipped and leave PreviousVal unchanged.
                    If PreviousVal <> myrow("Version").ToString() Then
                        Version.Items.Add(myrow("Version").ToString())
                    End If
                    PreviousVal = myrow("Version").ToString()
                End If
            Next
            MyCommand.Dispose()
            MyBizCommand = Nothing
        End If
        '   Get the group assigned to based on the Productst
        If Session("GroupAssignments") = "Enabled" Then
            ' Missing or blank selections become empty strings, so getAssignToGroup always
            ' receives four strings in the order product, version, platform, database.
            If IsNothing(Product.SelectedItem) = False AndAlso Product.SelectedItem.Value <> " " Then
                aParams(0) = Product.SelectedItem.Value
            Else
                aParams(0) = ""
            End If

            If IsNothing(Version.SelectedItem) = False AndAlso Version.SelectedItem.Value <> " " Then
                aParams(1) = Version.SelectedItem.Value
            Else
                aParams(1) = ""
            End If

            If IsNothing(Platform.SelectedItem) = False AndAlso Platform.SelectedItem.Value <> " " Then
                aParams(2) = Platform.SelectedItem.Value
            Else
                aParams(2) = ""
            End If

            If IsNothing(Database.SelectedItem) = False AndAlso Database.SelectedItem.Value <> " " Then
                aParams(3) = Database.SelectedItem.Value
            Else
                aParams(3) = ""
            End If

            MyBizCommand = CreateObject("BizClass.NET")
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                MyCommand = MyBizCommand.getAssignToGroup("Incident", aParams, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                MyCommand = MyBizCommand.getAssignToGroup("Change", aParams, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            For Each myrow In MyCommand.Tables(0).Rows
                AssignedToGroup.Items.Add(myrow("GroupName").ToString())
            Next
            MyCommand.Dispose()
            MyBizCommand = Nothing

            ' if only one group, then set the assigned to based on the agents in the group.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                MyBizCommand = CreateObject("BizClass.NET")
                ' This query joins GroupMembers, Groups and Agents to list the Available agents of
                ' the chosen group, at most 200, ordered by AgentID.
                MyCommand = MyBizCommand.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                Dim PreviousAssignedTo As String
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                    PreviousAssignedTo = AssignedTo.SelectedItem.Text
                Else
                    PreviousAssignedTo = ""
                End If
                ' The agent chosen earlier is placed first, then the blank entry; it is skipped
                ' when it reappears in the results so it is not listed twice.
                AssignedTo.Items.Clear()
                If PreviousAssignedTo <> "" Then AssignedTo.Items.Add(PreviousAssignedTo)
                AssignedTo.Items.Add(" ")

                For Each myrow In MyCommand.Tables(0).Rows
                    If myrow("AgentID").ToString() <> PreviousAssignedTo Then AssignedTo.Items.Add(myrow("AgentID").ToString())
                Next myrow
                MyCommand.Dispose()
                MyBizCommand = Nothing

            End If
        End If
        '   End of Get the group assigned to based on the Productst


        If Session("AgentAssignments") = "Enabled" Then
            ' The only agent is picked automatically when the list holds just the blank entry and
            ' one agent, for example " " and one agent ID gives index 1; when a kept earlier agent
            ' sits first, that selection is left alone.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to the version list, the next field the user fills in.
        SetFocus(Version)

ExitSub:

    End Sub

End Class
