Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The posted file is saved to the organization's folder first, then recorded in Attachments
    ''' through EASave, then the page switches to the attachment view and the grid is rebound. The
    ''' row stores the file's full UNC path, and DeleteYes_Click later finds the row by rebuilding
    ''' that same path.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        'Turn On Error Trapping
        If Session("Tracing") = "False" Then
            ' With tracing off, any error jumps to ErrorHandler, which shows a message and removes
            ' a file saved but not yet recorded. With tracing on, errors propagate unhandled.
            On Error GoTo ErrorHandler
        End If
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            ' Response.Redirect ends the request by throwing ThreadAbortException, which the
            ' handler below passes over.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' RecordLockOrganizationID names the open organization and becomes part of the folder
        ' name, so without it there is nowhere to store the file. Messages are looked up in
        ' Application by the language prefix plus the English text.
        If Session("RecordLockOrganizationID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be updating an Organization to save an Attachment. Please save this Organization first, or select an existing Organization.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' PostedFile.FileName is empty when the browser sent no file.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsAttachments As ADODB.Recordset
        Dim iAttachmentID As Object
        Dim sAttachmentFullPathname As String
        Dim sAttachmentFilename As String
        Dim iWherePosition As Integer
        Dim sMappedPath As String
        Dim objData() As Object
        Dim oSaveBiz As Object
        Dim sNow As String
        Dim FileSaved As Boolean

        rsAttachments = New ADODB.Recordset

        sAttachmentFullPathname = FileInput.PostedFile.FileName
        ' Forward slashes become backslashes so the loop below strips both kinds of client path.
        sAttachmentFilename = Replace(sAttachmentFullPathname, "/", "\")
        iWherePosition = 1

        ' Each pass drops everything up to and including the first backslash. When none is left,
        ' InStr gives 0, Mid from 1 returns the name unchanged, and the loop stops. Example:
        ' "C:\Docs\a.txt" becomes "Docs\a.txt", then "a.txt".
        Do Until iWherePosition = 0
            iWherePosition = InStr(sAttachmentFilename, "\")
            sAttachmentFilename = Mid(sAttachmentFilename, iWherePosition + 1)
        Loop

        ' The block check runs on the bare file name, after the client path is gone.
        If IsBlockedAttachment(sAttachmentFilename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        sMappedPath = Server.MapPath(".")
        ' Example: an AttachmentUNC of X with organization 42 and file a.txt gives
        ' X\Organization42\a.txt.
        sAttachmentFullPathname = Session("AttachmentUNC") & "\Organization" & Session("RecordLockOrganizationID") & "\" & sAttachmentFilename

        ' SaveAs would overwrite an existing file, so a name clash is refused instead and the old
        ' attachment must be deleted first.
        If File.Exists(sAttachmentFullPathname) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " A file by this name is already attached to the Organization. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The per-organization folder is created when its first attachment arrives.
        If Not (Directory.Exists(Session("AttachmentUNC") & "\Organization" & Session("RecordLockOrganizationID"))) Then
            Directory.CreateDirectory(Session("AttachmentUNC") & "\Organization" & Session("RecordLockOrganizationID"))
        End If

        ' FileSaved marks a disk copy that has no database row yet, so the handler can remove it
        ' if a later step fails.
        FileInput.PostedFile.SaveAs(sAttachmentFullPathname)
        FileSaved = True

        ' EASave receives an array of "Field = value" fragments. Only indexes 0 to 5 are filled
        ' here; the rest stay Nothing.
        ReDim objData(2555)

        Dim dtNow As Date = Now()
        ' The parts are not zero-padded, so a time of 9:05:07 is written 9:5:7.
        sNow = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
        objData(0) = "EAModule = 'Organization'"  ' VOR field value
        objData(1) = "EAModuleID = " & Session("RecordLockOrganizationID") ' VOR field value
        ' Quotes are doubled for the SQL literal. The full UNC path is stored, not the bare name,
        ' and DeleteYes_Click matches on that path.
        objData(2) = "FileName = '" & Replace(sAttachmentFullPathname, "'", "''") & "'" ' VOR field value
        objData(3) = "FileDate = '" & sNow & "'" ' VOR field value
        ' ContentLength is the upload size in bytes.
        objData(4) = "FileSize = " & CStr(FileInput.PostedFile.ContentLength) ' VOR field value
        objData(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'" ' VOR field value

        oSaveBiz = CreateObject("EasyAccess.biz")
        ' The row is written with the caller's login type, login ID and session ID.
        iAttachmentID = oSaveBiz.EASave("Attachments", "AttachmentID", objData, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Once the row exists, the file is no longer removed on error, so a failure in the UI
        ' reset or BindData below keeps the file and its row together.
        FileSaved = False
        oSaveBiz = Nothing

        ' The comment box is emptied so the next upload starts blank.
        AttachmentComments.Text = ""

        ' The lower panel shows one tool set at a time. Journal and attribute controls are hidden
        ' and their buttons enabled, while the attachment controls are shown and the Attachments
        ' button is disabled as the current view.
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True

        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveAttribute.Visible = False
        ClearAttribute.Visible = False
        DeleteAttribute.Visible = False
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False
        AttributesButton.Enabled = True

        FileInput.Visible = True
        AddAttachment.Visible = True
        DeleteAttachment.Visible = True
        DeleteYes.Visible = True
        DeleteNo.Visible = True
        ShowAttachment.Visible = True
        SaveToDisk.Visible = True
        AttachmentComments.Visible = True
        AttachmentComment.Visible = True
        Attachments.Enabled = False

        ' OrganizationDatagridType tells BindData which list to load.
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Attachments")

        ' Dropping the chosen attachment, the highlight and the page index makes the grid open on
        ' its first page with no row selected.
        Session.Remove("RecordLockOrganizationAttachmentID")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")

        BindData(Session("OrganizationDatagridType"))

' Success also falls through to this label; Err.Number is then 0 and nothing happens.
ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Attachment could not be saved.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Only a file without a database row is deleted, using the full UNC path built above.
            If FileSaved Then File.Delete(sAttachmentFullPathname)
        End If
    End Sub

    ''' <summary>
    ''' This cancels the two-step delete: the Delete Attachment button comes back and Yes and No are
    ''' disabled. On Error Resume Next skips any failing line.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        'Turn On Error Trapping
        On Error Resume Next
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
    End Sub

    ''' <summary>
    ''' This is the second step of the delete. It reads the selected row's path from the grid's
    ''' third cell, reduces it to the bare name, deletes the Attachments row, then deletes the file
    ''' on disk, then resets the buttons and rebinds.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        'Turn On Error Trapping
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsAttachments As ADODB.Recordset
        Dim sAttachmentFilename As Object
        Dim objCrit As String
        Dim iWherePosition As Integer
        Dim oDeleteBiz As Object
        Dim sResult As String

        rsAttachments = New ADODB.Recordset

        ' With no selected row, SelectedItem is Nothing and this line fails. With tracing off, the
        ' handler then asks the user to pick an attachment.
        sAttachmentFilename = DataGrid1.SelectedItem.Cells(2).Text

        iWherePosition = 1

        ' This is the same stripping loop as in AddAttachment_Click, leaving only the file name.
        Do Until iWherePosition = 0
            iWherePosition = InStr(sAttachmentFilename, "\")
            sAttachmentFilename = Mid(sAttachmentFilename, iWherePosition + 1)
        Loop

        ' The criteria rebuild the full path stored at upload. The match holds only while
        ' AttachmentUNC and RecordLockOrganizationID are the same as when the file was added.
        objCrit = "EAModule = 'Organization' And Filename = '" & Session("AttachmentUNC") & "\Organization" & Session("RecordLockOrganizationID") & "\" & Replace(sAttachmentFilename, "'", "''") & "'"

        oDeleteBiz = CreateObject("EasyAccess.biz")
        ' The row is removed before the file, so if the file removal then fails the row is already
        ' gone and the handler's message is shown.
        sResult = oDeleteBiz.EADelete("Attachments", objCrit, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oDeleteBiz = Nothing

        'Get rid of OrganizationDisk Attachment
        File.Delete(Session("AttachmentUNC") & "\Organization" & Session("RecordLockOrganizationID") & "\" & sAttachmentFilename)

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        ' The selection and page are cleared, then the current grid type is rebound.
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("RecordLockOrganizationAttachmentID")
        Session.Remove("OrganizationPageIndex")
        BindData(Session("OrganizationDatagridType"))

ErrorHandler:
        ' Any error other than the redirect's abort shows the same select-an-attachment message,
        ' whatever its cause.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' This is the first step of the two-step delete. It needs only a highlighted grid row, then
    ''' turns Delete Attachment into an "Are you sure?" prompt and enables Yes and No, whose
    ''' handlers finish or cancel the delete.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        'Turn On Error Trapping
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(Session("HighlightedOrganizationDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

' Errors reaching this label end the handler without a message.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This sends the selected attachment as a download. The grid cell gives the name, and the file
    ''' is read from the UNC folder and streamed with headers that make the browser save it.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        'Turn On Error Trapping
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sAttachmentFilename As String
        Dim iWherePosition As Integer
        Dim sAttachmentFullPathname As Object
        Dim sAttachmentURL As String
        Dim sFileName As String

        sAttachmentFilename = DataGrid1.SelectedItem.Cells(2).Text

        iWherePosition = 1

        Do Until iWherePosition = 0
            iWherePosition = InStr(sAttachmentFilename, "\")
            sAttachmentFilename = Mid(sAttachmentFilename, iWherePosition + 1)
        Loop

        sAttachmentURL = Session("AttachmentURL") & "/Organization" & Session("RecordLockOrganizationID") & "/" & sAttachmentFilename

        ' Forward slashes are used here; Windows file APIs accept them alongside backslashes.
        sAttachmentFullPathname = Session("AttachmentUNC") & "/Organization" & Session("RecordLockOrganizationID") & "/" & sAttachmentFilename

        Response.ContentType = "application/octet-stream"
        ' The name is quoted in Content-Disposition so that names with spaces stay whole.
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & sAttachmentFilename & """")

        sFileName = Path.GetFileName(sAttachmentURL)

        ' Clear drops anything already buffered, so the body holds only the file bytes.
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & sAttachmentFilename & """")
        ' The first Flush sends the headers before WriteFile streams the file.
        Response.Flush()
        Response.WriteFile(sAttachmentFullPathname)
        ' SuppressContent stops the page's own HTML from being appended after the file.
        Response.Flush() : Response.SuppressContent = True

ErrorHandler:
        ' Any error, such as no selected row or a missing file, shows the select-an-attachment
        ' message.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' This opens the attachment in a new browser window by writing a script that points at the
    ''' file's URL, rather than streaming the file.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        'Turn On Error Trapping
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'End Turn On Error Trapping

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sAttachmentFilename As String
        Dim iWherePosition As Integer
        Dim sAttachmentURL As String

        sAttachmentFilename = DataGrid1.SelectedItem.Cells(2).Text

        iWherePosition = 1

        Do Until iWherePosition = 0
            iWherePosition = InStr(sAttachmentFilename, "\")
            sAttachmentFilename = Mid(sAttachmentFilename, iWherePosition + 1)
        Loop

        ' The URL is AttachmentURL, then Organization plus the ID, then the bare name, joined with
        ' forward slashes.
        sAttachmentURL = Session("AttachmentURL") & "/Organization" & Session("RecordLockOrganizationID") & "/" & sAttachmentFilename

        ' Response.Write runs during the event, so the script lands ahead of the rendered page.
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes, so a name like a'b.pdf cannot end
        ' the script string early.
        Response.Write("window.open('" & HttpUtility.JavaScriptStringEncode(sAttachmentURL) & "')" & vbLf)
        Response.Write("</script>" & vbLf)

ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' This switches the grid to attachments from scratch: the highlight, the page and all three
    ''' sort keys are cleared before BindData runs.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Attachments")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))
    End Sub
End Class
