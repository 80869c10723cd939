' Rebuilds the dependent selection lists on the Problem page whenever a product is picked. The
' Version, Platform and Database lists are reset to a blank entry. Version is then refilled from
' the categorizations that are visible for the product, the selected company and the agent's
' groups. When group assignment is enabled, the chosen values are sent to the business object to
' fill AssignedToGroup. If exactly one group results, it is selected and its available agents fill
' AssignedTo.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO.StringWriter
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.data.SqlClient
Imports System.math

Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        Dim objRecordSet As ADODB.Recordset
        Dim asCriteria() As Object
        Dim strProduct As String
        Dim obiz As Object
        Dim strVersion As String
        Dim AssignedToGroupVar As String
        Dim AssignedToVar As String

        ' Jumping to lblError ends the handler silently, leaving the lists as far as they were
        ' rebuilt. With any other tracing value, errors are raised.
        If Session("Tracing") = "False" Then On Error GoTo lblError

        ' A missing LoggedIn value means the session expired, so the user is sent back to login
        ' before any list is touched.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        objRecordSet = New ADODB.Recordset
        ReDim asCriteria(4)
        strProduct = Product.SelectedItem.Value

        ' The dependent lists each get a single blank entry, so choices made for the previous
        ' product don't survive.
        Version.Items.Clear()
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        'populate the version from the database based on the product selected
        If Not IsNothing(Product.SelectedItem) Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            strVersion = ""
            obiz = CreateObject("EasyAccess.biz")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                ' Versions match the product for the Incident module or a blank module. The
                ' company must be the selected one, blank, or a group the logged-in agent belongs
                ' to. Single quotes are doubled so typed names can't close the SQL literal.
                objRecordSet = obiz.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Else
                ' This runs with no company selected, so only blank companies or the agent's own
                ' groups qualify.
                objRecordSet = obiz.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            End If
            If Not objRecordSet.EOF Then
                objRecordSet.MoveFirst()
            End If
            ' Rows arrive sorted by version, so comparing with the previous value removes repeats.
            ' For example, 1.0, 1.0, 2.0 adds 1.0 and 2.0. Null versions are skipped and leave
            ' strVersion unchanged.
            While Not objRecordSet.EOF
                If Not IsDBNull(objRecordSet.Fields("Version").Value) Then
                    If strVersion <> objRecordSet.Fields("Version").Value Then
                        Version.Items.Add(objRecordSet.Fields("Version").Value)
                    End If
                    strVersion = objRecordSet.Fields("Version").Value
                End If
                objRecordSet.MoveNext()
            End While

            objRecordSet.Close()
            obiz = Nothing
        End If

        If Session("GroupAssignments") = "Enabled" Then

            ' A blank placeholder " " is passed as an empty string. The criteria go in a fixed
            ' order: product, version, platform, database.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then asCriteria(0) = Product.SelectedItem.Value Else asCriteria(0) = ""
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then asCriteria(1) = Version.SelectedItem.Value Else asCriteria(1) = ""
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then asCriteria(2) = Platform.SelectedItem.Value Else asCriteria(2) = ""
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then asCriteria(3) = Database.SelectedItem.Value Else asCriteria(3) = ""

            ' The current group is captured before the list is cleared, so it can be restored
            ' below.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then AssignedToGroupVar = AssignedToGroup.SelectedItem.Text

            obiz = CreateObject("EasyAccess.biz")
            objRecordSet = obiz.getAssignToGroup("Problem", asCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add("")

            ' If no group matches, the previous group is put back rather than leaving only the
            ' blank entry.
            If objRecordSet.EOF Then
                AssignedToGroup.Items.Add(AssignedToGroupVar)
            End If

            While Not objRecordSet.EOF
                AssignedToGroup.Items.Add(objRecordSet.Fields("GroupName").Value)
                objRecordSet.MoveNext()
            End While
            objRecordSet.Close()
            obiz = Nothing

            ' A count of two means the blank entry plus exactly one group, so that group is chosen
            ' automatically and its agents are loaded.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
                obiz = CreateObject("EasyAccess.biz")

                ' Only agents marked Available in the chosen group are returned, ordered by
                ' AgentID.
                objRecordSet = obiz.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' A previously chosen agent stays first, then the blank entry, and the loop below
                ' skips that agent so it isn't listed twice.
                If Not AssignedTo.SelectedItem.Text = " " Then AssignedToVar = AssignedTo.SelectedItem.Text Else AssignedToVar = ""
                AssignedTo.Items.Clear()
                If AssignedToVar <> "" Then
                    AssignedTo.Items.Add(AssignedToVar)
                End If
                AssignedTo.Items.Add(" ")

                While Not objRecordSet.EOF
                    If Not objRecordSet.Fields("AgentID").Value = AssignedToVar Then
                        AssignedTo.Items.Add(objRecordSet.Fields("AgentID").Value)
                    End If
                    objRecordSet.MoveNext()
                End While

                objRecordSet.Close()
                obiz = Nothing
            End If
        End If
        If Session("AgentAssignments") = "Enabled" Then
            ' A blank first entry means no earlier agent was kept. With exactly one available
            ' agent, for example [" ", "A1"], index 1 selects that agent.
            If AssignedTo.Items.Count = 2 AndAlso AssignedTo.Items(0).Text = " " Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        ' Focus moves to Version, the next list the user is expected to fill.
        SetFocus(Version)

lblError:

    End Sub

End Class
