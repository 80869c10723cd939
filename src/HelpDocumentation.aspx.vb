Imports System.Web.UI.WebControls

Public Class HelpDocumentation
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors jump to PROC_EXIT only when the session's Tracing value is "False"; in any other
        ' case they are raised as normal. Every handler below uses the same switch.
        Dim gobjRecordset As ADODB.Recordset
        Dim gobjEasyAccess As Object

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        ErrorMessage.Text = ""

        ' Labels are translated by looking up an application-level entry keyed by the session
        ' language, a space and the English text.
        AttachmentLabel.Text = Application(Session("Language") & " Help Documentation Library")

        ' A missing or zero LCID leaves the session's locale as it is; any other value sets it,
        ' which changes how dates and numbers are formatted.
        If Not (IsNothing(Session("LCID"))) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        gobjRecordset = New ADODB.Recordset

        ' Tooltips and translated captions are set only on the first request, because view state
        ' carries control text across postbacks.
        If Not (Page.IsPostBack) Then
            LoadToolTip()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' The page index must be restored before BindData, so the bind shows the page last chosen
        ' in DataGrid1_Paged.
        If Not (IsNothing(Session("HelpDocumentationPageIndex"))) Then
            DataGrid1.CurrentPageIndex = Session("HelpDocumentationPageIndex")
        End If

        BindData()

        ' The highlight is applied after BindData, since SelectedItem exists only once the grid
        ' has rows. The session value is the row's index within the current page, set in
        ' DataGrid1_Click.
        If Not (IsNothing(Session("HighlightedHelpDocument"))) Then
            DataGrid1.SelectedIndex = Session("HighlightedHelpDocument")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

