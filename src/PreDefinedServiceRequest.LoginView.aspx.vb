' Handles the delete confirmation, edit-control locking, session checks and navigation buttons for
' a predefined service request page. Each data call creates a late-bound EasyAccess.biz object,
' calls it with the session's LoginType, LoginID and SessionID, and then releases it. Session
' state ties the methods together: LoggedIn guards against timeouts, LoginType separates contacts
' from agents, the RecordLock keys pick what gets deleted, and IncidentLocked records the lock
' state. Most handlers catch errors with On Error only when the Tracing session value is "False",
' so with tracing on, errors propagate.
Imports System.Web.UI

Partial Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesButton.Click
        ' With Tracing "False", any error jumps to the handler at the end, which exits quietly, so
        ' a failed delete shows nothing to the user.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then 'Session Timeout
            ' Response.Redirect ends the request by default, so a timed-out session never reaches
            ' the delete.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' An empty IncidentID means no record is loaded, so there is nothing to delete.
        If IncidentID.Text = "" Then
            Exit Sub
        End If

        'Check permissions
        Dim DeletePermission As Boolean
        Dim ID As Object
        Dim oBiz = CreateObject("EasyAccess.biz")
        ' The logged-in ID is passed both as the subject of the check and as the caller's
        ' identity.
        DeletePermission = oBiz.CheckPermissions(Session("LoginID"), "Delete", "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
        ' On denial, the confirmation pair is disabled and the label reset, and the record is left
        ' untouched.
        If DeletePermission = False Then
            DeleteIncident.Text = "Delete Incident"
            YesButton.Enabled = False
            NoButton.Enabled = False
            Exit Sub
        End If

        ID = IncidentID.Text
        'Check record locking 
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            Dim ReturnCode As Boolean

            Dim oBiz1 = CreateObject("EasyAccess.biz")
            ReturnCode = oBiz1.deleteIncident(ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz1 = Nothing
        End If

        'Check record locking 
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Or Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
            Dim ReturnCode As Boolean
            ' Strips " Request" to get the table name, so "Change Request" gives "Change" and the
            ' filter becomes "ChangeID= 12" for ID 12.
            Dim Table As String = Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "")

            Dim oBiz2 = CreateObject("EasyAccess.biz")
            ' Val reads leading digits only, so "12abc" gives 12, and text with no leading number
            ' gives 0. The template's request fields go with it.
            ReturnCode = oBiz2.EADelete(Table, Table & "ID= " & Val(Me.IncidentID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Removes attribute rows filtered as EAModule = 'Change' AND EAModuleID = 12 for the
            ' same example.
            ReturnCode = oBiz2.EADelete("Attribute", "EAModule = '" & Table & "' AND EAModuleID = " & Val(Me.IncidentID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz2 = Nothing
        End If

        ' Clears the lock and search-paging keys so the list page opens without a stale selection
        ' or page number.
        Session.Remove("RecordLockPreDefinedServiceRequestID")
        Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
        Session.Remove("PreDefinedServiceRequestSearchDatagridPage")

        ClearIncident()

        Response.Redirect("PreDefinedServiceRequest.aspx")
ErrorHandler: 'Proc Level Error Handler
        Exit Sub
    End Sub

    Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoButton.Click
        On Error GoTo ErrorHandler 'GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then 'Session Timeout
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Cancelling restores the Delete button and disables the confirmation pair again.
        DeleteIncident.Text = "Delete Request"
        DeleteIncident.Enabled = True
        YesButton.Enabled = False
        NoButton.Enabled = False
ErrorHandler: 'Proc Level Error Handler
        Exit Sub
    End Sub

    Public Function GetServerTime() As Date
        ' This handler is armed only when Tracing is "True"; on error the function ends without a
        ' Return, so the caller gets the default Date value.
        If Session("Tracing") = "True" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler
        Dim ServerTime As Date

        Dim oBiz = CreateObject("EasyAccess.biz")
        ServerTime = oBiz.GetServerTime()
        oBiz = Nothing

        Return ServerTime
ErrorHandler:
    End Function

    ''' <summary>
    ''' Several controls are disabled twice; the effect is the same as doing it once.
    ''' </summary>
    Sub LockIncident()
        Resolution.Enabled = False
        Submitter.Enabled = False
        Summary.Enabled = False
        Priority.Enabled = False
        SLA.Enabled = False
        Priority.Enabled = False
        Version.Enabled = False
        AssignedToGroup.Enabled = False
        AssignedTo.Enabled = False
        Product.Enabled = False
        Version.Enabled = False
        Platform.Enabled = False
        Database.Enabled = False
        Status.Enabled = False
        AssignedTo.Enabled = False
        AssignedToGroup.Enabled = False
        Resolution.Enabled = False
        SaveIncident.Enabled = False
        DeleteIncident.Enabled = False
        Session.Remove("IncidentLocked")
        ' Remove then Add replaces the value, leaving IncidentLocked as the string "True" rather
        ' than a Boolean.
        Session.Add("IncidentLocked", "True")
    End Sub

    Sub UnLockIncident()
        Resolution.Enabled = True
        Submitter.Enabled = True
        Summary.Enabled = True
        Priority.Enabled = True
        SLA.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        AssignedToGroup.Enabled = True
        AssignedTo.Enabled = True
        Product.Enabled = True
        Product.Enabled = True
        Version.Enabled = True
        Platform.Enabled = True
        Database.Enabled = True
        Status.Enabled = True
        AssignedTo.Enabled = True
        AssignedToGroup.Enabled = True
        Resolution.Enabled = True
        SaveIncident.Enabled = True
        DeleteIncident.Enabled = True
        Session.Remove("IncidentLocked")
        ' Mirrors LockIncident, storing the string "False".
        Session.Add("IncidentLocked", "False")
    End Sub

    Sub SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler

        'Check if logged in contact
        Dim rst As New ADODB.Recordset

        ' Contacts, including LDAP contacts, cannot change the assignee or assigned group.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If

        'Check permissions for delete incidents
        Dim DeletePermission As Boolean
        ' Single quotes in the login ID are doubled before the check, which keeps them literal
        ' inside an SQL string.
        DeletePermission = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident")
        If DeletePermission = False Then DeleteIncident.Enabled = False

ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler

        ' Abandoning the session before redirecting makes the login page start with empty session
        ' state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler: 'Proc Level Error Handler
    End Sub

    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler
        Dim rst As ADODB.Recordset
        Dim LoggedIn As Boolean
        Dim LoginID As String
        Dim oBiz As Object

        ' Doubling quotes keeps an ID such as O'Neil valid inside the quoted AgentID filter.
        LoginID = Replace(Session("LoginID"), "'", "''")
        oBiz = CreateObject("EasyAccess.biz")
        rst = oBiz.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no agent row, the same ID is looked up in LDAPLogin instead.
        If rst.EOF = True Then 'Not an Agent Check if Administrator LDAP Login
            LoggedIn = False
            rst.Close()
            oBiz = Nothing

            oBiz = CreateObject("EasyAccess.biz")
            rst = oBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rst.EOF = True Then
                LoggedIn = False
            Else
                ' For LDAP logins a null Status counts as logged in; only "Logged Out" gives
                ' False.
                If Not IsDBNull(rst.Fields("Status").Value) AndAlso rst.Fields("Status").Value = "Logged Out" Then
                    LoggedIn = False
                Else
                    LoggedIn = True
                End If
            End If
        Else
            rst.MoveFirst()
            'Check if agent logged out
            If IsDBNull(rst.Fields("Status").Value) = True Then
                LoggedIn = False
            Else
                If rst.Fields("Status").Value = "Logged Out" Then
                    LoggedIn = False

                Else
                    LoggedIn = True
                End If
            End If
        End If

        rst.Close()
        oBiz = Nothing

' Both the normal path and the error path reach this Return; after an error, LoggedIn keeps
' whatever value it had, which is False if none was set yet.
ErrorHandler:
        Return LoggedIn
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Contacts get the contact profile page, and every other login type gets the general
        ' profile page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler 'GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

ErrorHandler: 'Proc Level Error Handler
        Exit Sub
    End Sub

End Class
