' Enables this task page's controls according to session state, asks the "EasyAccess.biz" COM
' component about permissions and login status, and handles logout and moving to the profile and
' password pages. Session values drive all of it: "Tracing" decides whether errors are trapped,
' "LoginType", "LoginID" and the session ID go with every component call, and "RecordLockTaskID"
' decides which record-level buttons work. When errors are trapped, each routine's ErrorHandler
' label just ends it, so functions then return their default value.
Imports System.Web.UI

Partial Public Class Task
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Turns on every data-entry field of the task form; nothing in this routine turns any of them
    ''' back off.
    ''' </summary>
    Public Sub UnLockTask()
        FirstName.Enabled = True
        CompanyDropDownList.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        City.Enabled = True
        ContactID.Enabled = True
        Duration.Enabled = True
        Summary.Enabled = True
        Priority.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        Product.Enabled = True
        Product.Enabled = True
        Version.Enabled = True
        Platform.Enabled = True
        Database.Enabled = True
        Address.Enabled = True
        State.Enabled = True
        Zip.Enabled = True
        Status.Enabled = True
        Duration.Enabled = True
        AssetDropDownList.Enabled = True
        Me.BusinessUnit.Enabled = True
        TaskSite.Enabled = True
        Organization.Enabled = True
        Me.Department.Enabled = True
        Risk.Enabled = True
        Impact.Enabled = True
        StatusReason.Enabled = True
        Sequence.Enabled = True
        CompletionDate.Enabled = True
        StartDate.Enabled = True
        CompletionType.Enabled = True
        Implementor.Enabled = True
        ImplementorGroup.Enabled = True
        ImplementorManager.Enabled = True
        SLA.Enabled = True
        ChangeRequestID.Enabled = True

    End Sub
    Public Function SetLoginView()
        ' Errors are trapped only when Tracing is exactly the string "False"; a missing value or
        ' any other value lets errors be raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "Contact" Then
        End If
        ' Change, Worklog, Associations, Attachments and Audit work only once a task ID is in the
        ' session under "RecordLockTaskID"; without it all five are disabled.
        If Session("RecordLockTaskID") Is Nothing Then
            ChangeButton.Enabled = False
            Me.Worklog.Enabled = False
            Associations.Enabled = False
            AttachmentsButton.Enabled = False
            Me.Audit.Enabled = False
        Else
            ChangeButton.Enabled = True
            Me.Worklog.Enabled = True
            AttachmentsButton.Enabled = True
            Me.Audit.Enabled = True
            Associations.Enabled = True
        End If
ErrorHandler:
    End Function
    ''' <summary>
    ''' Returns the component's answer; if an error is trapped, the result stays at the Boolean
    ''' default, False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' LDAP logins are checked under the login type string rather than the passed agent ID, so
        ' every LDAP agent or contact gets the same permissions.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim objTaskln As Object
        objTaskln = CreateObject("EasyAccess.biz")
        CheckPermissions = objTaskln.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTaskln = Nothing
ErrorHandler:
    End Function
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The session is dropped before the redirect, so its values are gone when Login.aspx
        ' loads.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Reports whether the current LoginID is still marked as logged in, checking the Agents table
    ''' first and the LDAPLogin table if no agent row exists; a trapped error yields False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim strLoginID As String
        ' Single quotes are doubled so the ID can sit inside the quoted filter literal, e.g.
        ' O'Neil becomes O''Neil.
        strLoginID = Replace(Session("LoginID"), "'", "''")
        Dim objLogin As Object
        objLogin = CreateObject("EasyAccess.biz")
        Dim rsSecurity As ADODB.Recordset
        rsSecurity = objLogin.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no matching agent, the same Status lookup is repeated against LDAP logins using a
        ' fresh component object.
        If rsSecurity.EOF = True Then
            StillLoggedIn = False
            rsSecurity.Close()
            objLogin = Nothing
            objLogin = CreateObject("EasyAccess.biz")
            rsSecurity = objLogin.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsSecurity.EOF = True Then
                StillLoggedIn = False
            Else
                ' A null Status here is not treated as logged out, unlike
                ' the Agents branch.
                If Not IsDBNull(rsSecurity.Fields("Status").Value) AndAlso rsSecurity.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rsSecurity.MoveFirst()
            ' In the Agents branch a null Status counts as logged out; only a non-null value other
            ' than "Logged Out" counts as logged in.
            If IsDBNull(rsSecurity.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsSecurity.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset was fetched last: the agent one, or the LDAP one if the
        ' fallback ran.
        rsSecurity.Close()
        objLogin = Nothing
ErrorHandler:
    End Function


    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' SaveDirtyData runs before the redirect, which ends this page's response.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub
End Class
