Imports System.Web.UI
Imports System.IO
Imports System.Web.UI.WebControls
Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves an uploaded file into the locked Business Unit's attachment folder, records it through
    ''' EasyAccess.biz, then switches the page to its attachment view and rebinds the grid. The file
    ''' is written to disk before the record is saved, and a failed record save removes the file
    ''' again.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        ' Errors jump to the handler only when the session value is exactly "False". Any other
        ' value, or none at all (which compares as an empty string), lets the error propagate.
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Session.Abandon()
            ' Response.Redirect ends the request by aborting the thread. The handler below ignores
            ' that ThreadAbortException, so a timeout redirect is not reported as a failed save.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ' The locked ID names both the target folder and the EAModuleID column, so nothing can be
        ' saved without it.
        If Session.Item("RecordLockBusinessUnitID") Is Nothing Then 'Record Lock Lost
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating a Business Unit to save an Attachment. Please save this Business Unit first or select an existing Business Unit.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Dim rs As New ADODB.Recordset
        Dim TextPos As Integer
        Dim FileIn As String
        Dim FileNm As String
        Dim Str As String
        Dim NewAttachment As Object
        Dim CriteriaArray() As Object
        Dim AttachmentID As Object
        Dim NowStr As String
        Dim FileSaved As Boolean
        ' Determine file name of user's source file.
        FileNm = FileInput.PostedFile.FileName
        Str = FileNm
        ' First, strip off file name from path
        TextPos = 1
        ' Each pass cuts the string up to the first backslash. For "C:\Docs\a.txt" this gives
        ' "Docs\a.txt", then "a.txt". InStr then returns 0, Mid from position 1 keeps the whole
        ' string, and the loop stops.
        While TextPos
            TextPos = InStr(Str, "\")
            Str = Mid(Str, TextPos + 1)
        End While
        ' Path.GetFileName also drops anything up to a forward slash, so names sent with either
        ' separator end up bare.
        Str = Path.GetFileName(Str)
        ' Rejects names that would point at the folder itself or its parent rather than at a file.
        If Str = "" Or Str = "." Or Str = ".." Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Files refused by IsBlockedAttachment stop here, before anything is written to disk.
        If IsBlockedAttachment(Str) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        FileIn = Server.MapPath(".")
        ' For ID 42 and "a.txt" this gives AttachmentUNC & "\BusinessUnit42\a.txt". The same full
        ' path is stored as FileName, and DeleteYes_Click rebuilds it to match the record.
        FileNm = Session.Item("AttachmentUNC") & "\BusinessUnit" & Session("RecordLockBusinessUnitID") & "\" & Str
        ' An existing file is never overwritten; the user must delete the old attachment first.
        If File.Exists(FileNm) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " A file by this name is already attached to the Business Unit. Delete the original before adding this new file of the same name. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The per-unit folder is created on the first attachment for that unit.
        If Not Directory.Exists(Session.Item("AttachmentUNC") & "\BusinessUnit" & Session("RecordLockBusinessUnitID")) Then
            Directory.CreateDirectory(Session.Item("AttachmentUNC") & "\BusinessUnit" & Session("RecordLockBusinessUnitID"))
        End If
        FileInput.PostedFile.SaveAs(FileNm)
        ' Marks that a file now exists on disk, so the handler can remove it if the record save
        ' fails.
        FileSaved = True
        ' An upper bound of 2555 gives 2556 slots. Only indices 0 to 5 are filled; the rest stay
        ' Nothing.
        ReDim CriteriaArray(2555)
        Dim UploadTime As Date = Date.Now()
        ' Built in year-month-day order, on a 24-hour clock and without zero padding, so a time of
        ' 9:07:02 becomes "9:7:2".
        NowStr = Year(UploadTime) & "-" & Month(UploadTime) & "-" & Day(UploadTime) & " " & Hour(UploadTime) & ":" & Minute(UploadTime) & ":" & Second(UploadTime)
        ' Each entry is a "column = value" fragment that EASave receives as criteria.
        CriteriaArray(0) = "EAModule = 'BusinessUnit'"
        CriteriaArray(1) = "EAModuleID = " & Session("RecordLockBusinessUnitID")
        ' Text values are wrapped in single quotes with any inner quote doubled, so it's.txt is
        ' stored as 'it''s.txt'.
        CriteriaArray(2) = "FileName = '" & Replace(FileNm, "'", "''") & "'"
        CriteriaArray(3) = "FileDate = '" & NowStr & "'"
        CriteriaArray(4) = "FileSize = " & FileInput.PostedFile.ContentLength
        CriteriaArray(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'"
        ' The object is late-bound through CreateObject, so EASave's arguments are not checked at
        ' compile time.
        NewAttachment = CreateObject("EasyAccess.biz")
        AttachmentID = NewAttachment.EASave("Attachments", "AttachmentID", CriteriaArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        ' Cleared once the record exists, so a later error during the UI reset does not delete a
        ' file that is now recorded.
        FileSaved = False
        NewAttachment = Nothing
        ' The rest of the handler puts the page in attachment mode: journal and attribute controls
        ' are hidden, attachment controls are shown, and the Attachments button is disabled as the
        ' current view.
        AttachmentComments.Text = ""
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
        SaveBusinessUnitAttribute.Visible = False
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
        ' Clearing the selection, highlight and page index before rebinding makes the grid open on
        ' its first page with nothing highlighted, so the new file can be found.
        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attachments")
        Session.Remove("RecordLockBusinessUnitAttachmentID")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        BindData(Session.Item("BusinessUnitDatagridType"))
' Normal completion also falls through this label. Err.Number is 0 then, so nothing in the handler
' runs.
errorhandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Attachment could not be saved.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Only a file written by this call is removed, and only while no record points at it.
            If FileSaved Then File.Delete(FileNm)
        End If
    End Sub

    ''' <summary>
    ''' Cancels the confirmation started by DeleteAttachment_Click, restoring the caption and button
    ''' states it changed.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        DeleteAttachment.Text = Application.Item(Session.Item("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
errorhandler:
    End Sub

    ''' <summary>
    ''' Second step of the delete confirmation: removes the selected attachment's record, then its
    ''' file.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim rs As New ADODB.Recordset
        Dim OriginalFileName As Object
        Dim AttachmentDir As String
        ' With no selected row, SelectedItem is Nothing and this read fails, so the handler shows
        ' the select-an-attachment message. That message appears for any error in this method.
        OriginalFileName = DataGrid1.SelectedItem.Cells(2).Text
        Dim TextPos As Integer
        TextPos = 1
        While TextPos
            TextPos = InStr(OriginalFileName, "\")
            OriginalFileName = Mid(OriginalFileName, TextPos + 1)
        End While
        ' Matches the record by the full path that AddAttachment_Click stored, rebuilt from the
        ' bare name and the current locked ID, with quotes doubled.
        AttachmentDir = "EAModule = 'BusinessUnit' And Filename = '" & Replace(Session.Item("AttachmentUNC") & "\BusinessUnit" & Session("RecordLockBusinessUnitID") & "\" & OriginalFileName, "'", "''") & "'"
        Dim Deletion As Object
        Dim DeleteResult As String
        Deletion = CreateObject("EasyAccess.biz")
        DeleteResult = Deletion.EADelete("Attachments", AttachmentDir, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        Deletion = Nothing
        ' This runs only after EADelete returns, so if EADelete raises an error the file is left
        ' in place.
        File.Delete(Session.Item("AttachmentUNC") & "\BusinessUnit" & Session("RecordLockBusinessUnitID") & "\" & OriginalFileName)
        DeleteAttachment.Text = Application.Item(Session.Item("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
        Session.Remove("RecordLockBusinessUnitAttachmentID")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        BindData(Session.Item("BusinessUnitDatagridType"))
errorhandler:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an Attachment to delete. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: it needs a highlighted grid row, then swaps this button's
    ''' caption to a question and enables Yes and No, which finish or cancel the delete.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        If IsNothing(Session.Item("HighlightedBusinessUnitDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an Attachment to delete. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAttachment.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
errorhandler:
    End Sub

    ''' <summary>
    ''' Streams the selected attachment from AttachmentUNC to the browser as a download named after
    ''' the bare file name.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim AttachmentName As String
        Dim TextPos As Integer
        AttachmentName = DataGrid1.SelectedItem.Cells(2).Text
        TextPos = 1
        While TextPos
            TextPos = InStr(AttachmentName, "\")
            AttachmentName = Mid(AttachmentName, TextPos + 1)
        End While
        Dim WebPath As String
        Dim DiskPath As Object
        WebPath = Session.Item("AttachmentURL") & "/BusinessUnit" & Session("RecordLockBusinessUnitID") & "/" & AttachmentName
        DiskPath = Session.Item("AttachmentUNC") & "/BusinessUnit" & Session("RecordLockBusinessUnitID") & "/" & AttachmentName
        Dim Url As String
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentName & """")
        Url = Path.GetFileName(WebPath)
        ' Clear drops the page output buffered so far, so it does not end up in the downloaded
        ' file.
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentName & """")
        Response.Flush()
        Response.WriteFile(DiskPath)
        ' SuppressContent stops the page's own markup from being appended after the file bytes.
        Response.Flush() : Response.SuppressContent = True
errorhandler:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an Attachment to Save to Disk. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected attachment's AttachmentURL address in a new browser window, using script
    ''' written into the response ahead of the page markup.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim AttachmentName As String
        Dim TextPos As Integer
        AttachmentName = DataGrid1.SelectedItem.Cells(2).Text
        TextPos = 1
        While TextPos
            TextPos = InStr(AttachmentName, "\")
            AttachmentName = Mid(AttachmentName, TextPos + 1)
        End While
        Dim WebPath As String
        WebPath = Session.Item("AttachmentURL") & "/BusinessUnit" & Session("RecordLockBusinessUnitID") & "/" & AttachmentName
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes, so the path stays inside the
        ' single-quoted script string.
        Response.Write("window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(WebPath) & "')" & vbLf)
        Response.Write("</script>" & vbLf)
errorhandler:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to attachments and drops the highlight, the page index and all three sort
    ''' keys, so the rebind starts without the earlier page or sort state.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attachments")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")
        BindData(Session.Item("BusinessUnitDatagridType"))
errorhandler:
    End Sub

    ''' <summary>
    ''' Same confirmation pattern as for attachments, but keyed on the DBID text rather than a
    ''' session value.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler
        ' Trim makes a DBID that holds only whitespace count as no selection.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an Attribute to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            DeleteAttribute.Text = Application.Item(Session.Item("Language") & " Are you Sure?")
            DeleteAttribute.Enabled = False
            DeleteAttributeYes.Enabled = True
            DeleteAttributeNo.Enabled = True
        End If
errorhandler:
    End Sub
End Class
