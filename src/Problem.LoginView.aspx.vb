' Handles the login-related parts of the Problem page: it enables or disables buttons from the
' session's login type, permissions and record lock, checks whether the current user is still
' logged in, and handles logout and profile or password navigation. All of it reads shared session
' values: LoginID, LoginType, Tracing and RecordLockProblemID. The navigation handlers call
' SaveDirtyData before redirecting, so pending edits are stored before the page is left.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Problem
    Inherits System.Web.UI.Page

    Public Function SetLoginView()

        ' Errors are trapped only when Tracing is "False". Otherwise they propagate. A trapped
        ' error jumps to ErrHand and ends the function silently, so later controls keep whatever
        ' state they already had.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHand
        End If

        Dim rs As New ADODB.Recordset

        ' Contact logins can never reassign an incident, whatever their permissions.
        If Session("LoginType") = "Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            DeleteIncident.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            StartNewProblem.Enabled = False
            SaveIncident.Enabled = False
        End If

        ' Record-specific buttons work only while a problem record lock is held in session. They
        ' are switched back on whenever one exists.
        If Session("RecordLockProblemID") Is Nothing Then
            Worklogs.Enabled = False
            AttachmentsButton.Enabled = False
            Audit.Enabled = False
            ImpactedAreasButton.Enabled = False
            Associations.Enabled = False
            ResolutionButton.Enabled = False
            FinancesButton.Enabled = False
        Else
            Worklogs.Enabled = True
            AttachmentsButton.Enabled = True
            Audit.Enabled = True
            ImpactedAreasButton.Enabled = True
            Associations.Enabled = True
            ResolutionButton.Enabled = True
            FinancesButton.Enabled = True
        End If

ErrHand:

    End Function
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrHand
        End If

        Session.Abandon()

        Response.Redirect("Login.aspx")

        Exit Sub
ErrHand:

    End Sub
    Public Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrHand
        End If

        Dim UserID As String
        Dim rs As ADODB.Recordset
        Dim CallingApp As Object

        ' Single quotes are doubled because the ID is placed inside a quoted filter string.
        UserID = Replace(Session("LoginID"), "'", "''")
        CallingApp = CreateObject("EasyAccess.biz")

        'If Anything returns we are logged in
        rs = CallingApp.EAGet("Agents", "Status", "AgentID ='" & UserID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no Agents row, the LDAPLogin table is checked next. Null Status counts differently
        ' in the two tables: a Null Status on an Agents row gives False, but on an LDAPLogin row
        ' it gives True.
        If rs.EOF = True Then

            StillLoggedIn = False

            ' The first recordset is closed before rs is reused, so the Close near the end only
            ' closes the second query.
            rs.Close()
            CallingApp = Nothing

            'check LDAP login
            CallingApp = CreateObject("EasyAccess.biz")
            rs = CallingApp.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & UserID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rs.EOF = True Then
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

            If IsDBNull(rs.Fields("Status").Value) = True Then

                StillLoggedIn = False

            ElseIf rs.Fields("Status").Value = "Logged Out" Then

                StillLoggedIn = False
            Else
                StillLoggedIn = True

            End If

        End If

        'Close
        rs.Close()
        CallingApp = Nothing
ErrHand:

    End Function
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrHand
        End If

        ' Unsaved edits are written before the redirect leaves the page.
        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrHand:

    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrHand
        End If

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrHand:

    End Sub
End Class
