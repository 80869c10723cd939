' Handles the navigation and session-control events of the purchase-order page, and decides which
' navigation buttons are enabled. Permission checks and login-status lookups go through a
' late-bound "EasyAccess.biz" object. Each call to it passes the session's LoginType, LoginID and
' SessionID. Several handlers set a session flag before redirecting so the target page can read
' it. Many routines install an error handler only when the session's Tracing value is "False". On
' an error they jump to NoError and end with their default result.
Imports System.Web.UI.WebControls

Partial Public Class ServiceRequestPurchaseOrder
	Inherits System.Web.UI.Page

	' Page_Load reloads the order from the database by RecordLockPurchaseOrderID and no page reads
	' form fields back from the session, so there are no pending edits to keep here.
	Private Sub SaveDirtyData()
	End Sub

#Region "Failsafe Routines"
	Private Sub WhiteBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Whiteboard.Click

		SaveDirtyData()
		Response.Redirect("ServiceRequestPurchaseOrderAttachments.aspx")

	End Sub

	''' <summary>
	''' Disables every navigation and preview button, including Approvals, Tasks and Costs, which
	''' SetLoginView never re-enables.
	''' </summary>
	Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		Schedule.Enabled = False
		Approvals.Enabled = False
		Tasks.Enabled = False
		Costs.Enabled = False
		Associations.Enabled = False
		PreviewPurchaseOrderButton.Enabled = False
		Whiteboard.Enabled = False

	End Sub

	Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
		' With tracing off, any failure jumps to NoError and the function returns False, the
		' Boolean default. With any other Tracing value, errors propagate.
		If Session("Tracing") = "False" Then On Error GoTo NoError

		' LDAP logins replace the agent ID with the login type itself, so the check is made per
		' LDAP login type rather than per user.
		If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
		If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

		Dim MyObject, Result
		MyObject = CreateObject("EasyAccess.biz")
		Result = MyObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
		CheckPermissions = Result
		MyObject = Nothing
NoError:
	End Function

	Function SetLoginView()
		If Session("Tracing") = "False" Then On Error GoTo NoError
		'********************************************************************
		If Session("LoginType") = "Contact" Then
		End If

		' Whatever this sets, the block below assigns Whiteboard.Enabled again from
		' RecordLockPurchaseOrderID, so the final state depends on that session value.
		If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition")) Then
			Whiteboard.Enabled = False
		End If

		' The buttons that act on a specific order are enabled only while an order ID is held in
		' the session.
		If Session("RecordLockPurchaseOrderID") Is Nothing Then
			Schedule.Enabled = False
			Associations.Enabled = False
			PreviewPurchaseOrderButton.Enabled = False
			Whiteboard.Enabled = False
		Else
			Schedule.Enabled = True
			Associations.Enabled = True
			PreviewPurchaseOrderButton.Enabled = True
			Whiteboard.Enabled = True
		End If
NoError:
	End Function

	Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
		If Session("Tracing") = "False" Then On Error GoTo NoError

		Session.Abandon()
		Response.Redirect("Login.aspx")

NoError:
	End Sub

	Function StillLoggedIn() As Boolean
		If Session("Tracing") = "False" Then On Error GoTo NoError

		' Single quotes are doubled because the ID is embedded inside a quoted filter string, e.g.
		' O'Neil becomes O''Neil.
		Dim LoginID As String = Replace(Session("LoginID"), "'", "''")
		Dim MyObject = CreateObject("EasyAccess.biz")
		Dim rst As ADODB.Recordset
		' Checks the Agents table first, taking at most one row.
		rst = MyObject.EAGet("Agents", "Status", "AgentID ='" + LoginID + "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
		' No agent row means the login may be an LDAP one, so the LDAPLogin table is tried next.
		If rst.EOF Then
			StillLoggedIn = False
			rst.Close()
			MyObject = Nothing
			MyObject = CreateObject("EasyAccess.biz")
			rst = MyObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" + LoginID + "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If rst.EOF Then
				StillLoggedIn = False
			Else
				' Here a null Status counts as still logged in, while in the agent branch below a
				' null Status counts as logged out.
				If Not IsDBNull(rst.Fields("Status").Value) AndAlso rst.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
				Else
					StillLoggedIn = True
				End If
			End If
		Else
			rst.MoveFirst()
			If IsDBNull(rst.Fields("Status").Value) Then
				StillLoggedIn = False
			Else
				If rst.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
				Else
					StillLoggedIn = True
				End If
			End If
		End If
		' Both branches reach this close. An error jumps past it to NoError, returning False.
		rst.Close()
		MyObject = Nothing
		Exit Function

NoError:
		'*Error Handler
	End Function

	Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
		If Session("Tracing") = "False" Then On Error GoTo NoError

		Response.Redirect("ChangePassword.aspx")

NoError:
	End Sub

	Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
		Response.Redirect("ChangeProfile.aspx")
	End Sub

#End Region

	Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
		If Session("Tracing") = "False" Then On Error GoTo NoError

		' Remove then Add resets the flag to "True" whether or not it already existed, telling the
		' search page which list to show.
		Session.Remove("MyPurchaseOrderRedirect")
		Session.Add("MyPurchaseOrderRedirect", "True")
		Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
NoError:
	End Sub
	Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
		If Session("Tracing") = "False" Then On Error GoTo NoError

		' Same reset pattern as above, with the pending-orders flag instead.
		Session.Remove("MyPendingPurchaseOrderRedirect")
		Session.Add("MyPendingPurchaseOrderRedirect", "True")
		Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
NoError:
	End Sub
	Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
		If Session("Tracing") = "False" Then On Error GoTo NoError

		Session.Remove("StartNewRequisition")
		' Flags Requisition.aspx to begin a new requisition rather than reopen one.
		Session.Add("StartNewRequisition", "True")
		Response.Redirect("Requisition.aspx")
NoError:
	End Sub
	Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
		' Redirects to whatever console page is stored in the session.
		Response.Redirect(Session("ConsolePage"))
	End Sub

	Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
		SaveDirtyData()
		Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
	End Sub

	Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
		SaveDirtyData()
		Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
	End Sub

	Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
		Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
	End Sub

End Class
