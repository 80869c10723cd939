' Handles navigation for the purchase order page. Most click handlers redirect to a sibling page,
' and some first set a one-shot session flag that the target page can read. SetLoginView turns the
' tab buttons on or off. It uses a Read permission on Requisition, which CheckPermissions gets
' from a COM business object, and checks whether Session("RecordLockPurchaseOrderID") holds an
' order. StillLoggedIn reads the login's Status from agents first, then from LDAP logins. When
' Session("Tracing") is "False", runtime errors jump to an empty label, so the method ends quietly
' and a Function returns its default value.
Imports System.Data.SqlClient

Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Logout_Click sets this to False just before the session is abandoned.
    ''' </summary>
    Private blLoggedIn As Boolean
    ' Page_Load reloads the order from the database by RecordLockPurchaseOrderID and no page reads
    ' form fields back from the session, so there are no pending edits to keep here.
    Private Sub SaveDirtyData()
    End Sub

    Private Sub WhiteBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderAttachments.aspx")
    End Sub

    ''' <summary>
    ''' Disables every tab plus the preview button. Unlike SetLoginView, it also turns off Tasks and
    ''' Costs.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Schedule.Enabled = False
        Approvals.Enabled = False
        Tasks.Enabled = False
        Costs.Enabled = False
        Associations.Enabled = False
        PreviewPurchaseOrderButton.Enabled = False
        Whiteboard.Enabled = False
    End Sub

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With any other Tracing value, no handler is installed and errors propagate to the
        ' caller.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' LDAP logins are checked under a fixed shared ID rather than their own, so all LDAP
        ' agents get one permission set, and so do all LDAP contacts.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        ' Each call passes the session's login type, login ID and session ID along with the
        ' permission query.
        CheckPermissions = CreateObject("EasyAccess.biz").CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Exit Function
Err_Renamed:
    End Function

    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        If Session("LoginType") = "Contact" Then
        End If
        ' Quotes in the login ID are doubled first, so O'Neil is checked as O''Neil. This result
        ' can be overridden below, because the record-lock block sets Whiteboard again.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            Whiteboard.Enabled = False
        End If

        ' Only tabs that need a current order are toggled here. Tasks and Costs keep whatever
        ' state they already had.
        If Session("RecordLockPurchaseOrderID") Is Nothing Then
            Schedule.Enabled = False
            Approvals.Enabled = False
            Associations.Enabled = False
            PreviewPurchaseOrderButton.Enabled = False
            Whiteboard.Enabled = False
        Else
            Schedule.Enabled = True
            Approvals.Enabled = True
            Associations.Enabled = True
            PreviewPurchaseOrderButton.Enabled = True
            Whiteboard.Enabled = True
        End If


        Exit Function
Err_Renamed:

    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Dim myConn As New SqlConnection
        blLoggedIn = False

        ' The session is abandoned before the redirect, so Login.aspx starts with an empty
        ' session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
Err_Renamed:

    End Sub

    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Dim myConn As New SqlConnection
        Dim fltAgentID As String
        ' The ID is spliced into a filter string, so quotes are doubled. For example, O'Neil gives
        ' AgentID ='O''Neil'.
        fltAgentID = Replace(Session("LoginID"), "'", "''")
        Dim bizObject As ADODB.Recordset
        bizObject = CreateObject("EasyAccess.biz").EAGet("Agents", "Status", "AgentID ='" & fltAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If no agent row is found, the LDAPLogin table is tried next.
        If bizObject.EOF = True Then
            StillLoggedIn = False
            bizObject.Close()
            'LDAP Code 
            bizObject = CreateObject("EasyAccess.biz").EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & fltAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If bizObject.EOF = True Then
                StillLoggedIn = False
            Else
                ' A null Status counts as logged in here. In the agent branch below, a null Status
                ' counts as logged out.
                If Not IsDBNull(bizObject.Fields("Status").Value) AndAlso bizObject.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' Only the first matching row is examined.
            bizObject.MoveFirst()

            If IsDBNull(bizObject.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If bizObject.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' In the LDAP branch, the agent recordset was already closed, so this closes the LDAP one.
        bizObject.Close()
        Exit Function
Err_Renamed:

    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
Err_Renamed:

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' Removing and then adding leaves a single "True" entry. This lets the search page tell
        ' this entry point apart from SearchButton, which sets no flag.
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
Err_Renamed:

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' Same pattern as above, but with the pending-orders flag.
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
Err_Renamed:

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' Despite the handler's name, this flags and opens a new requisition.
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")
        Exit Sub
Err_Renamed:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target depends entirely on what was stored in Session("ConsolePage") for this login.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

End Class
