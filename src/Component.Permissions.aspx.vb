Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

Partial Class c
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Confirms deletion of the component whose number is in DBID. It removes the component, then
    ''' its finance, attribute and association rows, an optional audit record and its attachment
    ''' rows and folder. It then stamps the application state and resets the form. Each business
    ''' call creates a fresh component instance and releases it afterwards.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' The handler is installed only when Tracing is the string False. Otherwise errors reach
        ' the caller. With the handler, the first error jumps to the end and skips every later
        ' step.
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        Dim AttachmentUNC As String
        Dim Results As Object
        Dim rs As New ADODB.Recordset
        Dim SQLStatement As String
        Dim bizObject As Object
        ' Only digits pass, which is what lets the ID go unquoted into the filters below. For
        ' example, 42 passes, while an empty box or 4-2 returns before anything is deleted.
        If Not Regex.IsMatch(DBID.Text, "^[0-9]+$") Then Exit Sub
        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.DeleteComponent(DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.EADelete("Finance", "EAModule = 'Component' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.EADelete("Attribute", "EAModule = 'Component' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Both ends of an association are matched, so with ID 42 every association row naming
        ' component 42 on either side goes.
        SQLStatement = "(EAModule = 'Component' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Component' and AssociatedEAModuleID = " & DBID.Text & ")"
        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.EADelete("Association", SQLStatement, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots, but only the first six are filled before it is passed to
            ' EASave.
            Dim SQLStatements(255) As Object
            SQLStatements(0) = "ID = " & DBID.Text
            SQLStatements(1) = "AuditField = 'Delete Component'"
            ' Single quotes in the login ID are doubled so the value stays inside its SQL literal.
            SQLStatements(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            SQLStatements(3) = "Action = 'Delete'"
            SQLStatements(4) = "EAModule = 'Component'"
            Dim dtNow As Date = Now
            ' The parts are not zero-padded, so a time of 9 hours, 5 minutes and 3 seconds is
            ' written as 9:5:3.
            SQLStatements(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & _
                ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            bizObject = CreateObject("EasyAccess.biz")
            Results = bizObject.EASave("Audit", "AuditID", SQLStatements, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.EADelete("Attachments", "EAModule = 'Component' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        AttachmentUNC = Session("AttachmentUNC")
        ' From here on, errors are ignored, so a missing folder or file does not stop the
        ' timestamp and form reset below.
        On Error Resume Next
        ' Exactly one backslash separates the root from the folder name. A root X\ and a root X
        ' both give X\Component42 for ID 42.
        If Right$(AttachmentUNC, 1) = "\" Then
            AttachmentUNC = AttachmentUNC & "Component" & DBID.Text
        Else
            AttachmentUNC = AttachmentUNC & "\Component" & DBID.Text
        End If
        ' Files are removed first because RmDir only removes an empty folder.
        Kill(AttachmentUNC & "\*.*")
        RmDir(AttachmentUNC)

        ' The lock keeps another request from writing either application value between these two
        ' assignments.
        Application.Lock()
        Application("ComponentDBTimestamp") = Now
        Application("ComponentSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()
        Yes.Enabled = False
        No.Enabled = False
        ' The button text is read from application state, keyed by the session language followed
        ' by " Delete".
        DeleteComponent.Text = Application(Session("Language") & " Delete")

        ClearData()
        ' Removing and re-adding the key resets the stored search grid page to 0.
        Session.Remove("ComponentSearchDatagridPage")
        Session.Add("ComponentSearchDatagridPage", "0")
        ClearDirtyData()
error_Renamed:
    End Sub

    ''' <summary>
    ''' Cancels the delete prompt by disabling both confirm buttons and re-enabling the Delete
    ''' button with its localized text.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        Yes.Enabled = False
        No.Enabled = False
        DeleteComponent.Text = Application(Session("Language") & " Delete")
        DeleteComponent.Enabled = True
error_Renamed:
    End Sub

    ''' <summary>
    ''' For the two LDAP login types, the agent ID is replaced by the login type itself. With the
    ''' handler active, an error returns the Boolean default, False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim Results As Boolean
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = Results
        bizObject = Nothing
error_Renamed:
    End Function

    ''' <summary>
    ''' Disables Save and Delete when the login lacks Create or Delete permission. Both checks use
    ''' the Asset module name.
    ''' </summary>
    Public Function SetLoginView()

        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        Dim IsContact As Boolean = (Session("LoginType") = "Contact")
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") = False Then
            SaveComponent.Enabled = False
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            DeleteComponent.Enabled = False
        End If

error_Renamed:
    End Function

    ''' <summary>
    ''' Ends the session before redirecting, so the login page starts with empty session state.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        Session.Abandon()
        Response.Redirect("Login.aspx")
error_Renamed:
    End Sub

    ''' <summary>
    ''' Checks the Agents table first, then LDAPLogin when no agent row exists. The result is True
    ''' unless no row is found or Status is Logged Out. A null Status gives False for an agent row
    ''' but True for an LDAP row.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed

        Dim LoginID As String
        LoginID = Replace(Session("LoginID"), "'", "''")

        Dim rs As ADODB.Recordset
        Dim Results As Object
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        Results = bizObject.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1,
            "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        rs = Results
        ' An empty agent result closes that recordset before the second query reuses the variable.
        If rs.EOF Then
            StillLoggedIn = False
            rs.Close()
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            Results = bizObject.EAGet("LDAPLogin", "Status",
                "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs = Results
            If rs.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            Else 'Not Null
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rs.Close()
        bizObject = Nothing

error_Renamed:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        ' Form state is saved before leaving, so RestoreDirtyData can refill the form on return.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
error_Renamed:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        ' The target page comes from the session, so each login can have its own console page.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
error_Renamed:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        SaveDirtyData()
        Response.Redirect("ComponentAssociations.aspx")
error_Renamed:
    End Sub

    ''' <summary>
    ''' Rebuilds the version list for the chosen product and resets the two lists below it.
    ''' </summary>
    Private Sub Tier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles Tier1.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo error_Renamed
        ' A missing LoggedIn value is treated as a timed-out session.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim rs As New ADODB.Recordset
        Dim Results As Object
        ' And evaluates both sides. A blank selected value empties all three lower lists, with no
        ' blank entry added.
        If (Not IsNothing(Tier1.SelectedItem.Text)) And (Trim(Tier1.SelectedItem.Value).Length <> 0) Then
            Dim Tmp
            Tmp = Tier1.SelectedItem.Text
            Tier2.Items.Clear()
            Tier3.Items.Clear()
            Tier4.Items.Clear()
            ' Each lower list starts with a blank entry, so no version is preselected.
            Tier2.Items.Add("")
            Tier3.Items.Add("")
            Tier4.Items.Add("")
            Dim bizObject As Object
            bizObject = CreateObject("EasyAccess.biz")
            ' Categorizations with module Asset, an empty module or a null module are all
            ' included, and apostrophes in the product name are doubled.
            Results = bizObject.EASelect("Select Distinct Version FROM Categorizations WHERE " &
                "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tmp),
                "'", "''") & "' ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs = Results
            If Not rs.EOF Then
                Do While Not rs.EOF
                    Tier2.Items.Add(New ListItem(rs.Fields("Version").Value, rs.Fields("Version").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            bizObject = Nothing
        Else
            Tier2.Items.Clear()
            Tier3.Items.Clear()
            Tier4.Items.Clear()
        End If
        ' Focus moves to the version list so the next choice can follow straight away.
        SetFocus(Tier2)
error_Renamed:
    End Sub


End Class
