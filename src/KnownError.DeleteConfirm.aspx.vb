' Runs the confirmation step for deleting a known error record, along with other form behaviour on
' the known error page. After a permission check, the Yes handler removes the record and
' everything tied to it through repeated calls to a late-bound EasyAccess.biz object. It then
' writes an optional audit row and deletes the attachment folder on disk. Finally it stamps
' application state and clears session keys so other pages see the change. The other handlers
' refill the status reason list, lock or unlock the form's controls, and set which buttons the
' current login may use.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Xml.Schema
Imports System.IO

Partial Public Class KnownError
	Inherits System.Web.UI.Page


	Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesButton.Click

		' When the Tracing session value is "False", any runtime error jumps to RP_Err and the
		' handler ends quietly; otherwise errors surface normally.
		If Session("Tracing") = "False" Then On Error GoTo RP_Err

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		If KnownErrorDBID.Text = "" Then
			Exit Sub	'If the textbox is empty, means that no call has been made to Known Error. Therefore exit the method.
		End If

		' A non-numeric value such as "abc" stops here, so only an ID like "42" is ever
		' concatenated into the criteria strings below.
		If Not IsNumeric(KnownErrorDBID.Text) Then
			Exit Sub
		End If

		Dim TmpBiz As Object
		Dim Success As Boolean
		Dim WhereClause As String
		Dim KnownErrorDBIDValue As Object

		TmpBiz = CreateObject("EasyAccess.biz")
		'Check the user permissions.
		Success = TmpBiz.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing

		' On refusal the delete button gets back the label stored in the application entry named
		' by the session language plus " Delete". Both confirm buttons are disabled so the prompt
		' cannot be answered.
		If Success = False Then
			DeleteIncident.Text = Application(Session("Language") & " Delete")
			YesButton.Enabled = False
			NoButton.Enabled = False
			Exit Sub
		End If

		KnownErrorDBIDValue = KnownErrorDBID.Text

		TmpBiz = CreateObject("EasyAccess.biz")
		' The main row goes first, then its worklogs, associations, optional audit entry, problem
		' links and attachment rows. Each call's result overwrites Success and is not checked
		' between steps.
		Success = TmpBiz.EADelete("KnownError", "KnownErrorID = " & KnownErrorDBIDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing

		TmpBiz = CreateObject("EasyAccess.biz")
		Success = TmpBiz.EADelete("KnownErrorWorklog", "KnownErrorID = " & KnownErrorDBIDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing

		'Define a string variable that holds the SQL criteria for deleting any associations that exist for the
		'record that is being deleted.
		WhereClause = "(EAModule = 'KnownError' and EAModuleID = " & KnownErrorDBIDValue & ") or (AssociatedEAModule = 'KnownError' and AssociatedEAModuleID = " & KnownErrorDBIDValue & ")"

		' The association criteria match the record on either side, so links where this known
		' error is the associated module go as well as links it owns.
		TmpBiz = CreateObject("EasyAccess.biz")
		Success = TmpBiz.EADelete("Association", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing

		If Session("Auditing") = "Enabled" Then
			' Only the first six of the 256 slots are filled. Each holds a "column = value"
			' fragment handed to EASave for the Audit table keyed on AuditID.
			Dim NewAuditSQL(255) As Object

			NewAuditSQL(0) = "ID = " & KnownErrorDBIDValue
			NewAuditSQL(1) = "AuditField = 'Delete Known Error'"
			NewAuditSQL(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
			NewAuditSQL(3) = "Action = 'Delete'"
			NewAuditSQL(4) = "EAModule = 'KnownError'"
			Dim dtNow As Date = Now()
			' Date and time parts are not zero-padded, so a time of 9:05:07 is written as 9:5:7.
			NewAuditSQL(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

			TmpBiz = CreateObject("EasyAccess.biz")
			Success = TmpBiz.EASave("Audit", "AuditID", NewAuditSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
			TmpBiz = Nothing
		End If

		'Remove the associations between KnownErrors and Problems.
		TmpBiz = CreateObject("EasyAccess.biz")
		' Problems that point at this known error keep their rows but lose the link, because the
		' column is set to NULL.
		Success = TmpBiz.EASQL("Update Problem Set KnownErrorID = NULL  Where KnownErrorID = " & KnownErrorDBIDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing


		TmpBiz = CreateObject("EasyAccess.biz")
		Success = TmpBiz.EADelete("Attachments", "EAModule = 'KnownError' And EAModuleID = " & KnownErrorDBIDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
		TmpBiz = Nothing

		'Begin: Coded for Delete Attachment
		Dim UNCPath As String = Session("AttachmentUNC")

		'Delete the physical files for that Known Error.
		On Error Resume Next
		'Add \ only if not present
		If Right(UNCPath, 1) = "\" Then
			' With AttachmentUNC "\\srv\att\" and ID 42 the folder is "\\srv\att\KnownError42";
			' without the trailing backslash, one is inserted to give the same result.
			UNCPath = UNCPath & "KnownError" & KnownErrorDBIDValue
		Else
			UNCPath = UNCPath & "\KnownError" & KnownErrorDBIDValue
		End If
		' Under the On Error Resume Next above, a missing folder or an undeletable file does not
		' stop the handler. Kill empties the folder so RmDir can remove it, and execution carries
		' on to the state updates.
		Kill(UNCPath & "\*.*")

		'Remove the directory.
		RmDir(UNCPath)
		'End: Coded for Delete Attachment

		Application.Lock()
		' The timestamp and the submitting session ID are written under the application lock, so
		' readers see a matching pair.
		Application("KnownErrorDBTimestamp") = Now
		Application("KnownErrorSubmitterSessionID") = Request("ASP.NET_SessionID")
		Application.UnLock()

		' Remove ticket ID added by CRDB39
		'Remove the datagrid page for the ticket ID after deleting the ticket
		Session.Remove("KnownErrorSearchDatagridPage")

		' Dropping the record lock key also makes SetLoginView disable the record-related buttons.
		Session.Remove("RecordLockKnownErrorID")

		ClearKnownError()
RP_Err:
	End Sub


	'**************************************************************************************************************************

	Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoButton.Click

		If Session("Tracing") = "False" Then On Error GoTo RP_Err

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		' Answering No keeps the record, restores the delete button's label and enables it, and
		' disables both confirm buttons.
		DeleteIncident.Text = Application(Session("Language") & " Delete")
		DeleteIncident.Enabled = True
		YesButton.Enabled = False
		NoButton.Enabled = False
RP_Err:
	End Sub


	'**************************************************************************************************************************

	Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged

		If Session("Tracing") = "False" Then On Error GoTo RP_Err

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		Dim TmpBiz As Object
		Dim i As Object
		Dim EAStatus As String
		Dim rsStatusReason As New ADODB.Recordset

		i = 0
		EAStatus = Status.SelectedItem.Text
		' The list is rebuilt from scratch with a blank first entry at index 0, so a reason stays
		' optional.
		StatusReason.Items.Clear()

		StatusReason.Items.Add(" ")
		StatusReason.Items(0).Text = " "

		'GET THE REASONS AND BIND TO THE LIST BOX.
		If Not IsNothing(Status.SelectedItem) And Not Trim(EAStatus) = "" Then

			i = 0

			TmpBiz = CreateObject("EasyAccess.biz")

			' Fetches up to 9999 reasons for the chosen status in the KnownError module, sorted
			' ascending, with quotes in the status text doubled for the filter.
			rsStatusReason = TmpBiz.EAGet("StatusReason", "Reason", "Status = '" & Replace(EAStatus, "'", "''") & "' AND EAModule = 'KnownError'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If rsStatusReason.EOF = False Then
				rsStatusReason.MoveFirst()
				While Not rsStatusReason.EOF
					' Null reasons are skipped without advancing i, so i stays equal to the index
					' of the last item added: with the blank plus two reasons, they land at 1 and
					' 2.
					If IsDBNull(rsStatusReason.Fields("Reason").Value) = False Then
						' Increment the i counter since an option is added.
						i = i + 1
						StatusReason.Items.Add(rsStatusReason.Fields("Reason").Value)
						StatusReason.Items(i).Text = rsStatusReason.Fields("Reason").Value
					End If
					rsStatusReason.MoveNext()
				End While
			End If

			rsStatusReason.Close()
			TmpBiz = Nothing
		End If
RP_Err:
	End Sub


	'**************************************************************************************************************************

	Public Function GetServerTime() As Date

		If Session("Tracing") = "False" Then On Error GoTo RP_Err

		Dim TmpBiz As Object
		TmpBiz = CreateObject("EasyAccess.biz")
		' With tracing off, a failure here leaves the function returning the default Date value.
		GetServerTime = TmpBiz.GetServerTime()
		TmpBiz = Nothing
RP_Err:
	End Function

	'**************************************************************************************************************************

	Public Sub LockKnownError()
		' Disables the editable fields and record actions, and records "True" under
		' KnownErrorLocked for later requests.
		CompanyDropDownList.Enabled = False
		StartDate.Enabled = False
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
		SaveIncident.Enabled = False
		DeleteIncident.Enabled = False
		PrintIncident.Enabled = False
		CreateKB.Enabled = False
		Session.Remove("KnownErrorLocked")	'Remove the session object in case it already exists.
		Session.Add("KnownErrorLocked", "True")
	End Sub


	'**************************************************************************************************************************

	Public Sub UnLockKnownError()
		CompanyDropDownList.Enabled = True
		StartDate.Enabled = True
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
		SaveIncident.Enabled = True
		' Unlocking re-enables editing and saving but leaves delete, print and create-KB disabled,
		' with "False" stored under KnownErrorLocked.
		DeleteIncident.Enabled = False
		PrintIncident.Enabled = False
		CreateKB.Enabled = False
		Session.Remove("KnownErrorLocked")	'Remove the session object in case it already exists.
		Session.Add("KnownErrorLocked", "False")
	End Sub


	'**************************************************************************************************************************

	Public Function SetLoginView()

		If Session("Tracing") = "False" Then On Error GoTo RP_Err

		Dim rsConfiguration As New ADODB.Recordset

		' Contacts cannot change who a known error is assigned to.
		If Session("LoginType") = "Contact" Then
			AssignedTo.Enabled = False
			AssignedToGroup.Enabled = False
		End If

		' Both delete and create rights are checked against the Incident module, with quotes in
		' the login ID doubled.
		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
			DeleteIncident.Enabled = False
		End If
		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
			StartNewIncident.Enabled = False
			SaveIncident.Enabled = False
		End If

		' Worklogs, attachments, audit, resolution and associations need a record held under
		' RecordLockKnownErrorID, which the delete handler removes.
		If Session("RecordLockKnownErrorID") Is Nothing Then
			Worklogs.Enabled = False
			Attach.Enabled = False
			Audit.Enabled = False
			ResolutionButton.Enabled = False
			Associations.Enabled = False
		Else
			Worklogs.Enabled = True
			Attach.Enabled = True
			Audit.Enabled = True
			Associations.Enabled = True
			ResolutionButton.Enabled = True
		End If
RP_Err:
	End Function

	'**************************************************************************************************************************

End Class
