' Drives part of the change-record page. It locks or unlocks the input controls as a group, sets
' which action buttons show depending on login type and whether the record is saved, fills the
' status-reason list, checks permissions and login state, and sends the user to other pages. Every
' lookup goes through a COM business object made with CreateObject, passing table, field, filter,
' row limit and sort plus the session's login type, login ID and session ID. When
' Session("Tracing") is "False", a run-time error jumps to the ErrorHandler label at the end of
' the method and the method quietly stops; otherwise the error propagates.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Change
    Inherits System.Web.UI.Page

    Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'make sure the session has not timed out on the server
        If ISNOTHING(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Declining the prompt turns off both answer buttons and makes the delete button usable
        ' again. Its caption comes from the Application entry keyed by the session language plus "
        ' Delete".
        YesButton.Enabled = False
        NoButton.Enabled = False
        DeleteChange.Text = Application _
                            (Session("Language") & " Delete")
        DeleteChange.Enabled = True
ErrorHandler:
    End Sub

    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
        Dim r As New ADODB.Recordset
        Dim obj As Object
        Dim StatusName As String
        Dim cnt

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'make sure the session has not timed out on the server
        If ISNOTHING(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' cnt tracks the index of the last item added, so each reason's text can be set by
        ' position.
        cnt = 0
        StatusName = Status.SelectedItem.Text

        ' Rebuilding starts with a single blank entry at index 0, so the list never keeps reasons
        ' from a previously selected status.
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items.Item(0).Text = " "

        If Not IsNothing(Status.SelectedItem) And Trim(StatusName) <> "" Then
            cnt = 0
            obj = CreateObject                         _
                            ("EasyAccess.biz")

            ' Single quotes are doubled before the status goes into the filter text, e.g. "Won't
            ' Fix" becomes 'Won''t Fix'. Only reasons of the Change module are fetched, sorted
            ' ascending, up to 9999 rows.
            r = obj.EAGet _
                ("StatusReason", "Reason", "Status = '" & Replace(StatusName, "'", "''") & "' AND EAModule = 'Change'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        
            If Not r.EOF Then
                r.MoveFirst()
                Do While Not r.EOF
                    ' Null reasons are skipped without raising cnt. With reasons "A", null, "B",
                    ' the list ends as " ", "A", "B" at indexes 0 to 2.
                    If Not IsDBNull(r.Fields("Reason").Value) Then
                        cnt = cnt + 1
                        StatusReason.Items.Add _
                                   (r.Fields("Reason").Value)
                        StatusReason.Items.Item(cnt).Text = _
                                      r.Fields("Reason").Value
                    End If
                    r.MoveNext()
                Loop
            End If
        
            r.Close()
            obj = Nothing
        End If

        ' Focus moves to the reason list so the user can pick a reason right after choosing a
        ' status.
        SetFocus(StatusReason)
ErrorHandler:
    End Sub

    Function GetServerTime() As DateTime
        Dim obj
        Dim ServerTime As DateTime

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        obj = CreateObject("EasyAccess.biz")
        ' The time comes from the business object rather than this web server's clock.
        ServerTime = obj.GetServerTime
        obj = Nothing

        ' If the call fails while tracing is off, control reaches the handler before any Return,
        ' and the function yields the default DateTime.
        Return ServerTime
ErrorHandler:
    End Function
    
    ''' <summary>
    ''' Read-only mode for the form. UnLockChange mirrors this list, so a control added to one
    ''' should be added to the other.
    ''' </summary>
    Sub LockChange()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        
        FirstName.Enabled = False
        CompanyDropDownList.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        ContactID.Enabled = False
        Duration.Enabled = False

        ' general tab
        Submitter.Enabled = False
        Summary.Enabled = False
        CompletionType.Enabled = False
        Priority.Enabled = False
        Priority.Enabled = False
        Version.Enabled = False
        AssignedToGroup.Enabled = False
        AssignedTo.Enabled = False
        Product.Enabled = False
        Version.Enabled = False
        Platform.Enabled = False
        Database.Enabled = False
        Address.Enabled = False
        State.Enabled = False
        Zip.Enabled = False
        Status.Enabled = False
        AssignedTo.Enabled = False
        AssignedToGroup.Enabled = False
        Sequence.Enabled = False
        Duration.Enabled = False
        AssetDropDownList.Enabled = False

        BusinessUnit.Enabled = False
        SiteDropDown.Enabled = False
        Organization.Enabled = False
        Department.Enabled = False

        ApprovalStatus.Enabled = False
        Type.Enabled = False

        Risk.Enabled = False
        Impact.Enabled = False
        Urgency.Enabled = False
        SLA.Enabled = False
        ChangeManager.Enabled = False
        ImplementorGroup.Enabled = False
        Implementor.Enabled = False
        PlannedStartDate.Enabled = False
        PlannedEndDate.Enabled = False
        PlannedDuration.Enabled = False

        ActualEndDate.Enabled = False
        ActualStartDate.Enabled = False
        ActualDuration.Enabled = False
        CompletionDate.Enabled = False
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Reverses LockChange by re-enabling the same controls.
    ''' </summary>
    Sub UnLockChange()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        FirstName.Enabled = True
        CompanyDropDownList.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        City.Enabled = True
        ContactID.Enabled = True
        Duration.Enabled = True
        
        'general tab
        Submitter.Enabled = True
        Summary.Enabled = True
        CompletionType.Enabled = True
        Priority.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        AssignedToGroup.Enabled = True
        AssignedTo.Enabled = True
        Product.Enabled = True
        Product.Enabled = True
        Version.Enabled = True
        Platform.Enabled = True
        Database.Enabled = True
        Address.Enabled = True
        State.Enabled = True
        Zip.Enabled = True
        Status.Enabled = True
        AssignedTo.Enabled = True
        AssignedToGroup.Enabled = True
        Sequence.Enabled = True
        Duration.Enabled = True
        AssetDropDownList.Enabled = True

        BusinessUnit.Enabled = True
        SiteDropDown.Enabled = True
        Organization.Enabled = True
        Department.Enabled = True

        ApprovalStatus.Enabled = True
        Type.Enabled = True

        Risk.Enabled = True
        Impact.Enabled = True
        Urgency.Enabled = True
        SLA.Enabled = True
        ChangeManager.Enabled = True
        ImplementorGroup.Enabled = True
        Implementor.Enabled = True
        PlannedStartDate.Enabled = True
        PlannedEndDate.Enabled = True
        PlannedDuration.Enabled = True

        ActualEndDate.Enabled = True
        ActualStartDate.Enabled = True
        ActualDuration.Enabled = True
        CompletionDate.Enabled = True
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets control availability from the session: the login type and whether a saved record ID
    ''' exists.
    ''' </summary>
    Sub SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'the assigned to dropdowns should be disabled to all contacts
        If Session("LoginType") = "Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If

        'Disable all buttons if the page is new and was not saved
        If Session("RecordLockChangeID") Is Nothing Then
            ApprovalsButton.Enabled = False
            TasksButton.Enabled = False
            Finances.Enabled = False
            Associations.Enabled = False
            ImpactedAreas.Enabled = False
            Attributes.Enabled = False
            Worklogs.Enabled = False
            AttachmentsButton.Enabled = False
            Audit.Enabled = False
            PrintChange.Enabled = False
        Else
            DeleteChange.Visible = True
            DeleteChange.Enabled = True
            PrintChange.Enabled = True
            ApprovalsButton.Enabled = True
            TasksButton.Enabled = True
            Finances.Enabled = True
            ImpactedAreas.Enabled = True
            Attributes.Enabled = True
            Worklogs.Enabled = True
            Associations.Enabled = True
            AttachmentsButton.Enabled = True
            Audit.Enabled = True
        End If
ErrorHandler:
    End Sub

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim obj As Object

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'these login types do not have real usernames
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact" 

        obj = CreateObject("EasyAccess.biz")
        ' The result is whatever the business object returns. If the call errors with tracing off,
        ' the function returns False, denying the permission.
        CheckPermissions = obj.CheckPermissions _
            (AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
ErrorHandler:
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The session is abandoned before the redirect, so the login page starts with no LoggedIn
        ' value.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Function StillLoggedIn() As Boolean
        Dim LoggedInUser As String
        Dim obj As Object
        Dim r As ADODB.Recordset

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Quotes in the login ID are doubled for the filter, e.g. O'Neil becomes O''Neil.
        LoggedInUser = Replace(Session("LoginID"), "'", "''")

        obj = CreateObject("EasyAccess.biz")

        r = obj.EAGet _
            ("Agents", "Status", "AgentID ='" & LoggedInUser & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' An ID missing from Agents is looked up again in LDAPLogin, with a fresh business object
        ' for the second query.
        If r.EOF Then
            StillLoggedIn = False
            r.Close()
            obj = Nothing
            obj = CreateObject("EasyAccess.biz")
            r = obj.EAGet _
                ("LDAPLogin", "Status", "LDAPLoginID ='" & LoggedInUser & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If r.EOF Then
                StillLoggedIn = False
            Else
                ' In this branch a null Status counts as logged in. Only the exact text "Logged
                ' Out" or a missing row yields False.
                If Not IsDBNull(r.Fields("Status").Value) AndAlso r.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
          r.MoveFirst()
          ' For agents, both a null Status and "Logged Out" yield False. Any other value yields
          ' True.
          If IsDBNull(r.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If r.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        r.Close()
        obj = Nothing
ErrorHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' SaveDirtyData must run before Response.Redirect, because the redirect ends processing of
        ' this request and code placed after it would not run.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub
    
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

End Class
