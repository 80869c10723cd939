Imports ADODB
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.ErrObject

Partial Public Class Company
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Cancels the two-step attachment delete. It puts back the localized Delete Attachment text,
    ''' re-enables that button and disables Yes and No, without touching any data. On Error Resume
    ''' Next skips any failure here whatever the tracing setting.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        On Error Resume Next
        ' A missing LoggedIn value is treated as an expired session, so the user is sent to the
        ' login page with SessionTimeout=True.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")

        DeleteAttachment.Enabled = True

        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
    End Sub

    ''' <summary>
    ''' Second step of deleting an attachment, reached after DeleteAttachment_Click has enabled Yes.
    ''' It removes the Attachments record for the selected file, deletes the file from the company's
    ''' folder, resets the buttons and rebinds the grid. When tracing is "False", any error jumps to
    ''' L0 and shows the "select an Attachment" message, including when no grid row is selected and
    ''' SelectedItem is Nothing.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim Filename, strPos
        Dim Criteria As String
        Dim intLocate As Integer
        Dim Result As String
        Dim objBiz As Object
        Dim rs As New ADODB.Recordset

        ' Cell 2 of the selected row holds a path; the loop below keeps only the part after the
        ' last backslash.
        Filename = DataGrid1.SelectedItem.Cells(2).Text

        ' intLocate starts at 1 only to enter the loop. Each pass cuts up to the first backslash;
        ' when none is left, InStr returns 0 and Mid(Filename, 1) keeps the whole string, which
        ' ends the loop. For example, "a\b\c.txt" becomes "b\c.txt", then "c.txt", and then stays
        ' "c.txt".
        intLocate = 1
        Do While intLocate <> 0
            intLocate = InStr(Filename, "\")
            Filename = Mid(Filename, intLocate + 1)
        Loop

        ' The stored Filename is rebuilt as AttachmentUNC, "\Company" plus the company ID, and the
        ' bare name, with single quotes doubled for the SQL literal. A record stored under any
        ' other path does not match.
        Criteria = "EAModule = 'Company' And Filename = '" & Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID") & "\" & Replace(Filename, "'", "''") & "'"

        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            Result = .EADelete("Attachments", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        objBiz = Nothing

        'If this fails, make sure ASPNET user has appropriate rights. IUSR_<servername> shouldn't be needed if impersonate=false in web.config.
        'Also, Forms authentication and Anonymous access accounts need full control of the tempdir directory

        File.Delete(Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID") & "\" & Filename)

        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True

        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        ' Dropping the highlight and page index lets the rebind start on the first page with no
        ' row selected.
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        BindData(Session("CompanyDatagridType"))
' Normal completion also falls through to L0, but Err.Number is nonzero only after an error jumped
' here, so the message appears only then.
L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' First step of the attachment delete. It needs a highlighted grid row, then turns the button
    ''' into "Are you sure?" and enables Yes and No, so that DeleteYes_Click or DeleteNo_Click
    ''' finishes the action.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' With no highlighted row, only a client-side MsgBox is written and the buttons stay as
        ' they were.
        If IsNothing(Session("HighlightedCompanyDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Attachment to delete.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = "Are you sure?"
        DeleteAttachment.Enabled = False

        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
L0:
    End Sub

    ''' <summary>
    ''' Sends the selected attachment to the browser as a download. The bare file name is found as
    ''' in DeleteYes_Click, and the file is read from the AttachmentUNC folder for this company.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        Dim Filename As String, strPos
        Dim intLocate As Integer
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' With no selected row this line raises an error, which leads to the "select an
        ' Attachment" message at L0.
        Filename = DataGrid1.SelectedItem.Cells(2).Text

        intLocate = 1
        Do While intLocate <> 0
            intLocate = InStr(Filename, "\")
            Filename = Mid(Filename, intLocate + 1)
        Loop

        Dim strFilenameURL As String = Session("AttachmentURL") & "/Company" & Session("RecordLockCompanyID") & "/" & Filename

        Dim strFilenameUNC = Session("AttachmentUNC") & "/Company" & Session("RecordLockCompanyID") & "/" & Filename

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & Filename & """")

        Dim filepath As String
        filepath = Path.GetFileName(strFilenameURL)

        ' Clear discards page output buffered so far, so the body carries only the file bytes.
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", ("attachment; filename=""" & Filename & """"))

        Response.Flush()
        Response.WriteFile(strFilenameUNC)
        ' SuppressContent keeps the page's own rendered markup from being sent after the file.
        Response.Flush() : Response.SuppressContent = True
L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub


    ''' <summary>
    ''' Opens the selected attachment in a new browser window. It writes a script that calls
    ''' window.open with a URL made from AttachmentURL, the company folder and the bare file name.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim strLink As String
        Dim Filename As String, strPos
        Dim intLocate As Integer
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Filename = DataGrid1.SelectedItem.Cells(2).Text

        intLocate = 1
        Do While intLocate <> 0
            intLocate = InStr(Filename, "\")
            Filename = Mid(Filename, intLocate + 1)
        Loop

        strLink = Session("AttachmentURL") & "/Company" & Session("RecordLockCompanyID") & "/" & Filename
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes in the link so it stays inside the
        ' single-quoted script string.
        Response.Write("window.open(" & "'" & System.Web.HttpUtility.JavaScriptStringEncode(strLink) & "'" & ")" & vbLf)
        Response.Write("</script>" & vbLf)

L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to the attachment list and rebinds it from the first page with no row
    ''' highlighted and no sort.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attachments")
        'turn off highlighting
        Session.Remove("HighlightedCompanyDatagridID")
        'set pageindex back to zero
        Session.Remove("CompanyPageIndex")
        'remove sort information
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session.Item("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' Adds an attribute and value to the company. NewData is filled with "Field = value" strings
    ''' in slots 0 to 8, and EAGet first rejects a name already used. EASave then stores the pair,
    ''' with create and modified stamps. Afterwards the inputs are cleared, the panel switches to
    ''' the attribute controls and the grid rebinds as Attributes. Errors jump to L0, which shows
    ''' Err.Description.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()

        Dim NewData(255)
        Dim NewAttribute
        Dim strDateTime As String
        Dim objBiz As Object
        Dim rs As New ADODB.Recordset

        Dim CompanyAttribute, Criteria, LoginType, LoginID, AgentID
        Dim AttributeID As Long
        Dim Result, SessionID, LoginDate, FieldList

        'lets first make sure this company doesn't already have this attribute
        If Trim(Attribute.Text).Length Then
            ' Quotes are doubled for the SQL literal. Blank input stores an empty string, not
            ' NULL.
            NewData(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            NewData(0) = "Attribute = ''"
        End If
        If Trim(AttributeValue.Text).Length Then
            NewData(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            NewData(1) = "AttributeValue = ''"
        End If

        NewData(2) = "EAModule = 'Company'"
        NewData(3) = "EAModuleID = " + Session("RecordlockCompanyID")
        NewData(4) = "AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"


        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            ' The duplicate check matches only the attribute name for this company in the Company
            ' module; the value is ignored. Any match, up to 9999 rows, blocks the save.
            rs = .EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' AND EAModuleID = '" & Session("RecordlockCompanyID") & "' And EAModule = 'Company'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        Result = rs.RecordCount
        If Result > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " This Attribute already exists for this Company. Please specify a unique Attribute.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            rs.Close()
            Exit Sub
        End If

        rs.Close()
        objBiz = Nothing

        If Not Trim(CStr(Now())).Length = 0 And IsDate(Now()) Then
            strDateTime = ""
            Dim dtNow As Date = Now()
            ' Parts are joined without zero padding, so a time of 9:05:07 is written as "9:5:7".
            strDateTime = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

            NewData(5) = "CreateDate = '" & Trim(strDateTime) & "'"
        Else
            NewData(5) = "CreateDate = NULL"
        End If

        If Not Trim(CStr(Now())).Length = 0 And IsDate(Now()) Then
            strDateTime = ""
            ' Now() is called again here, so LastModifiedDate can differ from CreateDate when a
            ' second passes between the two calls.
            Dim dtNow As Date = Now()
            strDateTime = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

            NewData(6) = "LastModifiedDate = '" & Trim(strDateTime) & "'"
        Else
            NewData(6) = "LastModifiedDate = NULL"
        End If

        ' Submitter and LastModifiedBy are set only when LoginID is non-blank; otherwise slots 7
        ' and 8 stay empty.
        If Trim(Session("LoginID")).Length Then
            AgentID = Trim(Session("LoginID"))
            NewData(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If
        If Trim(Session("LoginID")).Length Then
            NewData(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            AttributeID = .EASave("Attribute", "AttributeID", NewData, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        objBiz = Nothing

        'clear the contents of the attribute and attribute value
        Attribute.Text = ""
        AttributeValue.Text = ""

        'clear the selected items in the Attributes and Value dropdownboxes
        If AttributesList.Items.Count > 0 Then
            ' The first list item's text is blanked and selected, so neither dropdown shows a
            ' choice.
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If
        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If

        'deselect journal
        JournalEntry.Visible = False
        ' The journal controls are hidden, the attribute controls shown and the attachment
        ' controls hidden below. AttributesButton is disabled as the current view, while the
        ' journal and attachment buttons stay enabled for switching.
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False

        JournalEntriesButton.Enabled = True

        SelectPreDefinedAttributeLabel.Visible = True
        OrLabel.Visible = True
        CreateNewAttributeLabel.Visible = True
        AttributesList.Visible = True
        ValuesList.Visible = True
        AttributeValue.Visible = True
        Attribute.Visible = True

        SaveAttribute.Visible = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True

        ValueLabel1.Visible = True
        ValueLabel2.Visible = True

        AttributesButton.Enabled = False

        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False

        Attachments.Enabled = True

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attributes")
        'remove recordlocks
        Session.Remove("RecordLockCompanyAttributeID")
        Session.Remove("RecordLockCompanyAttributeIDTryAndGetLock")
        'remove highlighted datagridid
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        BindData(Session("CompanyDatagridType"))
L0:
        If Err.Number <> 0 Then
            ' Double quotes in the error text are doubled so they do not end the VBScript string
            ' literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Err.Description, """", """""") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub


    ''' <summary>
    ''' First step of deleting an attribute. It needs DBID to hold a non-blank value, then asks for
    ''' confirmation and enables the Yes and No buttons that finish or cancel the delete.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attribute to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttribute.Text = Application(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False

        DeleteAttributeYes.Enabled = True
        DeleteAttributeNo.Enabled = True
L0:
    End Sub

End Class
