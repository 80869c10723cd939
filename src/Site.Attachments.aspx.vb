Partial Public Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Second step of the two-step attachment delete, reachable only after DeleteAttachment_Click
    ''' enables DeleteYes. It takes the file name from the third cell of the selected grid row,
    ''' deletes the matching Attachments row through EADelete and then the file itself, and finally
    ''' puts the buttons back to their idle state and rebinds the grid.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        ' With Tracing set to "False", any runtime error jumps to L0 and is shown as a message
        ' box. With any other value the error propagates to ASP.NET.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim FileName As Object
        Dim Result, Criteria As String
        Dim Position As Integer
        Dim BeldaLiaObject As Object
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        ' SelectedItem is Nothing when no row is selected, so reading Cells raises an error. With
        ' trapping on, that error reaches L0 and produces the "Please select an Attachment"
        ' message.
        FileName = DataGrid1.SelectedItem.Cells(2).Text
        Position = 1
        ' Keeps only the text after the last backslash. Each pass cuts through the first backslash
        ' it finds. Once none is left, InStr returns 0, Mid(FileName, 1) returns the whole string
        ' and the loop stops. For "\\host\share\Site12\plan.pdf" the passes leave
        ' "\host\share\Site12\plan.pdf", then "host\share\Site12\plan.pdf", and so on down to
        ' "plan.pdf".
        While Position <> 0
            Position = InStr(FileName, "\")
            FileName = Mid(FileName, Position + 1)
        End While
        ' The criteria rebuild the full path exactly as AddAttachment_Click stores it in the
        ' FileName column: attachment root, "\Site" plus the site ID, then the bare name. The row
        ' matches only when the grid's file name and the session's site ID agree with that saved
        ' path. Single quotes are doubled for the SQL literal.
        Criteria = "EAModule = 'Site' And Filename = '" & Replace(Session("AttachmentUNC") & "\Site" & Session("RecordLockSiteID") & "\" & FileName, "'", "''") & "'"
        BeldaLiaObject = CreateObject("BeldaLia.biz")
        Result = BeldaLiaObject.EADelete("Attachments", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        BeldaLiaObject = Nothing
        ' The record is removed before the file. If File.Delete raises an error, the row is
        ' already gone and control jumps to L0, skipping the button reset and the rebind below.
        System.IO.File.Delete(Session("AttachmentUNC") & "\Site" & Session("RecordLockSiteID") & "\" & FileName)
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("RecordLockSiteAttachmentID")
        Session.Remove("SitePageIndex")
        BindData(Session("SiteDatagridType"))
L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' First step of the delete. It refuses when no grid row has been highlighted. Otherwise it
    ''' turns the Delete Attachment button into a disabled "Are you sure?" prompt and enables
    ''' DeleteYes and DeleteNo, whose handlers finish or cancel the delete.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(Session("HighlightedSiteDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
L0:
    End Sub

    ''' <summary>
    ''' Sends the selected attachment to the browser as a download. The name is cut to its last
    ''' backslash segment, as in DeleteYes_Click, and the file is read from the site folder under
    ''' AttachmentUNC. Any error, including no selected row, shows the "Save to Disk" prompt.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim FileName As String = DataGrid1.SelectedItem.Cells(2).Text
        Dim Position As Integer = 1
        While Position <> 0
            Position = InStr(FileName, "\")
            FileName = Mid(FileName, Position + 1)
        End While
        Dim DownloadName As String
        Dim FilePath As Object
        Dim FileUrl As String = Session("AttachmentURL") & "/Site" & Session("RecordLockSiteID") & "/" & FileName
        FilePath = Session("AttachmentUNC") & "/Site" & Session("RecordLockSiteID") & "/" & FileName
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & FileName & """")
        DownloadName = System.IO.Path.GetFileName(FileUrl)
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & FileName & """")
        ' Headers are flushed before WriteFile streams the bytes. SuppressContent then stops the
        ' page's own markup from being appended after the file content.
        Response.Flush()
        Response.WriteFile(FilePath)
        Response.Flush() : Response.SuppressContent = True
L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to Save to Disk") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window by writing a script into the response.
    ''' The script calls window.open on the attachment's URL, built from AttachmentURL, "/Site" plus
    ''' the site ID, and the bare file name.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim FileName As String = DataGrid1.SelectedItem.Cells(2).Text
        Dim Position As Integer = 1
        While Position <> 0
            Position = InStr(FileName, "\")
            FileName = Mid(FileName, Position + 1)
        End While
        Dim FileUrl As String = Session("AttachmentURL") & "/Site" & Session("RecordLockSiteID") & "/" & FileName
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes, so the URL cannot close the
        ' single-quoted script literal early.
        Response.Write("window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(FileUrl) & "')" & vbLf)
        Response.Write("</script>" & vbLf)
L0:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to the Attachments view. Page index, highlight and all three sort keys are
    ''' cleared so the previous view's paging and sorting do not carry into the rebind.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Session.Remove("SiteDatagridType")
        Session.Add("SiteDatagridType", "Attachments")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")
        Session.Remove("SiteSearchSortColumn")
        Session.Remove("SiteSearchSortOrder")
        Session.Remove("SiteSearchSortColumnNumber")
        BindData(Session("SiteDatagridType"))
