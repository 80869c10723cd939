Imports System.IO

Partial Public Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Writes the chosen file into the department's folder under AttachmentUNC, then records it
    ''' through EASave. It then switches the panel to attachments and rebinds the grid.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        ' Errors are trapped only when Tracing is exactly "False". Any error then jumps to
        ' ERROROCCURRED.
        If Session("Tracing") = "False" Then On Error GoTo ERROROCCURRED

        If Session("LoggedIn") Is Nothing Then
            ' The session is abandoned before the redirect to the login page.
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim ReturnValue
        Dim LockValue As Integer
        Dim LastFileName As String
        Dim BeforeFileName As String
        Dim FilePath As String
        Dim PathUNC As String
        Dim FileName As String
        Dim TempRowDeleted As Object
        Dim TempRow As Object
        Dim TempRowAdded As Object
        Dim TempCriteriaGiven As Object
        Dim TempRows()
        Dim FileDate As String
        Dim FileSaved As Boolean

        ' Both the target folder and the record's EAModuleID come from this ID, so nothing is
        ' saved without it.
        If Session("RecordLockDepartmentID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be updating a Department to save an Attachment. Please save this Department first, or select an existing Department.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty posted file name means no file was chosen.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim MyRecordset As New ADODB.Recordset

        FileName = FileInput.PostedFile.FileName

        ' Forward slashes become backslashes, and then everything up to each backslash is dropped.
        ' For example, "C:\docs\a.txt" becomes "docs\a.txt" and then "a.txt". When InStr returns
        ' 0, Mid from 1 keeps the whole name and the loop ends.
        BeforeFileName = Replace(FileName, "/", "\")
        LockValue = 1
        Do While LockValue <> 0
            LockValue = InStr(BeforeFileName, "\")
            BeforeFileName = Mid(BeforeFileName, LockValue + 1)
        Loop

        ' Only the bare file name is checked, before anything is written.
        If IsBlockedAttachment(BeforeFileName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        FilePath = Server.MapPath(".")

        ' FileName now holds the full target path; for example, department 12 and "a.txt" give
        ' <AttachmentUNC>\Department12\a.txt.
        FileName = Session("AttachmentUNC") & "\Department" & Session("RecordLockDepartmentID") & "\" & BeforeFileName

        ' An existing file is never overwritten; the user has to delete it first.
        If File.Exists(FileName) = True Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " A file by this name is already attached to the Department. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' Each department's files go in their own folder, which is created on the first upload.
        If System.IO.Directory.Exists(Session("AttachmentUNC") & "\Department" & Session("RecordLockDepartmentID")) = False Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Department" & Session("RecordLockDepartmentID"))
        End If

        FileInput.PostedFile.SaveAs(FileName)
        ' The flag is set only after the write. The error handler then deletes the file only if it
        ' was written and the save did not complete.
        FileSaved = True

        ' Only slots 0 through 5 are filled; the rest stay Nothing.
        ReDim TempRows(2555)
        Dim dtNow As Date = Now
        ' Parts are not zero-padded, so 9:07:02 is written as "9:7:2".
        FileDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
        TempRows(0) = "EAModule = 'Department'"
        TempRows(1) = "EAModuleID = " & Session("RecordLockDepartmentID")
        ' The full path is stored. DeleteYes_Click rebuilds the same path to find the record.
        TempRows(2) = "FileName = '" & Replace(FileName, "'", "''") & "'"
        TempRows(3) = "FileDate = '" & FileDate & "'"
        ' ContentLength is the size of the upload in bytes.
        TempRows(4) = "FileSize = " & FileInput.PostedFile.ContentLength
        TempRows(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'"

        Dim objEasyAccessBizAssembly

        objEasyAccessBizAssembly = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccessBizAssembly.EASave("Attachments", "AttachmentID", TempRows, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Once the record is saved, a later error no longer deletes the file.
        FileSaved = False

        objEasyAccessBizAssembly = Nothing

        AttachmentComments.Text = ""

        ' The journal and attribute controls are hidden and the attachment controls shown.
        ' Attachments is disabled because this view is now active.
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

        ' The grid is switched to attachments, and its highlight and page index are cleared. The
        ' sort settings are kept, unlike in ShowAttachments_Click.
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Attachments")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")

        Session.Remove("RecordLockDepartmentAttachmentID")

        BindData(Session("DepartmentDatagridType"))

' This label is also reached on normal completion, so the message depends on Err.Number. The
' ThreadAbortException that Response.Redirect raises is excluded, so a timeout redirect does not
' show the message.
ERROROCCURRED:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Attachment could not be saved.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' A file written before the failure is removed from the folder.
            If FileSaved Then File.Delete(FileName)
        End If

    End Sub

    Private Sub DeleteNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        ' Every error is skipped and the next line runs.
        On Error Resume Next

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Cancelling only restores the delete buttons and changes no data.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes the selected row's file from the department folder, then its record. It then resets
    ''' the confirm buttons and rebinds the grid.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        If Session("Tracing") = "False" Then On Error GoTo ERROROCCURRED

        Dim ReturnValue As String
        Dim LockValue As Integer
        Dim BeforeFileName As String
        Dim PathUNC As String
        Dim FileName As Object

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim MyRecordset As New ADODB.Recordset

        ' Cell 2 holds the stored path. With no row selected, SelectedItem is Nothing, the access
        ' throws, and the handler shows the "select an Attachment" message.
        FileName = DataGrid1.SelectedItem.Cells(2).Text

        LockValue = 1

        ' Keeps only the part after the last backslash, as in AddAttachment_Click.
        Do While LockValue <> 0
            LockValue = InStr(FileName, "\")
            FileName = Mid(FileName, LockValue + 1)
        Loop

        ' The criteria rebuild the path as AddAttachment_Click stored it, from the current folder
        ' and the bare name, with quotes doubled.
        PathUNC = "EAModule = 'Department' And Filename = '" & Replace(Session("AttachmentUNC") & "\Department" & Session("RecordLockDepartmentID") & "\" & FileName, "'", "''") & "'"


        Dim objEasyAccessBizAssembly

        ' The file goes first. If File.Delete throws, the record is kept. A file that is already
        ' gone does not raise an error.
        File.Delete(Session("AttachmentUNC") & "\Department" & Session("RecordLockDepartmentID") & "\" & FileName)

        objEasyAccessBizAssembly = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccessBizAssembly.EADelete("Attachments", PathUNC, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objEasyAccessBizAssembly = Nothing

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        ' The lock, highlight and page index are cleared so the rebound grid does not point at the
        ' removed row.
        Session.Remove("RecordLockDepartmentAttachmentID")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")

        BindData(Session("DepartmentDatagridType"))

ERROROCCURRED:
        ' Any trapped error other than a redirect's abort shows the same "select" message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' The first click only asks for confirmation; DeleteYes_Click does the removal.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then On Error GoTo ERROROCCURRED

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A row has to be highlighted before confirmation is offered.
        If IsNothing(Session("HighlightedDepartmentDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

ERROROCCURRED:
    End Sub

    ''' <summary>
    ''' Sends the selected attachment as a download instead of rendering the page.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        If Session("Tracing") = "False" Then On Error GoTo ERROROCCURRED

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim FileName As String
        Dim LockValue As Integer
        Dim strFilePath As String
        Dim strPathUNC As Object
        Dim strFileName As String

        ' As in DeleteYes_Click, having no selected row raises the error that shows the message
        ' below.
        strFileName = DataGrid1.SelectedItem.Cells(2).Text

        LockValue = 1
        Do While LockValue <> 0
            LockValue = InStr(strFileName, "\")
            strFileName = Mid(strFileName, LockValue + 1)
        Loop
        strFilePath = Session("AttachmentURL") & "/Department" & Session("RecordLockDepartmentID") & "/" & strFileName
        ' The file is read from the UNC folder. Forward slashes are accepted by Windows file
        ' paths.
        strPathUNC = Session("AttachmentUNC") & "/Department" & Session("RecordLockDepartmentID") & "/" & strFileName

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & strFileName & """")

        FileName = Path.GetFileName(strFilePath)
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & strFileName & """")
        ' Flushing sends the download headers before the file. SuppressContent then keeps the page
        ' markup out of the downloaded file.
        Response.Flush()
        Response.WriteFile(strPathUNC)
        Response.Flush() : Response.SuppressContent = True

ERROROCCURRED:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' Opens the attachment's URL in a new browser window through a script written into the
    ''' response.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        If Session("Tracing") = "False" Then On Error GoTo ERROROCCURRED

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim FileName As String
        Dim LockValue As Integer
        Dim strFilePath As String

        FileName = DataGrid1.SelectedItem.Cells(2).Text

        LockValue = 1
        Do While LockValue <> 0
            LockValue = InStr(FileName, "\")
            FileName = Mid(FileName, LockValue + 1)
        Loop
        strFilePath = Session("AttachmentURL") & "/Department" & Session("RecordLockDepartmentID") & "/" & FileName


        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode keeps quotes or backslashes in the path from ending the script
        ' string.
        Response.Write("window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(strFilePath) & "')" & vbLf)
        Response.Write("</script>" & vbLf)

ERROROCCURRED:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' Switches the grid to attachments and also drops the sort settings, so the grid returns to
    ''' its default order. There is no login check or error trapping here.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click

        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Attachments")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")

        BindData(Session("DepartmentDatagridType"))

    End Sub

End Class