PROC_EXIT:

    End Sub

    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim gstrAttachmentPath As String

        Dim gobjRecordset As ADODB.Recordset
        Dim gobjEasyAccess As Object

        ' A timed-out session has no LoggedIn value, so the user is sent to the login page before
        ' any file is touched.
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The posted file name is empty when no file was chosen in the Browse box.
        If FileInput.PostedFile.FileName = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a file to attach by clicking on the Browse button. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            GoTo PROC_EXIT

        End If

        Dim gstrSourceFileNoPath As String
        Dim gintFileNameFirstPos As Integer
        Dim gstrHelpDocNameFull As String
        Dim gdtmNow As String

        gobjRecordset = New ADODB.Recordset

        gstrHelpDocNameFull = FileInput.PostedFile.FileName
        ' Forward slashes become backslashes so that a single loop can strip either kind of folder
        ' path.
        gstrSourceFileNoPath = Replace(gstrHelpDocNameFull, "/", "\")

        gintFileNameFirstPos = 1

        ' Each pass drops everything up to the first backslash. For example, "C:\docs\a.pdf"
        ' becomes "docs\a.pdf" and then "a.pdf". Next, InStr returns 0, Mid from position 1
        ' returns "a.pdf" unchanged, and the loop ends.
        Do While gintFileNameFirstPos <> 0
            gintFileNameFirstPos = InStr(gstrSourceFileNoPath, "\")
            gstrSourceFileNoPath = Mid(gstrSourceFileNoPath, gintFileNameFirstPos + 1)
        Loop

        ' The check uses the bare file name, so any folder part sent by the browser does not
        ' affect it.
        If IsBlockedAttachment(gstrSourceFileNoPath) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo PROC_EXIT
        End If

        ' Without a help library folder in the settings, the library is the "help" folder of the
        ' attachment folder, which ShowAttachment serves as AttachmentURL/help.
        If Session("HelpDocumentationUNC") & "" = "" Then Session("HelpDocumentationUNC") = Session("AttachmentUNC") & "\help"
        ' CreateDirectory does nothing if the folder already exists and creates any missing parent
        ' folders.
        System.IO.Directory.CreateDirectory(Session("HelpDocumentationUNC"))
        If Right(Session("HelpDocumenationUNC"), 1) <> "\" Then
            gstrHelpDocNameFull = Session("HelpDocumentationUNC") & "\" & gstrSourceFileNoPath
        Else
            gstrHelpDocNameFull = Session("HelpDocumentationUNC") & gstrSourceFileNoPath
        End If

        ' An existing file is never overwritten; the user must delete the old document first.
        If System.IO.File.Exists(gstrHelpDocNameFull) Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""A file by this name is already added to the Help Library. Delete the original before adding this new file of the same name. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            GoTo PROC_EXIT

        End If

        ' The upload is written to disk before its row is recorded, under the same full path that
        ' is stored in FileName.
        FileInput.PostedFile.SaveAs(gstrHelpDocNameFull)

        ' Each entry is a "Column = value" fragment passed to EASave; only the first five slots
        ' are filled. Single quotes in text values are doubled so that they stay inside the quoted
        ' literal.
        Dim gobjFieldValues(255) As Object

        Dim dtNow As Date = Now
        ' The parts are joined without zero padding, so a single-digit month or minute appears as
        ' one digit, not two.
        gdtmNow = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        gobjFieldValues(0) = "EAModule = 'Help'"
        ' FileName holds the full server path. DeleteYes_Click deletes that path, and
        ' SaveToDisk_Click streams it.
        gobjFieldValues(1) = "FileName = '" & Replace(gstrHelpDocNameFull, "'", "''") & "'"
        gobjFieldValues(2) = "FileDate = '" & gdtmNow & "'"
        gobjFieldValues(3) = "FileSize = " & FileInput.PostedFile.ContentLength
        gobjFieldValues(4) = "Comments = '" & Replace(Description.Text, "'", "''") & "'"

        gobjEasyAccess = CreateObject("EasyAccess.biz")

        gstrAttachmentPath = gobjEasyAccess.EASave("Attachments", "AttachmentID", gobjFieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

        gobjEasyAccess = Nothing

        ' Rebinding is needed because Page_Load bound the grid before this click ran.
        BindData()

PROC_EXIT:

    End Sub

    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Deletion takes two steps: this click only disables Delete and enables Yes and No.
        ' DeleteYes_Click or DeleteNo_Click then restores the buttons.
        DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")

        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

PROC_EXIT:

    End Sub

    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Cancelling restores the caption and button states without touching any file or row.
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")

        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

PROC_EXIT:

    End Sub

    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim gstrAttachmentPath As String
        Dim gobjEasyAccess As Object
        Dim gvntIncidentID As Object

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim gstrReturnValue As String
        Dim gobjRecordset As New ADODB.Recordset

        ' The ID and file name used below were stored by DataGrid1_Click when a row was chosen.
        gvntIncidentID = Session("RecordLockIncidentID")

        ' The selected help document's row, and its file.
        gstrAttachmentPath = "EAModule = 'Help' And AttachmentID = " & CLng(Val(Session("RecordLockHelpDocumentID") & ""))
        ' Val keeps only a leading number and CLng makes it whole, so the criteria stay numeric. A
        ' missing ID gives "AttachmentID = 0".
        If Session("RecordLockHelpDocumentFileName") & "" <> "" Then System.IO.File.Delete(Session("RecordLockHelpDocumentFileName"))
        gobjEasyAccess = CreateObject("EasyAccess.biz")
        gstrReturnValue = gobjEasyAccess.EADelete("Attachments", gstrAttachmentPath, Session("LoginType"), Session("LoginID"), Session.SessionID)

        gobjEasyAccess = Nothing

        gobjEasyAccess = CreateObject("EasyAccess.biz")

        ' The attachment list for the incident held in RecordLockIncidentID is read, and each
        ' FileName is cut to its last path segment with the same loop as AddAttachment_Click.
        gobjRecordset = gobjEasyAccess.getAttachmentList(gvntIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not gobjRecordset.EOF Then gobjRecordset.MoveFirst()

        Do While Not gobjRecordset.EOF

            Dim gstrFileName As String
            Dim gintFileNameFirstPos As Integer

            gstrFileName = gobjRecordset.Fields("FileName").Value

            gintFileNameFirstPos = 1

            Do While gintFileNameFirstPos <> 0
                gintFileNameFirstPos = InStr(gstrFileName, "\")
                gstrFileName = Mid(gstrFileName, gintFileNameFirstPos + 1)
            Loop

            gobjRecordset.MoveNext()
        Loop

        gobjRecordset.Close()

        gobjEasyAccess = Nothing

        ' The grid was bound before this click: bind it again without the deleted document.
        Session.Remove("HighlightedHelpDocument")
        BindData()

        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")

        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

PROC_EXIT:
        ' Response.Redirect for a timed-out session raises ThreadAbortException; excluding it
        ' keeps the selection message for real failures only.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        ' Abandoning clears every session value, so later pages treat the user as logged out.
        Session.Abandon()

        Response.Redirect("Login.aspx")

PROC_EXIT:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        ' The target page comes from the session's ConsolePage value, not a fixed name.
        Response.Redirect(Session("ConsolePage"))

PROC_EXIT:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Audit.aspx")
PROC_EXIT:

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("IncidentAssociations.aspx")
PROC_EXIT:

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("ChangeProfile.aspx")

PROC_EXIT:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("ChangePassword.aspx")

PROC_EXIT:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Search.aspx")
PROC_EXIT:

    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Change.aspx")
PROC_EXIT:

    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("IncidentImpactedAreas.aspx")
PROC_EXIT:

    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Worklog.aspx")
PROC_EXIT:

    End Sub

    Private Sub CreateNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        ' Removing the key first and then adding it leaves exactly one "True" flag in the session
        ' before the redirect.
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
PROC_EXIT:

    End Sub

    Private Sub CreateNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
PROC_EXIT:

    End Sub

    Private Sub Problem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Problem.aspx")
PROC_EXIT:

    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("IncidentResolution.aspx")
PROC_EXIT:

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("IncidentConsole.aspx")
PROC_EXIT:

    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Incident.aspx")
PROC_EXIT:

    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Response.Redirect("Attachments.aspx")
PROC_EXIT:

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
PROC_EXIT:

    End Sub

    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        ' This handler sets no On Error, so any error here is raised rather than reaching
        ' PROC_EXIT.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim gstrAttachmentName As String
        Dim gstrAttachmentPath As String

        gstrAttachmentName = Session("RecordLockHelpDocumentFileName")
        ' Only the text after the last slash of either kind is kept, e.g. "D:\att\help\a.pdf"
        ' gives "a.pdf". When there is no slash, InStrRev returns 0 and the whole name is kept.
        gstrAttachmentName = Mid(gstrAttachmentName, InStrRev(Replace(gstrAttachmentName, "\", "/"), "/") + 1)

        ' The URL points under AttachmentURL/help, which matches the default library folder chosen
        ' in AddAttachment_Click.
        gstrAttachmentPath = Session("AttachmentURL") & "/help/" & gstrAttachmentName
        ' JavaScriptStringEncode escapes quotes and backslashes, so the path stays inside the
        ' single-quoted literal written below.
        gstrAttachmentPath = System.Web.HttpUtility.JavaScriptStringEncode(gstrAttachmentPath)

        ' The script is written straight into the response, so the browser opens the document in a
        ' new window when the page loads.
        Response.Write("<script language='JavaScript'>" & ControlChars.Lf)
        Response.Write("window.open('" & gstrAttachmentPath & "')" & ControlChars.Lf)
        Response.Write("</script>" & ControlChars.Lf)

        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo PROC_EXIT
        End If

PROC_EXIT:

    End Sub

    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        Dim filePath As String
        Dim fileName As String

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Response.ContentType = "application/octet-stream"

        ' The stored value is the full server path, and the download name is its last segment,
        ' worked out as in ShowAttachment_Click.
        filePath = Session("RecordLockHelpDocumentFileName")
        fileName = Mid(filePath, InStrRev(Replace(filePath, "\", "/"), "/") + 1)
        ' Clear discards anything already buffered, so the download holds only the file's bytes.
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        ' The attachment disposition makes the browser save the file under the quoted name instead
        ' of showing it.
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & fileName & """")
        Response.WriteFile(filePath)

        Response.Flush()
        ' On Error takes End's abort under Mono, so the page would render after the file: nothing more is sent.
        Response.SuppressContent = True
        Response.End()

PROC_EXIT:

        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' Each caption is replaced by the application entry for the session language, keyed as in
    ''' Page_Load. A key with no entry leaves the caption empty.
    ''' </summary>
    Public Sub Translate()

        MainConsole.Text = Application(Session("Language") & " Main Console")

        IncidentConsole.Text = Application(Session("Language") & " Incident Console")

        HelpLink.Text = Application(Session("Language") & " Help")

        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")

        ChangePassword.Text = Application(Session("Language") & " Change My Password")

        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")

        Logout.Text = Application(Session("Language") & " Logout")

        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")

        SaveToDisk.Text = Application(Session("Language") & " Save To Disk")

        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")

        AddAttachment.Text = Application(Session("Language") & " Add Attachment")

        DeleteYes.Text = Application(Session("Language") & " Yes")

        DeleteNo.Text = Application(Session("Language") & " No")

    End Sub

    Public Sub LoadToolTip()
        ' Tooltips are set only for English; in other languages the buttons keep whatever tooltip
        ' the markup gives them.
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
        End If
    End Sub


    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' The new index is kept in the session so that Page_Load restores it on later requests.
        ' The highlight is cleared because its row index belonged to the old page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedHelpDocument")
        Session.Remove("HelpDocumentationPageIndex")
        Session.Add("HelpDocumentationPageIndex", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        ' The command name matches the one BindData gives the ID button column.
        Select Case e.CommandName

            Case "HelpDocumentID_Click"

                Dim gintHelpDocumentID As String

                ' The row's key is read from DataKeys by the clicked item's index within the
                ' current page.
                gintHelpDocumentID = DataGrid1.DataKeys(e.Item.ItemIndex)

                Session.Remove("HighlightedHelpDocument")
                Session.Add("HighlightedHelpDocument", e.Item.ItemIndex)

                Session.Remove("RecordLockHelpDocumentID")
                Session.Add("RecordLockHelpDocumentID", gintHelpDocumentID)

                Session.Remove("RecordLockHelpDocumentFileName")
                ' Cell 1 is the File Name column, which BindData HTML-encoded. Decoding it here
                ' stores the raw path that the delete, show and save handlers use.
                Session.Add("RecordLockHelpDocumentFileName", Server.HtmlDecode(e.Item.Cells(1).Text))

                ' Redirecting back makes a fresh request, in which Page_Load rebinds the grid and
                ' applies the highlight from the session.
                Response.Redirect("HelpDocumentation.aspx")

        End Select

PROC_EXIT:

    End Sub

    ''' <summary>
    ''' Help rows are fetched through EasyAccess, copied into a DataSet, and the grid's columns are
    ''' rebuilt before binding. The paging labels are then filled. It runs on every load and after
    ''' each add, delete or page change.
    ''' </summary>
    Public Sub BindData()

        Dim gintFirstResultDisplayed As Integer
        Dim gintLastResultDisplayed As Integer
        Dim gobjRecordset As ADODB.Recordset
        Dim gobjEasyAccess As Object
        Dim gstrHelpDocumentCriteria As String
        Dim gvntSearchRecordCount As Object

        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        gobjRecordset = New ADODB.Recordset

        gstrHelpDocumentCriteria = "EAModule = 'Help'"

        gobjEasyAccess = CreateObject("EasyAccess.biz")
        ' The columns are aliased C1 to C5, and the grid binds to those aliases. Rows are ordered
        ' by file name.
        gobjRecordset = gobjEasyAccess.EAGet("Attachments", "AttachmentID as C1, Filename C2, FileDate as C3, FileSize as C4, Comments as C5", gstrHelpDocumentCriteria, 9999, "Filename Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' RecordCount is the total across all pages, while Items.Count later counts only the rows
        ' on the current page.
        gvntSearchRecordCount = gobjRecordset.RecordCount

        Dim gobjDataAdapter As New System.Data.OleDb.OleDbDataAdapter()
        Dim gobjDataSet As New System.Data.DataSet()

        ' This OleDbDataAdapter.Fill overload copies the ADO recordset's rows into a DataTable
        ' named "Results".
        gobjDataAdapter.Fill(gobjDataSet, gobjRecordset, "Results")
        ' File names and comments are HTML-encoded before binding, so they appear as text in the
        ' grid. DataGrid1_Click decodes the cell again.
        For Each HelpRow As System.Data.DataRow In gobjDataSet.Tables(0).Rows
            HelpRow("C2") = Server.HtmlEncode(HelpRow("C2") & "")
            HelpRow("C5") = Server.HtmlEncode(HelpRow("C5") & "")
        Next

        ' Columns are cleared first so that repeated calls to BindData do not add the same columns
        ' again.
        DataGrid1.Columns.Clear()

        ' Clicking this button column raises the HelpDocumentID_Click command handled in
        ' DataGrid1_Click.
        Dim inc As New ButtonColumn()

        inc.HeaderText = "Help Document ID"
        inc.DataTextField = "C1"
        inc.CommandName = "HelpDocumentID_Click"
        inc.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(inc)


        Dim IncidentIDField As New BoundColumn()

        IncidentIDField.HeaderText = "File Name"
        IncidentIDField.DataField = "C2"
        DataGrid1.Columns.Add(IncidentIDField)

        Dim SummaryField As New BoundColumn()

        SummaryField.HeaderText = "Date"
        SummaryField.DataField = "C3"
        DataGrid1.Columns.Add(SummaryField)

        Dim ActionStatusField As New BoundColumn()

        ActionStatusField.HeaderText = "Size"
        ActionStatusField.DataField = "C4"
        DataGrid1.Columns.Add(ActionStatusField)

        Dim SeverityField As New BoundColumn()

        SeverityField.HeaderText = "Comment"
        SeverityField.DataField = "C5"
        DataGrid1.Columns.Add(SeverityField)

        DataGrid1.DataSource = gobjDataSet.Tables(0)
        DataGrid1.DataBind()

        ' When no rows come back, the grid and page label are hidden. The count label stays empty
        ' only if the session search criteria start with "1=2".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = 0
            DataGrid1.Visible = 0
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so one is added to show the page number.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = 1
            PageLabel1.ForeColor = System.Drawing.Color.White

            DataGrid1.Visible = 1

            ' Five rows per page are assumed. For page index 2, (2+1)*5-4 gives 11; with 3 rows on
            ' that page, the last number is 11+3-1 = 13.
            gintFirstResultDisplayed = (DataGrid1.CurrentPageIndex + 1) * 5 - 4

            gintLastResultDisplayed = gintFirstResultDisplayed + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & gintFirstResultDisplayed & "-" & gintLastResultDisplayed & " " & Application(Session("Language") & " Of") & " " & gvntSearchRecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        gobjDataAdapter.Dispose()
        gobjEasyAccess = Nothing

PROC_EXIT:

    End Sub

End Class
