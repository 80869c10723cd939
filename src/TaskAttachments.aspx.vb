Option Strict Off
Option Explicit On
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

''' <summary>
''' Server-side page behind the attachment screen of the task currently locked for editing. It
''' lists, uploads, opens, downloads and deletes that task's files. Every action reads the task ID
''' from Session("RecordLockTaskID"). Files live on disk under
''' Session("AttachmentUNC")\Task&lt;ID&gt;\&lt;name&gt;, and each has a database row written
''' through a late-bound business COM object. Each handler that changes the set reloads the list box
''' from that object's getAttachmentList. Deleting takes two postbacks: DeleteAttachment_Click shows
''' the Yes/No buttons, then DeleteYes_Click or DeleteNo_Click finishes or cancels it. Caption text
''' comes from Application("Item"), keyed by the session language plus the English phrase.
''' </summary>
Public Class TaskAttachments
    Inherits System.Web.UI.Page
    Protected WithEvents AttachmentList As System.Web.UI.WebControls.ListBox
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Change As System.Web.UI.WebControls.Button
    Protected WithEvents Task As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewTask As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewChange As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Streams the selected file back as a download instead of opening it in a new window the way
    ''' ShowAttachment does.
    ''' </summary>
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Guards the page, sets captions and culture, and on the first request fills the list from the
    ''' database. Later postbacks keep the list items through view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are trapped only when tracing is the string "False". With any other value, errors
        ' propagate so they can be seen while tracing. The same pattern opens most handlers below.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim ObjectReference As Object
        ' Contact logins may not manage task attachments and are sent back to their console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Clears any script message left in view state by an earlier postback, so an old popup
        ' does not show again.
        ErrorMessage.Text = ""

        Dim objList As Object
        Dim ObjectRecordset As Recordset
        Dim ArrayLength, Counter, Location As Integer
        Dim ListArray As String
        Dim ObjectID As Object
        Dim Attachment As String

        'Update Label Based on if Updating New or Existing Task
        If IsNothing(Session("RecordLockTaskID")) = False Then
            ' The lookup key is the language, a space, then the English phrase. For example,
            ' "French" gives "French Attachments for Task", and the task number is then appended.
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Attachments for Task") & " " & Session("RecordLockTaskID")
        Else
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Task Attachments")
        End If

        ' Setting LCID so that dates appear correctly
        If IsNothing(Session("LCID")) = False Then
            ' An LCID of zero is skipped, so the session keeps its current locale.
            If Session("LCID") <> 0 Then
                Me.Session.LCID = Session("LCID")
            End If
        End If

        ObjectRecordset = New ADODB.Recordset

        ' Tooltips are set only on the first request. Property changes made during Load are kept
        ' in view state for later postbacks.
        If Page.IsPostBack = False Then
            'Tool Tips
            LoadToolTip()
        End If

        'translate
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        If IsNothing(Session("RecordLockTaskID")) = False Then
            ObjectID = Session("RecordLockTaskID")
        End If

        'Check if updating a Task
        If ObjectID Is Nothing Then
            ' The message is sent as client-side VBScript that shows a MsgBox when the page
            ' renders. The list is left empty.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You are not currently updating a Task. Please go to the Search page to update a Task, or to the Task page to create a new one.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Checking License
        If ObjectID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 555-0100 or 555-0101 or visit our web site at http://www.helpdesk.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Populate Attachment List
        If Not ObjectID Is Nothing And Page.IsPostBack = False Then
            AttachmentList.Items.Clear()
            ' The business object is late-bound, so its method names and argument order are
            ' checked only at run time.
            ObjectReference = CreateObject("BeldaLia.biz")
            ObjectRecordset = ObjectReference.getAttachmentList(ObjectID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' A nonzero count, including the -1 ADO reports when a cursor cannot count, goes to
            ' the else branch. There the EOF checks handle an empty set.
            If ObjectRecordset.RecordCount = 0 Then
                ObjectRecordset.Close()
                ObjectReference = Nothing
            Else
                If Not ObjectRecordset.EOF() Then
                    ObjectRecordset.MoveFirst()
                End If
                'Start at beginning and go through entire file until end is reached
                Do Until ObjectRecordset.EOF()
                    ' The database stores the full server path, but the list shows only the bare
                    ' file name. Other handlers rebuild the path from that name.
                    Attachment = ObjectRecordset.Fields("FileName").Value
                    'Strip Path from filename
                    Location = 1
                    ' Each pass drops everything up to the first backslash. For "C:\a\b.txt",
                    ' InStr gives 3 and leaves "a\b.txt", then 2 leaves "b.txt", then 0.
                    ' Mid(...,1) returns "b.txt" unchanged and the loop stops.
                    Do Until Location = 0
                        Location = InStr(Attachment, "\")
                        Attachment = Mid(Attachment, Location + 1)
                    Loop
                    'Add row to List
                    AttachmentList.Items.Add(Attachment)
                    ObjectRecordset.MoveNext()
                Loop
                ObjectRecordset.Close()
                ObjectReference = Nothing
            End If
        End If
' Falls through on success as well. With nothing after the label, a trapped error simply ends the
' handler with whatever was set so far.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Replaces every visible caption with its entry for the session language. Page_Load calls it
    ''' on the first non-English request only.
    ''' </summary>
    Private Sub Translate()
        AttachmentLabel.Text = Application("Item")(Session("Language") & " Task Attachments")
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        Change.Text = Application("Item")(Session("Language") & " Change")
        Task.Text = Application("Item")(Session("Language") & " Task")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        Worklogs.Text = Application("Item")(Session("Language") & " Worklogs")
        AddAttachment.Text = Application("Item")(Session("Language") & " Add Attachment")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        ChangeConsole.Text = Application("Item")(Session("Language") & " Change Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        CreateNewChange.Text = Application("Item")(Session("Language") & " New Change Request")
        CreateNewTask.Text = Application("Item")(Session("Language") & " New Task Request")
        Logout.Text = Application("Item")(Session("Language") & " Logout")
        SaveToDisk.Text = Application("Item")(Session("Language") & " Save To Disk")
        ShowAttachment.Text = Application("Item")(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application("Item")(Session("Language") & " Yes")
        DeleteNo.Text = Application("Item")(Session("Language") & " No")
    End Sub

    ''' <summary>
    ''' Tooltips exist only in English. Other languages get none.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            SearchButton.ToolTip = "Click here to search through Tasks"
            Audit.ToolTip = "Click here to view the Audit log for this Task"
            Associations.ToolTip = "Click here to view the Associations for this Task"
        End If
    End Sub

    ''' <summary>
    ''' Saves the posted file into the task's folder, records it in the database, then reloads the
    ''' list from the database.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim Path, Attachment As String
        Dim Position As Integer
        Dim Added As String
        Dim AttachmentReference() As Object
        Dim ObjectReference As Object
        Dim ObjectID As Object
        Dim ObjectRecordset As Recordset
        Dim NewAttachment As String

        ' Checking if session has timed out
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'Check if updating a Task
        ObjectID = Session("RecordLockTaskID")
        If ObjectID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You must be updating a Task to save an Attachment. Please save this Task first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Checking for file
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ObjectRecordset = New ADODB.Recordset

        'Populate Filename
        Attachment = FileInput.PostedFile.FileName
        ' Some browsers post the full client path. The backslash loop removes Windows-style
        ' folders, and GetFileName then removes any remaining separators. For example,
        ' "C:\docs\plan.pdf" becomes "plan.pdf".
        NewAttachment = Attachment
        'Strip Path from filename
        Position = 1
        Do Until Position = 0
            Position = InStr(NewAttachment, "\")
            NewAttachment = Mid(NewAttachment, Position + 1)
        Loop
        NewAttachment = System.IO.Path.GetFileName(NewAttachment)
        ' These names would point at the task folder or its parent instead of a file, so they are
        ' refused.
        If NewAttachment = "" Or NewAttachment = "." Or NewAttachment = ".." Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Names rejected by IsBlockedAttachment are refused before anything is written to disk or
        ' the database.
        If IsBlockedAttachment(NewAttachment) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Create Path for file
        Path = Server.MapPath(".") 'Get Current Web directory
        ' Builds the stored path. Task 42 with "plan.pdf" gives <AttachmentUNC>\Task42\plan.pdf.
        ' Delete and download rebuild this same path from the listed name.
        Attachment = Session("AttachmentUNC") & "\Task" & ObjectID & "\" & NewAttachment
        ' Names must be unique within a task because the bare name is the only key the list keeps.
        ' Without this check, an upload would overwrite the existing file.
        If System.IO.File.Exists(Attachment) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " A file by this name is already attached to the Task. Please delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            ' The task folder is created on the first upload for that task.
            If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\Task" & ObjectID) Then
                System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Task" & ObjectID)
            End If
            'Save file
            FileInput.PostedFile.SaveAs(Attachment)
            'Save attachment in database
            ReDim AttachmentReference(5)
            ' Slots 0 to 4 hold the module, the task ID, the full path with single quotes doubled,
            ' the timestamp, and the size in bytes.
            AttachmentReference(0) = "Task"
            AttachmentReference(1) = Session("RecordLockTaskID")
            ' Doubling quotes keeps the path intact inside a quoted SQL literal. For example,
            ' O'Neil.txt is sent as O''Neil.txt.
            AttachmentReference(2) = Replace(Attachment, "'", "''")
            ' When enabled, the time comes from the business server so all clients share one
            ' clock. Otherwise the web server's clock is used.
            If Session("ServerTime") = "Enabled" Then
                AttachmentReference(3) = GetServerTime()
            Else
                AttachmentReference(3) = Now()
            End If
            ' ContentLength is the uploaded size in bytes.
            AttachmentReference(4) = FileInput.PostedFile.ContentLength
            ObjectReference = CreateObject("BeldaLia.biz")
            Added = ObjectReference.saveAttachment(AttachmentReference, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ObjectReference = Nothing
            'Populate Attachment List
            AttachmentList.Items.Clear()
            ObjectReference = CreateObject("BeldaLia.biz")
            ObjectRecordset = ObjectReference.getAttachmentList(ObjectID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Reading the list back from the database, instead of adding the new name directly,
            ' keeps the list matching what was actually stored.
            If ObjectRecordset.RecordCount = 0 Then
                ObjectRecordset.Close()
                ObjectReference = Nothing
                Exit Sub
            Else
                ObjectRecordset.MoveFirst()
                'Start at beginning and go through entire file until end is reached
                Do Until ObjectRecordset.EOF()
                    Attachment = ObjectRecordset.Fields("FileName").Value
                    'Strip Path from filename
                    Position = 1
                    Do Until Position = 0
                        Position = InStr(Attachment, "\")
                        Attachment = Mid(Attachment, Position + 1)
                    Loop
                    'Add row to List
                    AttachmentList.Items.Add(Attachment)
                    ObjectRecordset.MoveNext()
                Loop
                ObjectRecordset.Close()
                ObjectReference = Nothing
                Exit Sub
            End If
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' First step of deletion. It requires a selection, then disables itself and shows Yes and No
    ''' so the user must confirm on another postback.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'Check for Error
        If IsNothing(AttachmentList.SelectedItem) Then
            ' Nothing else changes, so the normal Delete button stays active.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The button's caption turns into the question, and the Yes and No buttons next to it
        ' answer it.
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
        DeleteYes.Visible = True
        DeleteNo.Visible = True
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels a pending delete by putting the delete button back and hiding the confirmation
    ''' buttons.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Confirmed delete. It removes the database row, then the file, then reloads the list and
    ''' restores the buttons. The selection from the first step is still posted back through view
    ''' state.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Deleted As String
        Dim ObjectID As Object
        Dim ObjectReference As Object
        Dim ObjectRecordset As Recordset
        Dim Counter As Integer
        Dim Attachment As String

        ObjectRecordset = New ADODB.Recordset
        'Delete row from database
        ObjectID = Session("RecordLockTaskID")
        ' The row is matched on module, task ID, and the full stored path. That path is rebuilt
        ' exactly as AddAttachment built it, with quotes in the name doubled to match the SQL
        ' literal.
        Attachment = "EAModule = 'Task' And EAModuleID = " & ObjectID & " and Filename = '" & Session("AttachmentUNC") & "\Task" & Session("RecordLockTaskID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"
        ObjectReference = CreateObject("BeldaLia.biz")
        Deleted = ObjectReference.EADelete("Attachments", Attachment, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ObjectReference = Nothing
        'Delete file from disk
        System.IO.File.Delete(Session("AttachmentUNC") & "\Task" & Session("RecordLockTaskID") & "\" & AttachmentList.SelectedItem.Text)
        'Get current attachment list
        AttachmentList.Items.Clear()
        ObjectReference = CreateObject("BeldaLia.biz")
        ObjectRecordset = ObjectReference.getAttachmentList(ObjectID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An empty set is already at EOF, so MoveFirst is skipped and the loop body never runs.
        If Not ObjectRecordset.EOF() Then
            ObjectRecordset.MoveFirst()
        End If
        'Start at beginning and go through entire file until end is reached
        Do Until ObjectRecordset.EOF()
            Attachment = ObjectRecordset.Fields("FileName").Value
            'Strip Path from filename
            Counter = 1
            Do Until Counter = 0
                Counter = InStr(Attachment, "\")
                Attachment = Mid(Attachment, Counter + 1)
            Loop
            'Add row to List
            AttachmentList.Items.Add(Attachment)
            ObjectRecordset.MoveNext()
        Loop
        ObjectRecordset.Close()
        ObjectReference = Nothing
        ' Runs only if everything above succeeded. After a trapped error, the confirmation buttons
        ' stay on screen.
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False
ErrorHandler:
        ' Err.Number is zero when the code falls through normally. Any trapped error is reported
        ' as a missing selection, the usual cause being a null SelectedItem.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Asks the business object for its clock. When errors are trapped, any failure falls back to
    ''' this server's Now.
    ''' </summary>
    Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim ObjectReference As Object
        ObjectReference = CreateObject("BeldaLia.biz")
        GetServerTime = ObjectReference.GetServerTime()
        ObjectReference = Nothing
        Exit Function
ErrorHandler:
        ' Reached only through the error jump, because the success path leaves with Exit Function
        ' just above.
        Return Now
    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect(Session("ConsolePage"))
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("TaskAudit.aspx")
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("TaskAssociations.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("TaskSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("TaskChange.aspx")
ErrorHandler:
    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("Task.aspx")
ErrorHandler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("TaskWorklog.aspx")
ErrorHandler:
    End Sub

    Private Sub CreateNewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewChange.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Sets the flag the Change page reads to start a blank request instead of reopening a
        ' locked one.
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
ErrorHandler:
    End Sub

    Private Sub CreateNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewTask.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Sets the flag the Task page reads to start a blank task instead of the locked one.
        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        Response.Redirect("ChangeConsole.aspx")
    End Sub

    ''' <summary>
    ''' Opens the selected file in a new browser window through its web URL, instead of streaming it
    ''' from the server.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim URL, Attachment As String
        'Check for Error
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        'Generate URL
        Attachment = Session("AttachmentSelected")
        ' The URL mirrors the disk layout under Session("AttachmentURL"). For task 42 and
        ' "plan.pdf", it is <AttachmentURL>/Task42/plan.pdf.
        URL = Session("AttachmentURL") & "/Task" & Session("RecordLockTaskID") & "/" & AttachmentList.SelectedItem.Value

        ' Written directly to the response before the page renders, so the script comes ahead of
        ' the page markup and runs as the page loads.
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes, backslashes and control characters, so the URL
        ' stays inside the single-quoted string.
        Response.Write("window.open('" & HttpUtility.JavaScriptStringEncode(URL) & "')" & vbLf)
        Response.Write("</script>" & vbLf)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Streams the selected file from the server path as a download, optionally writes an audit
    ''' row, then ends the request so no page markup follows the file bytes.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        'Saving Attachment to Disk
        Dim NameFile, ServerAttachment, ServerPath As String
        Dim ClientPath As Object
        Dim ObjectReference As Object
        Dim AuditReference As Object
        Dim ValueList() As Object
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check for Error
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        'Generate path to attachment
        ServerAttachment = Session("AttachmentURL") & "/Task" & Session("RecordLockTaskID") & "/" & AttachmentList.SelectedItem.Text
        ' Built with forward slashes. Windows file APIs accept them the same as backslashes.
        ClientPath = Session("AttachmentUNC") & "/Task" & Session("RecordLockTaskID") & "/" & AttachmentList.SelectedItem.Text
        ' Compares the last four characters in upper case. "Notes.html" is sent as plain text so
        ' the browser does not render it, while "Notes.htm" does not match and is sent as binary.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        ' Quoting the file name keeps names that contain spaces whole in the save dialog.
        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentList.SelectedItem.Text & """")

        NameFile = Path.GetFileName(ServerAttachment)

        ' ClearHeaders drops the type and disposition set above, so both are set again after the
        ' buffer is cleared.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()

        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If

        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentList.SelectedItem.Text & """")

        ' Sends the headers to the browser before the file body starts.
        Response.Flush()

        ' Streams the file straight from disk into the response without loading it through page
        ' controls.
        Response.WriteFile(ClientPath)

        If Session("Auditing") = "Enabled" Then
            ' The slots hold "column = value" fragments for the business object to build the audit
            ' row from. Only slots 0 to 7 are filled.
            ReDim ValueList(255)
            ValueList(0) = "ID = " & Session("RecordLockTaskID")
            ValueList(1) = "AuditField = 'Task Attachment'"
            ValueList(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ValueList(3) = "Action = 'Save Attachment to Disk'"
            ValueList(4) = "EAModule = 'Task'"
            Dim dtNow As Date = Now()
            ' Parts are not zero-padded, so a time of 9:07:02 is written as 9:7:2.
            ValueList(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ValueList(6) = "BeforeValue = '" & ClientPath & "'"
            ValueList(7) = "AfterValue = ''"
            AuditReference = CreateObject("BeldaLia.biz")
            ObjectReference = AuditReference.EASave("Audit", "AuditID", ValueList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            AuditReference = Nothing
        End If
        Response.Flush()
        ' Stops any further output, so the page markup cannot be appended to the downloaded file.
        ' Response.End then ends the request.
        Response.SuppressContent = True
        Response.End()
ErrorHandler:
        ' Shown only for errors trapped when tracing is "False". Every failure, not just a missing
        ' selection, gets the same prompt.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
End Class
