Option Strict Off
Option Explicit On

Imports FreeTextBoxControls
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Incident
    Inherits System.Web.UI.Page

    Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesButton.Click
    
    Dim strFolder As String
    Dim success As Boolean
    Dim strWhere As String
    Dim varIncidentNumber As VariantType
    Dim bizObject As Object

    On Error GoTo ErrorHandler

	'See if pages should be traced.
	If Session( "Tracing" ) = "False" Then
		'Pages should not be traced.
	Else
		'Pages should be traced.
		Trace.Write( "Workflow/Forms/Incident", "YesButton_Click" )
	End If

	'See if the user is logged in.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	End If

	'See if the incident has a number. It should since the user should have used the
	'search screen to select the incident to update.
	If IncidentID.Text = "" Then
		Exit Sub
	End If
	
	'Make sure the user has permissions to delete this incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.CheckPermissions( Replace( Session( "LoginID"), "'", "''" ), "Delete", "Incident", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing
	If Not success Then
		DeleteIncident.Text = Application( Session( "Language" ) & " Delete Incident" )
		YesButton.Enabled = False
		NoButton.Enabled = False
		Exit Sub
	End If

	varIncidentNumber = IncidentID.Text

	'Delete the incident
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From Incident Where IncidentID = " & varIncidentNumber, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the work log entries for the incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From IncidentWorkLog Where IncidentID = " & varIncidentNumber, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the service level agreement record.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From SLAMeasurement Where EAModuleID = " & varIncidentNumber & " And EAModule = 'Incident'", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the escalation audit records for the incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From EscalationAudit Where EAModuleID = " & varIncidentNumber & " And EAModule = 'Incident'", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the notification audit records for the incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From NotificationAudit Where EAModuleID = " & varIncidentNumber & " And EAModule = 'Incident'", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the impacted areas for the incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EADelete( "ImpactedArea", "EAModule = 'Incident' and EAModuleID = " & varIncidentNumber, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the associations.
	strWhere = "(EAModule = 'Incident' and EAModuleID = " & varIncidentNumber & ")"
	strWhere = strWhere & " or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & varIncidentNumber & ")"
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EADelete( "Association", strWhere, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the access links.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EADelete( "Attribute", "EAModule = 'Incident' And EAModuleID = " & varIncidentNumber, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete any approvals.
	bizObject = CreateObject("BizClass.NET")
	success = bizObject.EADelete("Approval","EAModule = 'Incident' and EAModuleID = " & varIncidentNumber, Session("LoginType"), Session("LoginID"), Session.SessionID)
	'Unload the object.
	bizObject = Nothing

	'Delete the attachment records for the incident.
	bizObject = CreateObject( "BizClass.NET" )
	success = bizObject.EASQL( "Delete From Attachments Where EAModuleID = " & varIncidentNumber & " And EAModule = 'Incident'", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
	'Unload the object.
	bizObject = Nothing

	'Delete the attachments folder for this incident if there is one.
	'We do not use EAGetAttachments here because it is necessary
	'to delete the attachments records and the folder, even if
	'attachments are not attached to records in the system.
	strFolder = Session("AttachmentUNC")
	On Error Resume Next
	If Right( strFolder, 1 ) = "\" Then
		strFolder = strFolder & "i" & CStr(varIncidentNumber)
	Else
		strFolder = strFolder & "\i" & CStr(varIncidentNumber)
	End If
	Kill( strFolder & "\*.*" )
	RmDir( strFolder )
	'Back to the standard error handling.
	On Error GoTo ErrorHandler

	'See if we should audit.
	If Session("Auditing") = "Enabled" Then
		'Audit the update.
		Dim aryNames(255) As Object
		aryNames(0) = "ID = " & CStr(varIncidentNumber)
		aryNames(1) = "AuditField = '" & "Delete Incident" & "'"
		aryNames(2) = "AgentID = '" & Replace( Session( "LoginID"), "'", "''" ) & "'"
		aryNames(3) = "Action = 'Delete'"
		aryNames(4) = "EAModule = 'Incident'"
		Dim dtNow As Date = Now
		aryNames(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
		bizObject = CreateObject( "BizClass.NET" )
		success = bizObject.EASave("Audit", "AuditID", aryNames, Session( "LoginType" ), Session( "LoginID" ), Session.SessionID)
		'Unload the object.
		bizObject = Nothing
	End If

	'Let the app know that the incident was updated.
	Application.Lock()
	Application("IncidentDBTimestamp") = Now
	Application("IncidentSubmitterSessionID") = Request("ASP.NET_SessionID")
	Application.UnLock()

	'Navigate to the default page so nothing on the screen can be accidentally updated again.
	ClearIncident()
	Session.Remove("SearchDatagridPage")
	Session.Remove("RecordLockIncidentID")
	Response.Redirect("Incident.aspx")
	Exit Sub

ErrorHandler:

	'Check to see if the session timed out. If it did then just start
	'over by sending them back to the login page.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	Else
		'See if pages are being traced.
		If Session( "Tracing" ) = "False" Then
			'Do not redirect. Just exit.
			Exit Sub
		Else
			'Report the error.
			Response.Redirect("HandleError.aspx?FileName=Incident&Module=Incident&Routine=YesButton_Click", True)
		End If
	End If

    End Sub

	Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoButton.Click

	On Error GoTo ErrorHandler

	'See if pages should be traced.
	If Session( "Tracing" ) = "False" Then
		'Pages should not be traced.
	Else
		'Pages should be traced.
		Trace.Write( "Workflow/Forms/Incident", "NoButton_Click" )
	End If

	'See if the user is logged in.
	If Session("LoggedIn") Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	End If

	DeleteIncident.Text = Application(Session("Language") & " Delete Incident")
	DeleteIncident.Enabled = True
	YesButton.Enabled = False
	NoButton.Enabled = False

	Exit Sub

ErrorHandler:

	'Check to see if the session timed out. If it did then just start
	'over by sending them back to the login page.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	Else
		'See if pages are being traced.
		If Session("Tracing") = "False" Then
			'Do not redirect. Just exit.
			Exit Sub
		Else
			'Report the error.
			Response.Redirect("HandleError.aspx?FileName=Incident&Module=Incident&Routine=NoButton_Click", True)
		End If
	End If

    End Sub

    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
    
        Dim dsReasons As DataSet
        Dim drReason As DataRow
        Dim intID As Object = 0
        Dim bizObject As Object
        Dim success As Boolean
        Dim strStatus As String

	On Error GoTo ErrorHandler

	'See if pages should be traced.
	If Session( "Tracing" ) = "False" Then
		'Pages should not be traced.
	Else
		'Pages should be traced.
		Trace.Write( "Workflow/Forms/Incident", "Status_SelectedIndexChanged" )
	End If

	'See if the user is logged in.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	End If

	'Load the reasons associated with the status.
	strStatus = Status.SelectedItem.Text
	StatusReason.Items.Clear()
	StatusReason.Items.Add(" ")
	StatusReason.Items( 0 ).Text = " "
	If Not IsNothing(Status.SelectedItem) And Trim(strStatus) <> "" Then
		intID = 0
		bizObject = CreateObject( "BizClass.NET" )
		dsReasons = bizObject.EAGet( "StatusReason", "Reason", "Status = '" & Replace( strStatus, "'", "''" ) & "' AND EAModule = 'Incident'", 9999, "Reason Asc", Session( "LoginType" ), Session( "LoginID" ), Session.SessionID )
		If dsReasons.Tables(0).Rows.Count > 0 Then
			For Each drReason In dsReasons.Tables(0).Rows
				If Not IsDBNull( drReason( "Reason" ) ) Then
					intID = intID + 1
					StatusReason.Items.Add(drReason( "Reason" ).ToString)
					StatusReason.Items( intID ).Text = drReason( "Reason" ).ToString
				End If
			Next
		End If
		dsReasons.Dispose()
		bizObject = Nothing
	End If

	'See if we should highlight the resolution date.
	If (Status.SelectedItem.Value = "Closed") Or (Status.SelectedItem.Value = "Resolved") Then
		ResolutionDateLabel.Font.Bold = True
	End If

	Exit Sub

ErrorHandler:

	'Check to see if the session timed out. If it did then just start
	'over by sending them back to the login page.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	Else

		'See if pages are being traced.
		If Session("Tracing") = "False" Then
			'Do not redirect. Just exit.
			Exit Sub
		Else
			'Report the error.
			Response.Redirect("HandleError.aspx?FileName=Incident&Module=Incident&Routine=Status_SelectedIndexChanged", True)
		End If
	End If

    End Sub

	Public Function GetServerTime() As DateTime
	
	Dim varDate As DateTime

	On Error GoTo ErrorHandler

	'See if pages should be traced.
	If Session( "Tracing" ) = "False" Then
		'Pages should not be traced.
	Else
		'Pages should be traced.
		Trace.Write( "Workflow/Forms/Incident", "GetServerTime" )
	End If

	'Get the system date and time.
	varDate = Now()
	Return CDate(varDate)
	Exit Function

ErrorHandler:

	'Check to see if the session timed out. If it did then just start
	'over by sending them back to the login page.
	If Session( "LoggedIn" ) Is Nothing Then
		Response.Redirect( "Login.aspx?SessionTimeout=True" )
	Else

		'See if pages are being traced.
		If Session("Tracing") = "False" Then
			'Do not redirect. Just exit.
			Exit Function
		Else
			'Report the error.
			Response.Redirect("HandleError.aspx?FileName=Incident&Module=Incident&Routine=GetServerTime")
		End If
	End If

	End Function

End Class
