' Runs the problem page's delete confirmation, its status-reason list and its locking of the
' editing controls. Every data call late-binds a COM object whose ProgID is read from
' Application("EAObjectsName"), passing the login type, login ID and session ID. A confirmed
' delete removes the problem row and then rows keyed on the same ID: worklog, finance,
' associations, impacted area, incident links and attachments. It then removes the attachment
' folder, stamps application state and redirects. LockProblem and UnLockProblem keep
' Session("ProblemLocked") in step with whether the controls are enabled.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Problem
    Inherits System.Web.UI.Page

	''' <summary>
	''' Each delete's Retval is overwritten and never tested, so a call that returns False without
	''' raising still lets every later step run.
	''' </summary>
	Private Sub YesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles YesButton.Click
		' Errors are trapped only when Tracing is "False"; the handler shows the error, and every
		' remaining step is skipped. Otherwise errors surface to the caller.
		If Session("Tracing") = "False" Then On Error GoTo errorhandler
		Dim AttachmentUNC As String
		Dim SQLStmt As String
		Dim Retval As Boolean

		' Response.Redirect ends the request by throwing ThreadAbortException, which is why the
		' handler at the bottom ignores that exception type.
		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		' The ID is put into where clauses without quotes, so it must be numeric; empty or
		' non-numeric input ends the click with no message.
		If ProblemID.Text = "" Then Exit Sub
		If Not IsNumeric(ProblemID.Text) Then Exit Sub

		Dim EA As Object
		EA = CreateObject(Application("EAObjectsName"))
		' On refusal, DeleteIncident gets the localized caption under the key "<Language> Delete
		' Problem", and both confirm buttons are disabled so the delete cannot be retried from
		' this prompt.
		Retval = EA.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing
		If Retval = False Then
			DeleteIncident.Text = Application.Item(Session("Language") & " Delete Problem")
			YesButton.Enabled = False
			NoButton.Enabled = False
			Exit Sub
		End If

		Dim Field1 As Object
		Dim Field2 As String
		Dim WhereClause As String

		' Field1 keeps the raw text and is reused in every where clause below.
		Field1 = ProblemID.Text

		' Delete Problem from db
		EA = CreateObject(Application("EAObjectsName"))
		Retval = EA.EADelete("Problem", "ProblemID = " & Field1, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' Delete Problem worklog entries 
		EA = CreateObject(Application("EAObjectsName"))
		Retval = EA.EADelete("ProblemWorklog", "ProblemID = " & Field1, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' Delete finance record
		EA = CreateObject(Application("EAObjectsName"))
		' Finance, impacted-area and attachment rows are keyed by module name 'Problem' plus
		' EAModuleID rather than by a ProblemID column.
		Retval = EA.EADelete("Finance", "EAModule = 'Problem' and " & _
			"EAModuleID = " & Field1, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' Delete associations
		Field2 = "(EAModule = 'Problem' and " & _
			"EAModuleID = " & Field1 & ") or (" & _
			"AssociatedEAModule = 'Problem' and " & _
			"AssociatedEAModuleID = " & Field1 & ")"

		' Association rows go whether the problem is the source or the target; for ID 42 the
		' filter is "(EAModule = 'Problem' and EAModuleID = 42) or (AssociatedEAModule = 'Problem'
		' and AssociatedEAModuleID = 42)".
		EA = CreateObject(Application("EAObjectsName"))
		Retval = EA.EADelete("Association", Field2, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' Delete impacted area record
		EA = CreateObject(Application("EAObjectsName"))
		Retval = EA.EADelete("ImpactedArea", "EAModule = 'Problem' and " & _
			"EAModuleID = " & Field1, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' The audit row is sent as a 256-slot array whose first six slots hold "column = value"
		' strings; EASave writes it to the Audit table with AuditID as key column.
		If Session("Auditing") = "Enabled" Then
			' Write out audit record
			Dim AuditKeys(255) As Object
			AuditKeys(0) = "ID = " & Field1
			AuditKeys(1) = "AuditField = 'Delete Problem'"
			AuditKeys(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
			AuditKeys(3) = "Action = 'Delete'"
			AuditKeys(4) = "EAModule = 'Problem'"
			' Parts are not zero-padded, so 9:07:02 is written as 9:7:2. Now() is read once for
			' all parts.
			Dim dtNow As Date = Now()
			AuditKeys(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
			EA = CreateObject(Application("EAObjectsName"))
			Retval = EA.EASave("Audit", "AuditID", AuditKeys, Session("LoginType"), Session("LoginID"), Session.SessionID)
			EA = Nothing
		End If

		EA = CreateObject(Application("EAObjectsName"))

		' Linked incidents are kept and only detached, by setting their ProblemID to NULL through
		' a raw statement.
		SQLStmt = "Update Incident Set ProblemID = NULL " & _
		 " Where ProblemID = " & ProblemID.Text
		Retval = EA.EASQL( _
			SQLStmt, _
			Session("LoginType"), _
			Session("LoginID"), _
			Session.SessionID _
			)

		EA = Nothing

		' Delete Attachment parent folder for this problem and all sub folders and files
		EA = CreateObject(Application("EAObjectsName"))
		Retval = EA.EADelete("Attachments", "EAModule = 'Problem' And EAModuleID = " & Field1, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EA = Nothing

		' The root gets "Problem42" appended when it already ends in "\", otherwise "\Problem42",
		' so both forms of the session setting give the same folder.
		AttachmentUNC = Session("AttachmentUNC")
		' From here on, errors of any kind are skipped rather than sent to the handler, so a
		' missing folder or locked file does not stop the redirect.
		On Error Resume Next

		If Right(AttachmentUNC, 1) = "\" Then
			AttachmentUNC = AttachmentUNC & "Problem" & Field1
		Else
			AttachmentUNC = AttachmentUNC & "\Problem" & Field1
		End If

		' Kill and Remove the directory. Must kill the files first.
		Kill(AttachmentUNC & "\*.*")
		' Directory.Delete removes the folder with its sub folders and files; any failure passes
		' unnoticed.
		System.IO.Directory.Delete(AttachmentUNC, True)

		' The lock keeps the timestamp and submitter session ID written as a pair; Request
		' searches query string, form, cookies and server variables for "ASP.NET_SessionID".
		Application.Lock()
		Application("ProblemDBTimestamp") = Now()
		Application("ProblemSubmitterSessionID") = Request("ASP.NET_SessionID")
		Application.UnLock()
		ClearProblem()

		' The saved grid page and record-lock ID are dropped before returning to Problem.aspx.
		Session.Remove("ProblemSearchDatagridPage")
		Session.Remove("RecordLockProblemID")

		Response.Redirect("Problem.aspx")
		Exit Sub

errorhandler:
		' Errors other than the redirect's thread abort are shown to the user, and nothing after
		' the failing step has run.
		If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)

	End Sub

	''' <summary>
	''' Cancels the delete prompt by re-enabling DeleteIncident with its localized caption and
	''' disabling both confirm buttons; trapped errors fall into an empty handler and are dropped.
	''' </summary>
	Private Sub NoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoButton.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		DeleteIncident.Text = Application.Item(Session("Language") & " Delete Problem")
		DeleteIncident.Enabled = True
		YesButton.Enabled = False
		NoButton.Enabled = False

		Exit Sub

errorhandler:
	End Sub

	''' <summary>
	''' Rebuilds StatusReason for the chosen status: a blank first item, then each non-null Reason
	''' from StatusReason rows for that status and module 'Problem', in ascending order, up to 9999
	''' rows.
	''' </summary>
	Private Sub Status_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		' Available Status Reasons are specific to each Status

		Dim Reason As Object
		Dim rs As New ADODB.Recordset
		Dim EA As Object
		Dim Status As String
		Dim Retval As Boolean

		Status = Me.Status.SelectedItem.Text

		' Populate the status reason drop down list with available reasons
		Reason = 0
		Me.StatusReason.Items.Clear()
		Me.StatusReason.Items.Add(" ")
		Me.StatusReason.Items(0).Text = " "

		' With no selected status, or a blank one, the list keeps only the blank item.
		If IsNothing(Me.Status.SelectedItem) = True Or Trim(Status) = "" Then Exit Sub

		Reason = 0
		EA = CreateObject(Application("EAObjectsName"))
		rs = EA.EAGet( _
			"StatusReason", _
			"Reason", _
			"Status = '" & Replace(Status, "'", "''") & "' AND EAModule = 'Problem'", _
			9999, _
			"Reason Asc", _
			Session("LoginType"), _
			Session("LoginID"), _
			Session.SessionID())
		EA = Nothing

		If rs.EOF = False Then
			rs.MoveFirst()
			Do Until rs.EOF
				If IsDBNull(rs.Fields("Reason").Value) = False Then
					' Reason counts added items so Items(Reason) is the one just added; index 0 is
					' the blank entry, so the first reason lands at 1, and null rows do not move
					' the counter.
					Reason = Reason + 1
					Me.StatusReason.Items.Add(rs.Fields("Reason").Value)
					Me.StatusReason.Items(Reason).Text = rs.Fields("Reason").Value
				End If
				rs.MoveNext()
			Loop
		End If
		rs.Close()
		EA = Nothing

		Exit Sub

errorhandler:
	End Sub

	''' <summary>
	''' If an error is trapped, the function returns this web server's time.
	''' </summary>
	Function GetServerTime() As Date
		If Session("Tracing") = "False" Then On Error GoTo errorhandler
		Dim EA As Object
		Dim Time As Date

		EA = CreateObject(Application("EAObjectsName"))
		' The data component's time is returned as a Date, so callers get the data tier's clock
		' rather than this server's.
		Time = EA.GetServerTime()
		EA = Nothing
		Return Time

errorhandler:
		Return Now
	End Function

	''' <summary>
	''' Disables every editing field and every action button, then leaves "True" under
	''' ProblemLocked.
	''' </summary>
	Sub LockProblem()

		FirstName.Enabled = False
		CompanyDropDownList.Enabled = False
		LastName.Enabled = False
		Phone.Enabled = False
		EMail.Enabled = False
		City.Enabled = False
		ContactID.Enabled = False
		Sequence.Enabled = False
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
		Address.Enabled = False
        State.Enabled = False
		Zip.Enabled = False

		Status.Enabled = False
		AssignedTo.Enabled = False
		AssignedToGroup.Enabled = False
		SaveIncident.Enabled = False
		DeleteIncident.Enabled = False
		CreateKnownError.Enabled = False
		ResolveRelatedIncidents.Enabled = False
		RelateIncident.Enabled = False
		PrintIncident.Enabled = False
		CreateKB.Enabled = False
		AssetDropDownList.Enabled = False
		BusinessUnit.Enabled = False
		SiteDropDown.Enabled = False
		Organization.Enabled = False
		Department.Enabled = False
		StatusReason.Enabled = False
		TargetResolutionDate.Enabled = False
		Impact.Enabled = False
		Urgency.Enabled = False
		ProblemDriver.Enabled = False
		ProblemManager.Enabled = False
		VendorName.Enabled = False
		Ticket.Enabled = False
		VendorContact.Enabled = False
		VendorPhone.Enabled = False
		VendorEmail.Enabled = False
		AssignedDate.Enabled = False
		VendorSLA.Enabled = False

		Session.Remove("ProblemLocked")
		Session.Add("ProblemLocked", "True")

	End Sub

	''' <summary>
	''' Re-enables the editing fields and Save, but Delete, known-error, resolve, relate, print and
	''' KB actions stay disabled; ProblemLocked ends as "False".
	''' </summary>
	Sub UnLockProblem()

		FirstName.Enabled = True
		CompanyDropDownList.Enabled = True
		LastName.Enabled = True
		Phone.Enabled = True
		EMail.Enabled = True
		City.Enabled = True
		ContactID.Enabled = True
		Sequence.Enabled = True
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
		Address.Enabled = True
        State.Enabled = True
		Zip.Enabled = True

		Status.Enabled = True
		AssignedTo.Enabled = True
		AssignedToGroup.Enabled = True
		SaveIncident.Enabled = True
		DeleteIncident.Enabled = False
		CreateKnownError.Enabled = False
		ResolveRelatedIncidents.Enabled = False
		RelateIncident.Enabled = False
		PrintIncident.Enabled = False
		CreateKB.Enabled = False
		AssetDropDownList.Enabled = True
		BusinessUnit.Enabled = True
		SiteDropDown.Enabled = True
		Organization.Enabled = True
		Department.Enabled = True
		StatusReason.Enabled = True
		TargetResolutionDate.Enabled = True
		Impact.Enabled = True
		Urgency.Enabled = True
		ProblemDriver.Enabled = True
		ProblemManager.Enabled = True
		VendorName.Enabled = True
		Ticket.Enabled = True
		VendorContact.Enabled = True
		VendorPhone.Enabled = True
		VendorEmail.Enabled = True
		AssignedDate.Enabled = True
		VendorSLA.Enabled = True

		Session.Remove("ProblemLocked")
		Session.Add("ProblemLocked", "False")

	End Sub

End Class