L0:
    End Sub

    ''' <summary>
    ''' Adds a new attribute to the current site. It calls SaveDirtyData first and builds FieldList
    ''' as "Column = value" strings. It rejects a name that already exists for this site, then saves
    ''' through EASave. Finally it blanks the inputs, swaps the panels and rebinds the grid in the
    ''' Attributes view.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Dim FieldList(255) As Object
        Dim NewID As Long
        Dim BeldaLiaObject As Object
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        If Trim(Attribute.Text).Length <> 0 Then
            FieldList(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            FieldList(0) = "Attribute = ''"
        End If
        If Trim(AttributeValue.Text).Length <> 0 Then
            FieldList(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            FieldList(1) = "AttributeValue = ''"
        End If
        FieldList(2) = "EAModule = 'Site'"
        FieldList(3) = "EAModuleID = " + Session("RecordlockSiteID")
        FieldList(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        BeldaLiaObject = CreateObject("BeldaLia.biz")
        Dim RecordCount As Object
        Dim DateString As String
        Dim Submitter As Object
        ' Duplicate check: any row with the same trimmed attribute name, this site ID and module
        ' 'Site' aborts the save with a message, and the recordset is closed on the way out.
        rs = BeldaLiaObject.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' AND EAModuleID = '" & Session("RecordlockSiteID") & "' and EAModule = 'Site'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = rs.RecordCount
        If RecordCount > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Attribute already exists for this Site. Please specify a unique Attribute.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            rs.Close()
            Exit Sub
        End If
        rs.Close()
        BeldaLiaObject = Nothing
        If Not Trim(Now).Length = 0 And IsDate(Now) Then
            DateString = ""
            Dim dtNow As Date = Now
            ' Date parts are joined without zero padding, so single-digit months, days, hours,
            ' minutes and seconds appear as one digit.
            DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            FieldList(5) = "CreateDate = '" & Trim(DateString) & "'"
        Else
            FieldList(5) = "CreateDate = NULL"
        End If
        If Not Trim(Now).Length = 0 And IsDate(Now) Then
            DateString = ""
            Dim dtNow As Date = Now
            DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            FieldList(6) = "LastModifiedDate = '" & Trim(DateString) & "'"
        Else
            FieldList(6) = "LastModifiedDate = NULL"
        End If
        ' When LoginID is blank, slots 7 and 8 stay Nothing and no Submitter or LastModifiedBy
        ' pair is sent.
        If Trim(Session("LoginID")).Length <> 0 Then
            Submitter = Trim(Session("LoginID"))
            FieldList(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If
        If Trim(Session("LoginID")).Length <> 0 Then
            FieldList(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If
        BeldaLiaObject = CreateObject("BeldaLia.biz")
        NewID = BeldaLiaObject.EASave("Attribute", "AttributeID", FieldList, Session("LoginType"), Session("LoginID"), Session.SessionID)
        BeldaLiaObject = Nothing
        Attribute.Text = ""
        AttributeValue.Text = ""
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If
        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If
        ' Panel switch: the attribute controls are shown, with the attributes button disabled
        ' because it is the current view. The journal and attachment controls are hidden and their
        ' buttons enabled for switching.
        JournalEntry.Visible = False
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
        Session.Remove("SiteDatagridType")
        Session.Add("SiteDatagridType", "Attributes")
        Session.Remove("RecordLockSitetAttributeID")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")
        BindData(Session("SiteDatagridType"))
L0:
    End Sub

    ''' <summary>
    ''' First step of the attribute delete, gated on DBID holding a value. VB's Trim returns an
    ''' empty string for Nothing, so the non-short-circuit Or does not fail when Text is Nothing.
    ''' When the check passes, the Delete button becomes a disabled prompt and DeleteAttributeYes
    ''' and DeleteAttributeNo are enabled.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attribute to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAttribute.Text = Application(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False
        DeleteAttributeYes.Enabled = True
        DeleteAttributeNo.Enabled = True
L0:
    End Sub

End Class
