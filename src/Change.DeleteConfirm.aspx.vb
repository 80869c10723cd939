' Handles the Yes button on the change-delete confirmation page. After checking the session and
' the caller's Delete permission on Change, it removes the change record and the impacted area,
' approval, worklog, finance, association and attachment records this code links to it. It then
' does the same for each linked task, including that task's dependent rows and its attachment
' folder. Every step creates a fresh late-bound object by ProgID, which Option Strict Off allows.
' Each call passes a table name, a condition string built from the parsed numeric ID, and the
' session's LoginType, LoginID and SessionID. Audit rows are written only when Auditing is
' Enabled, Application timestamps are updated under a lock, and the user returns to Change.aspx.
Option Strict Off
Option Explicit On 
Imports System.Threading
Partial Class Change
    Inherits System.Web.UI.Page

    Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesButton.Click
        ' When Tracing holds anything but the string False, including an unset value, no handler
        ' is installed and runtime errors surface on the page; otherwise any error jumps to
        ' PROC_ERR and the handler ends quietly.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        Dim bizObject As Object
        Dim blnResults As Boolean
        Dim SearchString As String
        Dim strAttachmentUNC As String

        ' Redirect ends the current request, so an expired session never reaches the delete steps
        ' below.
        If Session("LoggedIn") Is Nothing Then
            'They got logged out by the timeout check in Page.Init
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' An empty ID means no change was loaded for confirmation, so the click does nothing.
        If ChangeID.Text = "" Then
            Exit Sub
        End If

        ' Parsing into a Long means only a number is ever concatenated into the condition strings
        ' below; for example, 42x fails and exits, while " 42 " parses to 42 because TryParse
        ' accepts surrounding whitespace.
        Dim ParsedChangeID As Long
        If Not Long.TryParse(ChangeID.Text, ParsedChangeID) Then
            Exit Sub
        End If

        'Check permissions
        bizObject = CreateObject("EasyAccess.biz")
        ' Quotes in the login ID are doubled for the first argument, so ab'c is sent as ab''c,
        ' while the raw ID is passed again as the caller identity. A False result disables both
        ' buttons and nothing is deleted.
        blnResults = bizObject.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        If blnResults = False Then
            YesButton.Enabled = False
            NoButton.Enabled = False
            Exit Sub
        End If

        'Delete record
        bizObject = CreateObject("EasyAccess.biz")
        ' blnResults is replaced by each call and is not read between the deletes, so every later
        ' step runs whatever this one returns.
        blnResults = bizObject.EADelete("Change", "ChangeID= " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Delete associated impacted area records
        bizObject = CreateObject("EasyAccess.biz")
        ' Dependent rows are matched by module name plus ID, which leaves rows of other modules
        ' that carry the same numeric ID untouched.
        blnResults = bizObject.EADelete("ImpactedArea", "EAModule = 'Change' and EAModuleID = " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        '***Delete associated Approval records
        bizObject = CreateObject("EasyAccess.biz")
        blnResults = bizObject.EADelete("Approval", "EAModule = 'Change' and EAModuleID = " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '***Delete associated worklog records
        bizObject = CreateObject("EasyAccess.biz")
        ' Change worklogs are matched on their own ChangeID column rather than the EAModule pair.
        blnResults = bizObject.EADelete("ChangeWorklog", "ChangeID = " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '***End delete associated records***
        '***Delete associated finance records***
        bizObject = CreateObject("EasyAccess.biz")
        blnResults = bizObject.EADelete("Finance", "EAModule = 'Change' and EAModuleID = " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '***End delete associated finance records***
        '***Delete associated association records***
        SearchString = "(EAModule = 'Change' and EAModuleID = " & ParsedChangeID & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & ParsedChangeID & ")"
        bizObject = CreateObject("EasyAccess.biz")
        ' Both directions of a link are matched, so for ID 42 rows where Change 42 is either the
        ' source or the associated side are removed.
        blnResults = bizObject.EADelete("Association", SearchString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '***End delete associated association records***

        'Add audit record
        If Session("Auditing") = "Enabled" Then
            ' Bounds 0 to 255 give 256 slots; only the first six get column = value fragments and
            ' the rest stay Nothing.
            Dim SearchArray(255) As Object
            SearchArray(0) = "ID = " & ParsedChangeID
            SearchArray(1) = "AuditField = 'Delete Change'"
            SearchArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            SearchArray(3) = "Action = 'Delete'"
            SearchArray(4) = "EAModule = 'Change'"
            Dim dtAuditNow As Date = Now()
            ' Date parts are not zero-padded, so March at 9:07:04 is written as -3- and 9:7:4 in
            ' the stored text.
            SearchArray(5) = "AuditDate = '" & Year(dtAuditNow) & "-" & Month(dtAuditNow) & "-" & Day(dtAuditNow) & " " & Hour(dtAuditNow) & ":" & Minute(dtAuditNow) & ":" & Second(dtAuditNow) & "'"
            bizObject = CreateObject("EasyAccess.biz")
            blnResults = bizObject.EASave("Audit", "AuditID", SearchArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        'End add audit record

        'Delete Attachment records
        bizObject = CreateObject("EasyAccess.biz")
        blnResults = bizObject.EADelete("Attachments", "EAModule = 'Change' And EAModuleID = " & ParsedChangeID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        strAttachmentUNC = Session("AttachmentUNC")
        'Delete actual attachments - will cause error in IIS log if none, but suppress with on error resume next
        On Error Resume Next
        ' With AttachmentUNC D:\Attach\ the folder becomes D:\Attach\Change42; without the
        ' trailing backslash one is inserted, giving the same path.
        If Right(strAttachmentUNC, 1) = "\" Then
            strAttachmentUNC = strAttachmentUNC & "Change" & ParsedChangeID
        Else
            strAttachmentUNC = strAttachmentUNC & "\Change" & ParsedChangeID
        End If
        ' Files go first because RmDir removes only an empty folder; under Resume Next a missing
        ' folder or a leftover subfolder leaves the path in place and execution continues.
        Kill(strAttachmentUNC & "\*.*")
        RmDir(strAttachmentUNC)
        'End delete attachments

        'Delete linked tasks
        Dim NewTaskID As Integer
        Dim rsTemp As New ADODB.Recordset
        Dim lookupBizObject As Object
        lookupBizObject = CreateObject("EasyAccess.biz")
        ' Resume Next from the attachment step is still in effect here, so an error from this
        ' lookup or from MoveFirst is skipped; the handler mode is restored only after MoveFirst.
        rsTemp = lookupBizObject.EAGet("Task", "TaskID", "EAModule='Change' and EAModuleID = " & ParsedChangeID, 99999, "TaskID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        With rsTemp
            .MoveFirst()
            If Session("Tracing") = "False" Then
                On Error GoTo PROC_ERR
            Else
                On Error GoTo 0
            End If
            ' Each linked task is cascaded much like the change itself; rows whose TaskID is null
            ' or not numeric are skipped, but the loop still advances.
            Do While Not .EOF
                If Not IsDBNull(rsTemp.Fields("TaskID").Value) Then
                    If IsNumeric(rsTemp.Fields("TaskID").Value) Then
                        NewTaskID = rsTemp.Fields("TaskID").Value
                        'Delete task record
                        bizObject = CreateObject("EasyAccess.biz")
                        blnResults = bizObject.EADelete("Task", "TaskID = " & CStr(NewTaskID), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing

                        '***Delete associated worklog records
                        bizObject = CreateObject("EasyAccess.biz")
                        blnResults = bizObject.EADelete("TaskWorklog", "TaskID = " & CStr(NewTaskID), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing
                        '***End delete associated records***
                        SearchString = "(EAModule = 'Task' and EAModuleID = " & CStr(NewTaskID) & ") or (AssociatedEAModule = 'Task' and AssociatedEAModuleID = " & CStr(NewTaskID) & ")"
                        bizObject = CreateObject("EasyAccess.biz")
                        blnResults = bizObject.EADelete("Association", SearchString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing

                        'Delete SLAMeasurement records
                        bizObject = CreateObject("BizClass.NET")
                        ' These three tables are cleared with literal Delete statements through a
                        ' second component, BizClass.NET, instead of EADelete.
                        blnResults = bizObject.EASQL("Delete From SLAMeasurement Where EAModuleID = " & CStr(NewTaskID) & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing

                        'Delete EscalationAudit records
                        bizObject = CreateObject("BizClass.NET")
                        blnResults = bizObject.EASQL("Delete From EscalationAudit Where EAModuleID = " & CStr(NewTaskID) & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing

                        'Delete NotificationAudit records
                        bizObject = CreateObject("BizClass.NET")
                        blnResults = bizObject.EASQL("Delete From NotificationAudit Where EAModuleID = " & CStr(NewTaskID) & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing
                        'Done with deleteing SLAMeasurement and audit records

                        'Delete attachment records
                        bizObject = CreateObject("EasyAccess.biz")
                        blnResults = bizObject.EADelete("Attachments", "EAModule = 'Task' And EAModuleID = " & CStr(NewTaskID), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing
                        strAttachmentUNC = Session("AttachmentUNC")
                        'Build the attachment folder path - suppress errors with on error resume next
                        On Error Resume Next
                        If Right(strAttachmentUNC, 1) = "\" Then
                            strAttachmentUNC = strAttachmentUNC & "Task" & CStr(NewTaskID)
                        Else
                            strAttachmentUNC = strAttachmentUNC & "\Task" & CStr(NewTaskID)
                        End If
                        ' Same folder scheme as the change, for example D:\Attach\Task7; errors
                        ' are suppressed only for these two calls, because the handler is restored
                        ' right after them.
                        Kill(strAttachmentUNC & "\*.*")
                        RmDir(strAttachmentUNC)
                        If Session("Tracing") = "False" Then
                            On Error GoTo PROC_ERR
                        Else
                            On Error GoTo 0
                        End If
                        'End delete attachments
                        'End of the deletes

                        'Add audit record
                        If Session("Auditing") = "Enabled" Then
                            ' A Dim with bounds inside the loop allocates a fresh 256-slot array
                            ' for each task, so no fragment from a previous task carries over.
                            Dim SearchArray(255) As Object
                            SearchArray(0) = "ID = " & NewTaskID
                            SearchArray(1) = "AuditField = 'Delete Task because delete of Change'"
                            SearchArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                            SearchArray(3) = "Action = 'Delete'"
                            SearchArray(4) = "EAModule = 'Task'"
                            Dim dtAuditNow As Date = Now()
                            SearchArray(5) = "AuditDate = '" & Year(dtAuditNow) & "-" & Month(dtAuditNow) & "-" & Day(dtAuditNow) & " " & Hour(dtAuditNow) & ":" & Minute(dtAuditNow) & ":" & Second(dtAuditNow) & "'"
                            bizObject = CreateObject("EasyAccess.biz")
                            blnResults = bizObject.EASave("Audit", "AuditID", SearchArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                            bizObject = Nothing
                        End If
                        'End add audit record

                        'Update the Application timestamp for task notifications
                        Application.Lock()
                        ' The lock makes the timestamp and submitter session ID change together
                        ' for other requests reading Application state. The pair is rewritten once
                        ' per deleted task, so the last task's values remain. Request looks across
                        ' query string, form, cookies and server variables for the session ID.
                        Application("TaskDBTimestamp") = Now()
                        Application("TaskSubmitterSessionID") = Request("ASP.NET_SessionID")
                        Application.UnLock()
                    End If
                End If
                .MoveNext()
            Loop
        End With
        'End of Delete linked tasks

        'Update the Application timestamp for change notifications
        Application.Lock()
        ' Written after the task loop, so the change timestamp is never earlier than any task
        ' timestamp set above.
        Application("ChangeDBTimestamp") = Now()
        Application("ChangeSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        'Reset and go back to change page
        Session.Remove("ChangeSearchDatagridPage")
        ' Clearing the saved grid page first means Change.aspx does not return to the previous
        ' search page.
        ClearChange()
        Response.Redirect("Change.aspx")
' Target of every On Error GoTo above; reaching it ends the handler with no message, and any
' deletes already made stay done.
PROC_ERR:
    End Sub

End Class
