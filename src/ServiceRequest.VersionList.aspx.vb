' Handles a change of the Version drop-down on the service request page by refilling the Platform
' list for the chosen product and version and, when group assignment is enabled in session,
' rebuilding the assigned-group and assigned-agent lists. Selections from Product, Version and
' Company feed filter strings passed to the object made by CreateObject("BizClass.NET"), whose
' returned DataSets fill the lists. The session request type picks Incident or Change rows
' throughout. The Database list is only reset to a blank entry here.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports System.Net.Dns
Imports System.Net.Mail
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        ' Only when Tracing is exactly "False" does a runtime error jump to ErrorHandler, which
        ' ends the handler quietly; otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then ' User hit the back button after loggin out
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim dsGetData As DataSet
        Dim drRowData As DataRow
        Dim drPlatform As String
        Dim strAssignedTo As String = ""
        Dim arguments(4) As Object
        Dim oClass

        ' Both lists restart with a single blank entry so that choices from the previous version
        ' do not survive; Database depends on the platform, so it is emptied too.
        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")
        ' And evaluates both sides, which is harmless here because each side only tests for
        ' Nothing.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then

            drPlatform = ""

            oClass = CreateObject("BizClass.NET")

            ' Rows whose EAModule is empty or Null are shared by both modules and are matched in
            ' either branch.
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    ' AND binds tighter than OR, so a row matches when product and version agree
                    ' and either its company is the selected one, blank or Null, or its company is
                    ' a group the logged-in agent belongs to. Single quotes are doubled so the
                    ' text fits inside the SQL literals.
                    dsGetData = oClass.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    ' With no company selected, only blank or Null company rows and the agent's
                    ' own group rows match.
                    dsGetData = oClass.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If

            Else

                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    ' Same filter as the Incident branch, restricted to Change rows.
                    dsGetData = oClass.EAGet("Categorizations", "Platform", "(EAModule='Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    dsGetData = oClass.EAGet("Categorizations", "Platform", "(EAModule='Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If

            End If

            ' Rows arrive sorted by Platform, so comparing with the previous value drops repeats:
            ' Linux, Windows, Windows adds Linux and Windows once each. Null platforms are skipped
            ' without resetting the previous value.
            For Each drrowdata In dsGetData.Tables(0).Rows

                If Not IsDBNull(drrowdata.Item("Platform")) Then
                    If drPlatform <> drrowdata.Item("Platform").ToString Then Platform.Items.add(drrowdata.Item("Platform").ToString)
                    drPlatform = drrowdata.Item("Platform").ToString
                End If

            Next

            dsGetData.Dispose()
            oClass = Nothing

        End If

        If Session("GroupAssignments") = "Enabled" Then

            ' A missing or blank selection becomes "" so the lookup treats it as unspecified;
            ' Platform and Database were just reset, so their slots are normally "". The fifth
            ' slot is left unset.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then arguments(0) = Product.SelectedItem.Value Else arguments(0) = ""
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then arguments(1) = Version.SelectedItem.Value Else arguments(1) = ""
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then arguments(2) = Platform.SelectedItem.Value Else arguments(2) = ""
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then arguments(3) = Database.SelectedItem.Value Else arguments(3) = ""

            oClass = CreateObject("BizClass.NET")

            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                dsGetData = oClass.getAssignToGroup("Incident", arguments, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                dsGetData = oClass.getAssignToGroup("Change", arguments, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' With no configured group, both lists are emptied and the handler returns early,
            ' skipping the agent preselection and the focus step below.
            If dsGetData.Tables(0).Rows.Count < 1 Then ' nothing to configure

                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()

                dsGetData.Dispose()
                oClass = Nothing

                Exit Sub

            End If

            ' Index 0 is a placeholder that may receive the default group name, index 1 is a blank
            ' choice, and the returned groups start at index 2.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            AssignedToGroup.Items.Add(" ")

            For Each drrowdata In dsGetData.Tables(0).Rows

                AssignedToGroup.Items.Add(drrowdata.Item("GroupName").ToString)

            Next

            dsGetData.Dispose()

            oClass = Nothing

            oClass = CreateObject("BizClass.NET")

            ' Looks for a group assignment defined for this product and version with blank
            ' platform and database.
            dsGetData = oClass.EAGet("GroupAssignments", "GroupName", "EAModule = '" & IIf(Session("RecordLockPreDefinedServiceRequestType") = "Incident Request", "Incident", "Change") & "' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '' and AssignDatabase = ''", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Only a single match becomes the default shown at index 0; zero or several matches
            ' leave it blank.
            If dsGetData.Tables(0).Rows.Count = 1 Then
                drRowData = dsGetData.Tables(0).Rows(0)
                AssignedToGroup.Items(0).text = drRowData.Item("GroupName").ToString
            End If
            dsGetData.Dispose()
            oClass = Nothing
            ' Three items means exactly one group came back, so it is selected: groups [A] give "
            ' ", " ", "A" and index 2 is chosen.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            If Not IsNothing(AssignedToGroup.SelectedItem) AndAlso Trim(AssignedToGroup.SelectedItem.Text) <> "" Then ' fill the assigned to based on the group

                oClass = CreateObject("BizClass.NET")

                ' Joins the three tables to list only Available agents of the chosen group,
                ' ordered by AgentID.
                dsGetData = oClass.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' A previously chosen agent is kept as the first item, followed by a blank, and is
                ' skipped in the loop below so it does not appear twice.
                If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then strAssignedTo = AssignedTo.SelectedItem.Text Else strAssignedTo = ""
                AssignedTo.Items.Clear()
                If strAssignedTo <> "" Then AssignedTo.Items.Add(strAssignedTo)
                AssignedTo.Items.Add(" ")
                ' With no available agents, the list holds only the kept agent (if any) and the
                ' blank, and the handler returns before setting focus.
                If dsGetData.Tables(0).Rows.Count < 1 Then

                    dsGetData.Dispose()
                    oClass = Nothing

                    Exit Sub

                End If

                For Each drrowdata In dsGetData.Tables(0).Rows

                    If drrowdata.Item("AgentID").ToString <> strAssignedTo Then AssignedTo.Items.Add(drrowdata.Item("AgentID").ToString)

                Next

                dsGetData.Dispose()
                oClass = Nothing

            End If

        End If

        If Session("AgentAssignments") = "Enabled" Then
            ' Two items with no kept agent means a blank plus one agent, so that agent is
            ' selected: [" ", "X"] selects X.
            If AssignedTo.Items.Count = 2 AndAlso strAssignedTo = "" Then AssignedTo.SelectedIndex = 1
        End If

        ' Moves the cursor to Platform, the next field to fill after a version change.
        SetFocus(Platform)

' Errors trapped in non-tracing mode land here and end the handler without a message; list changes
' made before the error remain.
ErrorHandler:

    End Sub
End Class
