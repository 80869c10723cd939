Imports System.IO

Public Class ServiceRequestAttachments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It sets the session culture, translates captions and checks that a
    ''' request is locked for editing. It fills the attachment list on first load only and refreshes
    ''' the worklog count every time. The click handlers below depend on that list, because the
    ''' selected item's text is the file name they act on.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim obj As Object
        Dim FullFileName As String

        ' The handler is installed only when Tracing is exactly "False". With any other value an
        ' error propagates to ASP.NET instead of jumping silently to Cont at the end.
        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        ' If no LCID was read from login.WebDotBiz, set the LCID from the Session variable set at login.
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of zero is treated as unset, so the session keeps its current culture.
            ' A nonzero value changes how dates and numbers are formatted for the rest of the
            ' request.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Cleared on each request so a message script written on an earlier postback is not
        ' rendered again.
        ErrorMessage.Text = ""

        If Not IsPostBack Then
            ' Tooltips are set on first load only, and later postbacks keep them through view
            ' state.
            LoadTooltip()
        End If

        If Session("Language") <> "English" Then
            ' Must run before the worklog count below, because it sets Worklog.Text and the count
            ' has to overwrite that caption.
            Translate()
        End If

        Dim vt_RecordID As VariantType
        Dim AttachmentRecordset As ADODB.Recordset = New ADODB.Recordset
        ' CType of an empty session entry yields 0, so the null test that follows checks the
        ' session value itself rather than this converted ID.
        vt_RecordID = CType(Session("RecordLockServiceRequestID"), Integer)

        If IsNothing(Session("RecordLockServiceRequestID")) Then
            ' Messages are looked up in Application state under the key "<Language> <English
            ' text>" and wrapped in a VBScript MsgBox block that the label renders into the page.
            ' Exit Sub leaves the list and worklog label unfilled.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You are not currently updating an Incident. Please go to the Search page to update an Incident, or the Incident page to create a new one.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An ID of -1 in the session signals an expired server license, as the message shows, and
        ' nothing else on the page is loaded.
        If vt_RecordID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        AttachmentLabel.Text = Application(Session("Language") & " Attachments for Request") & " " & Session("RecordLockServiceRequestID")

        ' Only populate attachment list once, not after every click
        If Not IsNothing(vt_RecordID) And Not Page.IsPostBack Then

            ' Populate the list of attachments
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

                ' Cleared before filling so entries are never doubled.
                AttachmentList.Items.Clear()

                obj = CreateObject("EasyAccess.biz")

                ' The COM object returns an ADO recordset of attachment rows for this ID and
                ' module. As in every call to it on this page, the login type, login ID and
                ' session ID are passed along.
                AttachmentRecordset = obj.getAttachmentList(vt_RecordID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' With no rows the recordset is closed at once and the list stays empty.
                If AttachmentRecordset.RecordCount = 0 Then

                    AttachmentRecordset.Close()
                    obj = Nothing

                Else

                    ' Guarded by EOF so an empty recordset never raises an error on MoveFirst.
                    If Not AttachmentRecordset.EOF Then AttachmentRecordset.MoveFirst()

                    Do While Not AttachmentRecordset.EOF

                        ' FileName holds the full stored path as written by AddAttachment_Click,
                        ' so only its last segment is shown.
                        FullFileName = AttachmentRecordset.Fields("FileName").Value

                        ' Get the file name without the path
                        i = 1
                        While i

                            ' For "X:\att\i42\a.txt", i is 3 and leaves "att\i42\a.txt", then
                            ' "i42\a.txt", then "a.txt". There InStr returns 0, Mid from position
                            ' 1 keeps "a.txt" whole, and the loop ends on i = 0.
                            i = InStr(FullFileName, "\")

                            FullFileName = Mid(FullFileName, i + 1)

                        End While

                        ' The bare name becomes the item text that ShowAttachment, DeleteYes and
                        ' SaveAttachmentToDisk later join back onto the record's folder.
                        AttachmentList.Items.Add(FullFileName)
                        AttachmentRecordset.MoveNext()

                    Loop

                    AttachmentRecordset.Close()
                    obj = Nothing

                End If

            End If

            ' Same steps as the Incident block but with module "Change". The two type strings
            ' differ, so at most one block fills the list.
            If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

                AttachmentList.Items.Clear()

                obj = CreateObject("EasyAccess.biz")

                AttachmentRecordset = obj.getAttachmentList(vt_RecordID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If AttachmentRecordset.RecordCount = 0 Then

                    AttachmentRecordset.Close()
                    obj = Nothing

                Else

                    If Not AttachmentRecordset.EOF Then AttachmentRecordset.MoveFirst()

                    Do While Not AttachmentRecordset.EOF

                        FullFileName = AttachmentRecordset.Fields("FileName").Value

                        ' Get the file name without the path
                        i = 1
                        While i

                            i = InStr(FullFileName, "\")

                            FullFileName = Mid(FullFileName, i + 1)

                        End While

                        AttachmentList.Items.Add(FullFileName)
                        AttachmentRecordset.MoveNext()

                    Loop

                    AttachmentRecordset.Close()
                    obj = Nothing

                End If

            End If

        End If


        ' Show Number of Worklog
        Dim WorklogRecord As ADODB.Recordset
        ' Unlike the attachment list, the worklog count is queried on every request, postbacks
        ' included.
        WorklogRecord = New ADODB.Recordset

        obj = CreateObject("EasyAccess.biz")

        ' Any type other than "Incident Request" falls to the Change worklog table, so "Change
        ' Request" is not tested here.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            ' Only the Incident condition also requires WorklogID < 0. The session ID is appended
            ' directly into the condition text, and both calls pass 999 and the same ordering.
            WorklogRecord = obj.EAGet("IncidentWorkLog", "IncidentID", _
            "WorklogID < 0 and IncidentID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            WorklogRecord = obj.EAGet("ChangeWorkLog", "ChangeID", _
            "ChangeID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' With no rows the label keeps the caption from Translate or the page markup, with its
        ' default styling.
        If WorklogRecord.RecordCount > 0 Then
            Worklog.ForeColor = Drawing.Color.DarkBlue
            Worklog.Font.Bold = True
            ' One row gives "1 Worklog" and three give "3 Worklogs", with the word looked up
            ' through the language key.
            If WorklogRecord.RecordCount = 1 Then
                Worklog.Text = CStr(WorklogRecord.RecordCount) & " " & Application(Session("Language") & " Worklog")
            Else
                Worklog.Text = CStr(WorklogRecord.RecordCount) & " " & Application(Session("Language") & " Worklogs")
            End If
        End If

        ' The recordset and COM reference are released on every request that gets this far without
        ' an error.
        WorklogRecord.Close()
        obj = Nothing

' Jump target for the handler set at the top. An error anywhere above ends the page logic with no
' message shown.
Cont:
    End Sub

    ''' <summary>
    ''' Sets English tooltips only. For other languages this method leaves the buttons without a
    ''' tooltip.
    ''' </summary>
    Private Sub LoadTooltip()

        If Session("Language") = "English" Then
            Me.DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            Me.DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            Me.AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            Me.DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            Me.ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
        End If

    End Sub

    ''' <summary>
    ''' Replaces each caption with its Application-state translation, keyed as "&lt;Language&gt;
    ''' &lt;English text&gt;". Page_Load calls it on every request when the language is not English.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application(Session("Language") & " Search")
        IncidentButton.Text = Application(Session("Language") & " Incident")
        ' Page_Load overwrites this caption with the worklog count when at least one worklog
        ' exists.
        Worklog.Text = Application(Session("Language") & " Worklogs")
        AttachmentsButton.Text = Application(Session("Language") & " Attachments")
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application(Session("Language") & " Yes")
        DeleteNo.Text = Application(Session("Language") & " No")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        LinkButton3.Text = Application(Session("Language") & " Start New Incident")
        Logout.Text = Application(Session("Language") & " Logout")
        AddAttachment.Text = Application(Session("Language") & " Add Attachment")
        SaveAttachmentToDisk.Text = Application(Session("Language") & " Save to Disk")

    End Sub


    ''' <summary>
    ''' Saves the uploaded file into the record's attachment folder, stores a row for it through the
    ''' COM object and rebuilds the list. The Incident and Change branches differ in folder prefix
    ''' and module name, and only the Incident branch writes an audit row.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim InputAttachmentPath As String
        Dim OutputAttachmentPath As String
        Dim FullFileName As String
        Dim AttachmentRecordset As ADODB.Recordset
        Dim i As Integer
        Dim vt_RecordID As VariantType
        Dim obj As Object
        Dim obj1 As Object
        Dim obj2 As Object
        Dim ErrorNum As String
        Dim Parameters() As Object

        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        ' Redirects with SessionTimeout=True before any other work when the LoggedIn session entry
        ' is missing.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

            ' Add Attachments
            vt_RecordID = CType(Session("RecordLockServiceRequestID"), Integer)

            If IsNothing(Session("RecordLockServiceRequestID")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You are not currently updating an Incident. Please go to the Search page to update an Incident, or the Incident page to create a new one.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If

            ' An empty posted name means no file was chosen in the Browse box.
            If FileInput.PostedFile.FileName = "" Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If

            AttachmentRecordset = New ADODB.Recordset

            ' The posted name can include the client's full path, so it is reduced to its last
            ' segment before use.
            FullFileName = FileInput.PostedFile.FileName

            ' Get the file name without the path
            i = 1
            While i
                ' Find the first \
                i = InStr(FullFileName, "\")

                ' Get everything to the right of the \
                FullFileName = Mid(FullFileName, i + 1)

            End While
            ' GetFileName also drops anything before a forward slash, which the backslash loop
            ' leaves in place.
            FullFileName = Path.GetFileName(FullFileName)
            ' The check runs on the bare name before the folder is created or any bytes are
            ' written.
            If IsBlockedAttachment(FullFileName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            InputAttachmentPath = Server.MapPath(".")

            ' The layout is <AttachmentUNC>\i<ID>\<name>, so ID 42 and "report.pdf" give
            ' <AttachmentUNC>\i42\report.pdf.
            OutputAttachmentPath = Session("AttachmentUNC") & "\i" & vt_RecordID & "\" & FullFileName

            ' Check if the file is already attached
            If File.Exists(OutputAttachmentPath) Then
                ' Existing files are never overwritten, so the user must delete the old one first.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  A file by this name is already attached to the Incident. Please delete the original before adding this new file of the same name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If

            ' If Attachment directory doesn't exist, create it

            If Not Directory.Exists(Session("AttachmentUNC") & "\i" & vt_RecordID) Then

                ' The record's folder is created on the first upload, and CreateDirectory also
                ' creates any missing parent folders.
                InputAttachmentPath = Session("AttachmentUNC") & "\i" & vt_RecordID
                Directory.CreateDirectory(InputAttachmentPath)

            End If

            ' Copy the file to the Attachments directory

            FileInput.PostedFile.SaveAs(OutputAttachmentPath)

            ' An upper bound of 5 gives six slots. Slots 0 to 4 carry the module, record ID,
            ' stored path, timestamp and size, and slot 5 stays Nothing.
            Dim arrParams() As Object = New Object(5) {}
            arrParams(0) = "Incident"
            arrParams(1) = Session("RecordLockServiceRequestID")
            ' Single quotes are doubled, the same escaping used for quoted values in the query and
            ' audit strings on this page.
            arrParams(2) = Replace(OutputAttachmentPath, "'", "''")

            ' With ServerTime enabled the time comes from the COM object through GetServerTime,
            ' otherwise from this web server's clock.
            If Session("ServerTime") = "Enabled" Then
                arrParams(3) = GetServerTime()
            Else
                arrParams(3) = Now
            End If

            ' Size of the uploaded content in bytes.
            arrParams(4) = FileInput.PostedFile.ContentLength

            obj = CreateObject("EasyAccess.biz")
            ErrorNum = obj.saveAttachment(arrParams, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            ' Show the new list of attachments
            AttachmentList.Items.Clear()

            obj1 = CreateObject("EasyAccess.biz")
            AttachmentRecordset = obj1.getAttachmentList(vt_RecordID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Leaving here with no rows also skips the audit entry below.
            If AttachmentRecordset.RecordCount = 0 Then

                AttachmentRecordset.Close()
                obj1 = Nothing
                Exit Sub

            End If

            ' No EOF guard is needed because RecordCount was just checked to be nonzero.
            AttachmentRecordset.MoveFirst()

            Do While Not AttachmentRecordset.EOF

                FullFileName = AttachmentRecordset.Fields("FileName").Value

                i = 1
                While i

                    i = InStr(FullFileName, "\")

                    FullFileName = Mid(FullFileName, i + 1)

                End While

                AttachmentList.Items.Add(FullFileName)
                AttachmentRecordset.MoveNext()

            Loop

            AttachmentRecordset.Close()
            obj1 = Nothing

            ' Audit
            If Session("Auditing") = "Enabled" Then
                ' 256 slots are allocated but only 0 to 7 are filled, each with a "Column = value"
                ' fragment passed to EASave.
                ReDim Parameters(255)
                Parameters(0) = "ID = " & Session("RecordLockServiceRequestID")
                Parameters(1) = "AuditField = 'Incident Attachment'"
                Parameters(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Parameters(3) = "Action = 'Add Attachment'"
                Parameters(4) = "EAModule = 'Incident'"
                Dim dtNow As Date = Now()
                ' The parts are not zero padded, so a time of 9:07:03 is written as 9:7:3. This
                ' always uses the web server's clock, even when ServerTime is enabled.
                Parameters(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                ' For an add, BeforeValue records the stored path and AfterValue is left empty.
                Parameters(6) = "BeforeValue = '" & Replace(OutputAttachmentPath, "'", "''") & "'"
                Parameters(7) = "AfterValue = ''"

                obj2 = CreateObject("EasyAccess.biz")
                ErrorNum = obj2.EASave("Audit", "AuditID", Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj2 = Nothing

            End If


        End If

        ' A separate If rather than ElseIf, so the test still runs after the Incident block, but
        ' no type can match both strings.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then


            ' Add Attachments
            Dim ChangeID As Object
            ' Kept as Object without conversion, so folder names and calls use the session value
            ' exactly as stored.
            ChangeID = Session("RecordLockServiceRequestID")

            ' Nothing here means no record is locked, and the message asks the user to save the
            ' Change first.
            If ChangeID Is Nothing Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating a Change in order to save an Attachment. Please save this Change first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If FileInput.PostedFile.FileName = "" Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If

            AttachmentRecordset = New ADODB.Recordset

            FullFileName = FileInput.PostedFile.FileName

            ' Get the file name without the path
            i = 1
            While i
                ' Find the first \
                i = InStr(FullFileName, "\")
                ' Get everything to the right of the \
                FullFileName = Mid(FullFileName, i + 1)
            End While
            FullFileName = Path.GetFileName(FullFileName)

            If IsBlockedAttachment(FullFileName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            InputAttachmentPath = Server.MapPath(".")

            ' The layout is <AttachmentUNC>\Change<ID>\<name>, so Change and Incident files with
            ' the same ID go to different folders.
            OutputAttachmentPath = Session("AttachmentUNC") & "\Change" & ChangeID & "\" & FullFileName

            ' Check if the file is already attached
            If File.Exists(OutputAttachmentPath) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " A file by this name is already attached to the Change. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If


            ' If Attachment directory doesn't exist, create it
            If Not Directory.Exists(Session("AttachmentUNC") & "\Change" & ChangeID) Then
                Directory.CreateDirectory(Session("AttachmentUNC") & "\Change" & ChangeID)
            End If

            ' Copy the file to the Attachments directory
            FileInput.PostedFile.SaveAs(OutputAttachmentPath)

            Dim arrParams() As Object = New Object(5) {}
            arrParams(0) = "Change"
            arrParams(1) = Session("RecordLockServiceRequestID")
            arrParams(2) = Replace(OutputAttachmentPath, "'", "''")

            If Session("ServerTime") = "Enabled" Then
                arrParams(3) = GetServerTime()
            Else
                arrParams(3) = Now
            End If

            arrParams(4) = FileInput.PostedFile.ContentLength

            obj = CreateObject("EasyAccess.biz")
            ErrorNum = obj.saveAttachment(arrParams, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            ' Show the new list of attachments
            AttachmentList.Items.Clear()

            obj1 = CreateObject("EasyAccess.biz")
            ' Passes ChangeID, the raw session value, where the Incident branch passes the
            ' integer-converted ID.
            AttachmentRecordset = obj1.getAttachmentList(ChangeID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If AttachmentRecordset.RecordCount = 0 Then

                AttachmentRecordset.Close()
                obj1 = Nothing
                Exit Sub

            End If

            AttachmentRecordset.MoveFirst()

            Do While Not AttachmentRecordset.EOF

                FullFileName = AttachmentRecordset.Fields("FileName").Value

                ' Get the file name without the path
                i = 1
                While i
                    ' Find the first \
                    i = InStr(FullFileName, "\")
                    ' Get everything to the right of the \
                    FullFileName = Mid(FullFileName, i + 1)
                End While

                AttachmentList.Items.Add(FullFileName)
                AttachmentRecordset.MoveNext()

            Loop

            AttachmentRecordset.Close()
            obj1 = Nothing

        End If

' Errors caught by the handler land here with no message shown.
Cont:
    End Sub


    ''' <summary>
    ''' Opens the selected attachment in a new browser window by writing a script that points at its
    ''' URL under AttachmentURL. The file is served from that URL, not streamed by this page.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        Dim InputAttachmentPath As String

        ' When active, errors jump to Cont, where a nonzero Err.Number shows the generic selection
        ' message.
        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Exit if not logged in

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

            ' The URL uses forward slashes and the same i<ID> folder name that AddAttachment_Click
            ' writes on disk.
            InputAttachmentPath = Session("AttachmentURL") & "/i" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text

            ' Backslashes are doubled first so that the backslash later added before each quote is
            ' not doubled too. "O'Neil.doc" becomes "O\'Neil.doc" inside the single-quoted script
            ' string.
            InputAttachmentPath = Replace(Replace(InputAttachmentPath, "\", "\\"), "'", "\'")
            ' Written directly to the response, so the script lands ahead of the rendered page
            ' markup.
            Response.Write("<script language='JavaScript'>" & vbLf)

            Response.Write("window.open('" & InputAttachmentPath & "')" & vbLf)

            Response.Write("</script>" & vbLf)

        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

            InputAttachmentPath = Session("AttachmentURL") & "/Change" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text

            InputAttachmentPath = Replace(Replace(InputAttachmentPath, "\", "\\"), "'", "\'")
            Response.Write("<script language='JavaScript'>" & vbLf)

            Response.Write("window.open('" & InputAttachmentPath & "')" & vbLf)

            Response.Write("</script>" & vbLf)

        End If
Cont:
        ' Err.Number is nonzero only when the handler caught an error.
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' First step of a two-step delete. It only switches the controls into a confirm state, and
    ''' DeleteYes_Click or DeleteNo_Click finishes it.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Exit if not logged in

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The button is disabled while confirming so it cannot be pressed again, and Yes and No
        ' are shown in its place.
        DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Visible = True
        DeleteNo.Visible = True
Cont:
    End Sub

    ''' <summary>
    ''' Leaves the confirm state and restores the Delete button without deleting anything.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        ' Unlike the other handlers, this one installs the handler whatever the Tracing setting
        ' is.
        On Error GoTo Cont

        ' Exit if not logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Resets to the literal English caption, whereas DeleteYes_Click restores the translated
        ' caption.
        DeleteAttachment.Text = "Delete Attachment"
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False
Cont:

    End Sub

    ''' <summary>
    ''' Removes the selected attachment's database row through EADelete, then its file on disk. It
    ''' then rebuilds the list and leaves the confirm state.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim AttachmentRecordset As ADODB.Recordset
        Dim Query As String
        Dim i As Integer
        Dim obj As Object
        Dim vt_RecordID As VariantType
        Dim obj0 As Object
        Dim ErrorNum As String

        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Exit if not logged in

        ' Delete Attachments
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

            AttachmentRecordset = New ADODB.Recordset

            vt_RecordID = CType(Session("RecordLockServiceRequestID"), Integer)

            ' The joined path must resolve inside the record's folder. A selected name such as
            ' "..\x.txt" resolves to the parent folder and is refused before anything is deleted.
            If Not IsInsideFolder(Session("AttachmentUNC") & "\i" & Session("RecordLockServiceRequestID"), Session("AttachmentUNC") & "\i" & Session("RecordLockServiceRequestID") & "\" & AttachmentList.SelectedItem.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' The stored Filename is rebuilt in the same layout AddAttachment_Click saved, with
            ' quotes in the name doubled for the query text.
            Query = "EAModule = 'Incident' And Filename = '" & Session("AttachmentUNC") & "\i" & Session("RecordLockServiceRequestID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

            obj = CreateObject("EasyAccess.biz")
            ' The row is removed before the file. If File.Delete then fails under the handler, the
            ' list refresh and the control reset below are skipped.
            ErrorNum = obj.EADelete("Attachments", Query, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            ' Delete attachment from disk
            File.Delete(Session("AttachmentUNC") & "\i" & Session("RecordLockServiceRequestID") & "\" & AttachmentList.SelectedItem.Text)

            ' Show the new list of attachments
            AttachmentList.Items.Clear()

            obj = CreateObject("EasyAccess.biz")
            AttachmentRecordset = obj.getAttachmentList(vt_RecordID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' No RecordCount check here, because an empty recordset simply skips the loop through
            ' EOF.
            If Not AttachmentRecordset.EOF Then AttachmentRecordset.MoveFirst()

            Do While Not AttachmentRecordset.EOF

                Dim FullFileName As String

                FullFileName = AttachmentRecordset.Fields("FileName").Value

                ' Get the file name without the path
                i = 1
                While i
                    ' Find the first \
                    i = InStr(FullFileName, "\")

                    ' Get everything to the right of the \
                    FullFileName = Mid(FullFileName, i + 1)
                End While

                AttachmentList.Items.Add(FullFileName)
                AttachmentRecordset.MoveNext()

            Loop

            AttachmentRecordset.Close()
            obj = Nothing

        End If

        ' Delete Attachments
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

            Dim ChangeID As Object

            AttachmentRecordset = New ADODB.Recordset

            ChangeID = Session("RecordLockServiceRequestID")

            ' Both paths must pass: one built from RecordLockChangeID and one from
            ' RecordLockServiceRequestID. Failing either refuses the delete.
            If Not IsInsideFolder(Session("AttachmentUNC") & "\Change" & Session("RecordLockChangeID"), Session("AttachmentUNC") & "\Change" & Session("RecordLockChangeID") & "\" & AttachmentList.SelectedItem.Text) _
                Or Not IsInsideFolder(Session("AttachmentUNC") & "\Change" & Session("RecordLockServiceRequestID"), Session("AttachmentUNC") & "\Change" & Session("RecordLockServiceRequestID") & "\" & AttachmentList.SelectedItem.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' Uses RecordLockServiceRequestID for the folder, matching how AddAttachment_Click
            ' stored Change paths.
            Query = "EAModule = 'Change' And Filename = '" & Session("AttachmentUNC") & "\Change" & Session("RecordLockServiceRequestID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

            obj0 = CreateObject("EasyAccess.biz")
            ErrorNum = obj0.EADelete("Attachments", Query, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj0 = Nothing

            ' Delete attachment from disk
            File.Delete(Session("AttachmentUNC") & "\Change" & Session("RecordLockServiceRequestID") & "\" & AttachmentList.SelectedItem.Text)

            ' Show the new list of attachments
            AttachmentList.Items.Clear()

            obj0 = CreateObject("EasyAccess.biz")
            AttachmentRecordset = obj0.getAttachmentList(ChangeID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not AttachmentRecordset.EOF Then AttachmentRecordset.MoveFirst()
            Do While Not AttachmentRecordset.EOF


                Dim FullFileName As String

                FullFileName = AttachmentRecordset.Fields("FileName").Value

                ' Get the file name without the path
                i = 1
                While i
                    ' Find the first \
                    i = InStr(FullFileName, "\")

                    ' Get everything to the right of the \
                    FullFileName = Mid(FullFileName, i + 1)
                End While

                AttachmentList.Items.Add(FullFileName)
                AttachmentRecordset.MoveNext()

            Loop

            AttachmentRecordset.Close()
            obj0 = Nothing

        End If

        ' Reached only when no error occurred. An error jumps past this reset, and the confirm
        ' buttons stay visible.
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False

Cont:
        ' Any caught error shows the selection message, including the one raised when no item is
        ' selected and SelectedItem.Text is read.
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "  Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        ' Abandon discards every session value, so the next request arrives without LoggedIn.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Cont:

    End Sub

    ''' <summary>
    ''' Returns the time reported by the COM object. When the handler is active and that call fails,
    ''' the web server's clock is returned instead.
    ''' </summary>
    Function GetServerTime() As Date

        Dim obj As Object
        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        obj = CreateObject("EasyAccess.biz")
        ' Assigning to the function name sets the return value, and Exit Function keeps the
        ' fallback at Cont from running.
        GetServerTime = obj.GetServerTime()
        obj = Nothing
        Exit Function
Cont:
        Return Now

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' The target page is read from the session.
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click

        Response.Redirect("ServiceRequestWorklog.aspx")

    End Sub


    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click

        Response.Redirect("ServiceRequest.aspx")

    End Sub


    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        ' Contact and LDAP-Contact logins go to the contact profile page, and every other login
        ' type to the general profile page.
        If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        Session.Remove("OpenIncidentRedirect")
        ' Remove followed by Add leaves the flag at "True" whatever it held before.
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("ServiceRequestSearch.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        Session.Remove("StartNewIncident")
        ' As with the search link, the flag ends up "True" regardless of its earlier value.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("ServiceRequest.aspx")

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        Response.Redirect("ServiceRequestSearch.aspx")

    End Sub

    ''' <summary>
    ''' Streams the selected file back as a download, writing it from the UNC folder into the
    ''' response. It records an audit row when auditing is enabled, then ends the response.
    ''' </summary>
    Private Sub SaveAttachmentToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttachmentToDisk.Click

        Dim InputAttachmentPath As String
        Dim OutputAttachmentPath As Object
        Dim FileName As String
        Dim obj1 As Object
        Dim obj2 As Object
        Dim Parameters() As Object
        Dim ErrorNum As Object

        If Session("Tracing") = "False" Then
            On Error GoTo Cont
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Exit if not logged in

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then


            InputAttachmentPath = Session("AttachmentURL") & "/i" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text
            ' Built with forward slashes. Path.GetFullPath on Windows turns them into backslashes,
            ' so the folder check below still compares like with like.
            OutputAttachmentPath = Session("AttachmentUNC") & "/i" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text

            If Not IsInsideFolder(Session("AttachmentUNC") & "/i" & Session("RecordLockServiceRequestID"), OutputAttachmentPath) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            'write the file to the response

            If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
                ' Only names whose last four characters are "HTML", in any case, are sent as
                ' text/plain. "page.html" matches, but "page.htm" ends in ".HTM" and is sent as
                ' application/octet-stream.
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If

            ' The "attachment" disposition makes the browser save rather than display the file,
            ' under the list item's name.
            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

            FileName = System.IO.Path.GetFileName(InputAttachmentPath)

            ' Clearing removes the headers and content added so far, which is why the type and
            ' disposition are set a second time below.
            Response.ClearHeaders()
            Response.ClearContent()
            Response.Clear()

            If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If

            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
            ' This first Flush sends the headers before any file bytes.
            Response.Flush()

            ' The bytes are read from the UNC path, not from AttachmentURL.
            Response.WriteFile(OutputAttachmentPath)
            ' SuppressContent keeps the page's own markup from being appended after the file
            ' bytes.
            Response.Flush() : Response.SuppressContent = True

            ' Audit
            If Session("Auditing") = "Enabled" Then
                ReDim Parameters(255)
                Parameters(0) = "ID = " & Session("RecordLockServiceRequestID")
                Parameters(1) = "AuditField = 'Incident Attachment'"
                Parameters(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Parameters(3) = "Action = 'Save Attachment to Disk'"
                Parameters(4) = "EAModule = 'Incident'"
                Dim dtNow As Date = Now()
                Parameters(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                Parameters(6) = "BeforeValue = '" & Replace(OutputAttachmentPath, "'", "''") & "'"
                Parameters(7) = "AfterValue = ''"

                obj1 = CreateObject("EasyAccess.biz")
                ErrorNum = obj1.EASave("Audit", "AuditID", Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj1 = Nothing

            End If

            ' Response.End stops page processing, and the audit row is written before it so the
            ' download is recorded.
            Response.End()


        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then


            InputAttachmentPath = Session("AttachmentURL") & "/Change" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text
            OutputAttachmentPath = Session("AttachmentUNC") & "/Change" & Session("RecordLockServiceRequestID") & "/" & AttachmentList.SelectedItem.Text

            ' The same containment check as the Incident branch, against the Change<ID> folder.
            If Not IsInsideFolder(Session("AttachmentUNC") & "/Change" & Session("RecordLockServiceRequestID"), OutputAttachmentPath) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            'write the file to the response

            If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If

            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

            FileName = System.IO.Path.GetFileName(InputAttachmentPath)

            Response.ClearHeaders()
            Response.ClearContent()
            Response.Clear()

            If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
                Response.ContentType = "text/plain"
            Else
                Response.ContentType = "application/octet-stream"
            End If

            Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
            Response.Flush()

            Response.WriteFile(OutputAttachmentPath)
            Response.Flush() : Response.SuppressContent = True

            ' Audit
            If Session("Auditing") = "Enabled" Then
                ReDim Parameters(255)
                Parameters(0) = "ID = " & Session("RecordLockServiceRequestID")
                Parameters(1) = "AuditField = 'Change Attachment'"
                Parameters(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Parameters(3) = "Action = 'Save Attachment to Disk'"
                Parameters(4) = "EAModule = 'Change'"
                Dim dtNow As Date = Now()
                Parameters(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                Parameters(6) = "BeforeValue = '" & Replace(OutputAttachmentPath, "'", "''") & "'"
                Parameters(7) = "AfterValue = ''"

                obj2 = CreateObject("EasyAccess.biz")
                ErrorNum = obj2.EASave("Audit", "AuditID", Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj2 = Nothing

            End If

            Response.End()


        End If

' A nonzero Err.Number here means the handler caught an error, and the Save to Disk message is
' shown.
Cont:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")
    End Sub


    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Returns True only when filePath, once resolved to an absolute path, lies inside folder.
    ''' Segments such as ".." are resolved before the comparison.
    ''' </summary>
    Private Function IsInsideFolder(ByVal folder As String, ByVal filePath As String) As Boolean

        ' Exactly one trailing separator is forced onto the base. For folder "X:\att\i42" the base
        ' becomes "X:\att\i42\", so a file in the sibling folder "X:\att\i420" does not match on
        ' prefix alone.
        Dim basePath As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' The comparison ignores case, as Windows file names do. GetFullPath throws on an invalid
        ' path, which the caller's handler catches when it is active.
        Return Path.GetFullPath(filePath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)

    End Function

End Class
