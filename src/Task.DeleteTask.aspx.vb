Imports System.Web.Mail
Imports System.Web.HttpApplicationState
Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Task
    Inherits System.Web.UI.Page

#Region " Delete Buttons "
    'User has clicked on the Yes delete button so delete the Task
    Private Sub YesDeleteTaskButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesDeleteTaskButton.Click
        ' When tracing is off, a trapped error jumps to ErrorHandler and ends the handler without
        ' a message, and any deletes already run stay done.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '--- Check Session Variable for Timeout
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim AttachmentPath As String
        Dim bReturn As Boolean
        Dim ID As Object

        ' An empty DBID means no task is loaded, so nothing is checked or deleted.
        If DBID.Text = "" Then Exit Sub
        '--- Get Permission of the logged in user from Session Variable
        Dim obj As Object = CreateObject("EasyAccess.biz")
        ' The quote-doubled login ID goes straight to the business object's check. A False result
        ' disables all three delete controls, so the confirmation cannot be repeated.
        bReturn = obj.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        If bReturn = False Then
            DeleteTask.Enabled = False
            YesDeleteTaskButton.Enabled = False
            NoDeleteTaskButton.Enabled = False
            Exit Sub '---- Do nothing
        End If

        ID = DBID.Text
        ' ID is joined unquoted into every filter below, so only a numeric value goes on. For
        ' example, "42" gives "TaskID = 42".
        If Not IsNumeric(ID) Then Exit Sub

        '====== Delete From Table Task===========================================
        obj = CreateObject("EasyAccess.biz")
        ' Each delete overwrites bReturn and the value is not checked, so a failed delete does not
        ' stop the ones after it.
        bReturn = obj.EADelete("Task", "TaskID = " & ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        '========================================================================

        '====== Delete From Table TaskWorklog====================================
        obj = CreateObject("EasyAccess.biz")
        bReturn = obj.EADelete("TaskWorklog", "TaskID = " & ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        '========================================================================

        Dim sWhere As String
        ' Association rows can point at the task from either side, so both column pairs are
        ' matched. For ID 42, a row goes when EAModuleID = 42 or AssociatedEAModuleID = 42, each
        ' with its module set to Task.
        sWhere = "(EAModule = 'Task' and EAModuleID = " & ID & ") or (AssociatedEAModule = 'Task' and AssociatedEAModuleID = " & ID & ")"
        obj = CreateObject("EasyAccess.biz")
        bReturn = obj.EADelete("Association", sWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        obj = CreateObject("BizClass.NET")
        ' SLA measurements, like the two audit tables below, are removed with a raw SQL statement
        ' through BizClass.NET rather than EADelete.
        bReturn = obj.EASQL("Delete From SLAMeasurement Where EAModuleID = " & ID & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)     'Delete Linked SLA by delete sql
        obj = Nothing


        '====== Delete From EscalationAudit
        obj = CreateObject("BizClass.NET")
        bReturn = obj.EASQL("Delete From EscalationAudit Where EAModuleID = " & ID & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        '====== Delete From NotificationAudit
        obj = CreateObject("BizClass.NET")
        bReturn = obj.EASQL("Delete From NotificationAudit Where EAModuleID = " & ID & " And EAModule = 'Task'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        '======= Delete the Attachments for this Task===============================
        'delete the Attachments associated with this task
        '====== Delete From Table Attachments====================================
        obj = CreateObject("EasyAccess.biz")
        ' Only attachment rows for this task's module and ID are removed.
        bReturn = obj.EADelete("Attachments", "EAModule = 'Task' And EAModuleID = " & ID, Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing

        AttachmentPath = Session("AttachmentUNC")
        ' From here on, errors are skipped instead of jumping to ErrorHandler, so the audit,
        ' timestamp and redirect steps still run.
        On Error Resume Next
        ' A separator is added only when the UNC root lacks one. For example, "X:\Att\" and
        ' "X:\Att" both lead to "X:\Att\Task42".
        If Right(AttachmentPath, 1) = "\" Then
            AttachmentPath = AttachmentPath & "Task" & ID
        Else
            AttachmentPath = AttachmentPath & "\Task" & ID
        End If
        '=========================================================================
        '====== Update table Audit================================================
        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots, but only indexes 0 to 5 are filled, each as a "Field =
            ' value" text pair for EASave.
            Dim aVals(255) As Object
            aVals(0) = "ID = " & ID
            aVals(1) = "AuditField = 'Delete Task'"
            aVals(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aVals(3) = "Action = 'Delete'"
            aVals(4) = "EAModule = 'Task'"
            'Insert Date and time of change
            Dim dtNow As Date = Now()
            ' Date parts are not zero-padded, so a time seven minutes past the hour is written
            ' with minute "7".
            aVals(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & _
                                       Day(dtNow) & " " & Hour(dtNow) & ":" & _
                                       Minute(dtNow) & ":" & Second(dtNow) & "'"

            obj = CreateObject("EasyAccess.biz")
            bReturn = obj.EASave("Audit", "AuditID", aVals, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
        End If
        ' The lock keeps the timestamp and submitter session ID changing together for other
        ' sessions reading them. The timestamp marks the latest change to task data.
        Application.Lock()
        Application("TaskDBTimestamp") = Now()
        Application("TaskSubmitterSessionID") = Request("ASP.NET_SessionID") 'Cache submitters id
        Application.UnLock()

        'Remove the "TaskSearchDatagridPage" Session Variable
        Session.Remove("TaskSearchDatagridPage")
        '======== Clear the current Task============================================
        Call ClearDirtyData()
        ' ClearDirtyData runs before ClearTask so the deleted task's pending edits are dropped
        ' before the form is emptied.
        Call ClearTask()
        '========= Take the user to the Task Search page============================
        Response.Redirect("Task.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancelling returns to the unconfirmed state. Both confirmation buttons are turned off, and
    ''' the delete button is re-enabled with its localized "Delete" label, looked up in Application
    ''' by the session language prefix.
    ''' </summary>
    Private Sub NoDeleteTaskButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoDeleteTaskButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        YesDeleteTaskButton.Enabled = False
        NoDeleteTaskButton.Enabled = False
        DeleteTask.Enabled = True
        DeleteTask.Text = Application(Session("Language") & " Delete")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This is the first step of the two-step delete. The click only checks permission and arms the
    ''' confirmation buttons, and the actual delete happens only in YesDeleteTaskButton_Click.
    ''' </summary>
    Private Sub DeleteTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTask.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '--- Check Session Variable for Timeout
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        '--- Get Permission of the logged in user from Session Variable
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change") = False Then
            ' The denial message is a localized Application string, wrapped in a client-side
            ' VBScript MsgBox titled from the session.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to Delete a Task.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        YesDeleteTaskButton.Enabled = True
        NoDeleteTaskButton.Enabled = True
        DeleteTask.Enabled = False
        ' The relabelled, disabled button acts as the "Are you sure?" prompt while Yes and No are
        ' active.
        DeleteTask.Text = Application(Session("Language") & " Are you sure?")

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This turns off both confirmation buttons but, unlike NoDeleteTaskButton_Click, leaves
    ''' DeleteTask's state and label as they are.
    ''' </summary>
    Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '--- Check Session Variable for Timeout
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        YesDeleteTaskButton.Enabled = False
        NoDeleteTaskButton.Enabled = False

        Exit Sub
ErrorHandler:
    End Sub
#End Region

    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '--- Check Session Variable for Timeout
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim ADORs As New Recordset
        Dim Obj As Object
        Dim RICount As Object = 0
        Dim sStatus As String

        sStatus = Status.SelectedItem.Text

        ' clear old Reason values and prepare for data bind
        StatusReason.Items.Clear()
        ' A single-space placeholder is kept at index 0, so the nth reason added lands at index n.
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = " "

        ' Reasons are loaded only for a non-blank status. Otherwise, the list holds just the
        ' placeholder.
        If Not IsNothing(Status.SelectedItem) And Not (Trim(sStatus) = "") Then
            RICount = 0
            Obj = CreateObject("EasyAccess.biz")
            ' Up to 9999 reasons are fetched for this status within the Task module, sorted
            ' ascending.
            ADORs = Obj.EAGet("StatusReason", "Reason", "Status = '" & Replace(sStatus, "'", "''") & "' AND EAModule = 'Task'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not ADORs.EOF Then
                ADORs.MoveFirst()
                Do While Not ADORs.EOF
                    If Not IsDBNull(ADORs.Fields("Reason").Value) Then
                        ' RICount rises only for non-null reasons, so it always matches the index
                        ' of the item just added. For example, rows A, null, B end up at indexes 1
                        ' and 2.
                        RICount = RICount + 1
                        StatusReason.Items.Add(ADORs.Fields("Reason").Value())
                        StatusReason.Items(RICount).Text = ADORs.Fields("Reason").Value()
                    End If
                    ADORs.MoveNext()
                Loop
            End If
            ADORs.Close()
            Obj = Nothing

        End If

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Any error from the redirect is ignored.
        Response.Redirect("Asset.aspx")

    End Sub

    ''' <summary>
    ''' The time comes from the business layer, not the web server clock. A trapped error leaves the
    ''' Date default as the result.
    ''' </summary>
    Public Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        GetServerTime = obj.GetServerTime
        obj = Nothing

        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' This disables the same fields that UnLockTask enables. The action buttons are left to
    ''' SetLoginView.
    ''' </summary>
    Public Sub LockTask()
        FirstName.Enabled = False
        CompanyDropDownList.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        ContactID.Enabled = False
        Duration.Enabled = False
        Summary.Enabled = False
        Priority.Enabled = False
        Priority.Enabled = False
        Version.Enabled = False
        Product.Enabled = False
        Version.Enabled = False
        Platform.Enabled = False
        Database.Enabled = False
        Address.Enabled = False
        State.Enabled = False
        Zip.Enabled = False
        Status.Enabled = False
        Duration.Enabled = False
        AssetDropDownList.Enabled = False
        BusinessUnit.Enabled = False
        TaskSite.Enabled = False
        Organization.Enabled = False
        Department.Enabled = False
        Risk.Enabled = False
        Impact.Enabled = False
        StatusReason.Enabled = False
        Sequence.Enabled = False
        CompletionDate.Enabled = False
        StartDate.Enabled = False
        CompletionType.Enabled = False
        Implementor.Enabled = False
        ImplementorGroup.Enabled = False
        ImplementorManager.Enabled = False
        SLA.Enabled = False
        ChangeRequestID.Enabled = False
    End Sub


End Class
