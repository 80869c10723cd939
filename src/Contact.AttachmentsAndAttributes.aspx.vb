Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Partial Public Class Contact
    Inherits System.Web.UI.Page

#Region " Code Behind "

    ''' <summary>
    ''' Starts an attachment delete by switching the Delete button into its confirmation state, but
    ''' only when a grid row is highlighted.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        ' Errors jump to ErrorHandler only when tracing is off; with tracing on they propagate
        ' unhandled. The empty ErrorHandler below means a failure just ends the handler silently.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A session without LoggedIn has expired, so the user is sent to the login page with a
        ' flag saying why.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' *********************************************************************************************
        ' user is being sure to delete an attachment
        ' *********************************************************************************************
        If IsNothing(Session("HighlightedContactDatagridID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                        & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' enable/disable sure/not sure buttons
            DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
            ' The Delete button is disabled while Yes and No are enabled, so the user must answer
            ' the confirmation before deleting again.
            DeleteAttachment.Enabled = False
            DeleteYes.Enabled = True
            DeleteNo.Enabled = True
        End If

        ' Exit Sub keeps a successful run from falling into the error label.
        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Streams the selected attachment file to the browser as a download, reading it from the UNC
    ''' share rather than the web URL.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AttachURL As String         ' attachment URL
        Dim AttachUNC As String         ' attachment UNC
        Dim Location As String          ' Location in string
        Dim FileName As String          ' filename only
        Dim StartLocation As Integer    ' Start location in string

        ' *********************************************************************************************
        ' user is bringing up attachment to either display or save to disk
        ' *********************************************************************************************
        FileName = DataGrid1.SelectedItem.Cells(2).Text ' get text of Attachment
        ' Seeding StartLocation with a nonzero value makes the loop run at least once.
        StartLocation = 1
        ' loop through text to strip out filename into FilePath
        Do While StartLocation <> 0
            ' Each pass drops everything up to and including the first backslash. For
            ' "C:\docs\a.pdf": InStr gives 3, leaving "docs\a.pdf"; then 5, leaving "a.pdf"; then
            ' 0, and Mid from position 1 keeps "a.pdf" and ends the loop.
            StartLocation = InStr(FileName, "\")
            FileName = Mid(FileName, StartLocation + 1)
        Loop

        AttachURL = Session("AttachmentURL") & "/Contact" & Session("RecordLockContactID") & "/" & FileName

        ' Each contact's files live in a folder named "Contact" followed by the contact ID, under
        ' both the URL root and the UNC root.
        AttachUNC = Session("AttachmentUNC") & "/Contact" & Session("RecordLockContactID") & "/" & FileName

        ' The octet-stream type plus an attachment Content-Disposition makes the browser save the
        ' file instead of rendering it.
        Response.ContentType = "application/octet-stream"

        'Add a header
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & FileName & """")

        Dim sFilename As String = System.IO.Path.GetFileName(AttachURL) ' FILENAME

        'Clears the buffer stream
        Response.Clear()

        'Again
        Response.ContentType = "application/octet-stream"

        'Add a header
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & FileName & """")

        'Flush the buffer stream before writing
        Response.Flush()

        'Actually write the file to the client
        'Basically Response.BinaryWrite, but the file writes directly to the response stream
        Response.WriteFile(AttachUNC)
        ' SuppressContent stops the page's own markup from being appended after the file bytes;
        ' with no Exit Sub, execution then reaches ErrorHandler, where Err.Number is 0 and nothing
        ' happens.
        Response.Flush() : Response.SuppressContent = True

ErrorHandler:
        ' With no row selected, SelectedItem is Nothing and the Cells access raises an error, so
        ' any failure here is reported as a missing selection.
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
            & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window through a script written into the
    ''' response, so the browser fetches it by URL.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AttachmentsURL As String    ' attached URL
        Dim Location As String          ' Location in string
        Dim FilePath As String          ' File path and name
        Dim FileName As String          ' File name only
        Dim StartLocation As Integer    ' Start location in string

        ' *********************************************************************************************
        ' user is bringing up attachment to either display or save to disk
        ' *********************************************************************************************

        FilePath = DataGrid1.SelectedItem.Cells(2).Text 'get text of Attachment
        ' Same backslash-stripping loop as in SaveToDisk_Click: it ends once no backslash is left,
        ' leaving only the file name.
        StartLocation = 1
        ' loop through text to strip out filename into FileName        
        Do While StartLocation <> 0
            StartLocation = InStr(FilePath, "\")
            FilePath = Mid(FilePath, StartLocation + 1)
        Loop
        FileName = FilePath

        ' The web URL is used here, not the UNC path, because the client's browser must be able to
        ' reach it.
        AttachmentsURL = Session("AttachmentURL") & "/Contact" & Session("RecordLockContactID") & "/" & FileName

        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes so the URL cannot break out of the
        ' single-quoted window.open argument.
        Response.Write("window.open('" & HttpUtility.JavaScriptStringEncode(AttachmentsURL) & "')" & vbLf)
        Response.Write("</script>" & vbLf)


        ' put up messagebox if any error
ErrorHandler:
        ' Reached on success too, since there is no Exit Sub above; the message shows only when an
        ' error was raised, e.g. no selected row.
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
            & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to attachment mode and drops selection, paging and sort state, so the
    ''' rebound grid starts unselected on its first page with default order.
    ''' </summary>
    Private Sub ShowAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachments.Click

        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Attachments")

        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactSearchSortColumn")
        Session.Remove("ContactSearchSortOrder")
        Session.Remove("ContactSearchSortColumnNumber")
        BindData(Session("ContactDatagridType"))


    End Sub

    ''' <summary>
    ''' Saves a new attribute/value pair for the locked contact, refusing a name that already exists
    ''' for that contact, then resets the panel to attribute mode and rebinds the grid.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        Dim MyAttributeID As Long
        Dim EAAttributeData As Object
        ' Each element holds one "Column = value" assignment for EASave; only indexes 0 to 8 are
        ' filled here.
        Dim Args(255) As Object
        Dim myRecordset As New ADODB.Recordset
        Dim ReturnedRecordsCount As Object    ' count of records returned


        Dim searchAttributevalue As String
        Dim CreateDate As String
        ' set up parameters to pass to function call
        If Trim(Attribute.Text).Length Then
            ' Single quotes are doubled so a quote typed by the user stays inside the SQL string
            ' literal.
            Args(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            Args(0) = "Attribute = ''"
        End If
        If Trim(AttributeValue.Text).Length Then
            Args(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            Args(1) = "AttributeValue = ''"
        End If

        Args(2) = "EAModule = 'Contact'"
        Args(3) = "EAModuleID = " + Session("RecordlockContactID")
        Args(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        ' Check for Attribute uniqueness
        EAAttributeData = CreateObject("EasyAccess.biz")
        ' The duplicate check filters on the same trimmed name, this contact ID and the Contact
        ' module, returning at most 9999 rows sorted by name.
        myRecordset = EAAttributeData.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' AND EAModuleID = '" & Session("RecordlockContactID") & "' and EAModule = 'Contact'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'See how many records were found. 
        ReturnedRecordsCount = myRecordset.RecordCount
        ' Any existing row with this name aborts the save; the recordset is closed first and the
        ' message asks for a unique name.
        If ReturnedRecordsCount > 0 Then
            myRecordset.Close()
            EAAttributeData = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
            & Application.Item(Session("Language") & " The Attribute already exists for this Contact. Please specify a unique Attribute.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        myRecordset.Close()
        EAAttributeData = Nothing

        If ((Trim(CStr(System.DateTime.Now)).Length <> 0) And _
            (IsDate(System.DateTime.Now) = True)) Then
            searchAttributeValue = ""
            Dim dtNow As Date = System.DateTime.Now
            ' The timestamp is built as year-month-day hour:minute:second with no zero padding, so
            ' month 3 gives "3", not "03".
            searchAttributeValue = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) _
            & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

            Args(5) = "CreateDate = '" + Trim(searchAttributeValue) + "'"

        Else
            Args(5) = "CreateDate = NULL"
        End If

        If ((Trim(CStr(System.DateTime.Now)).Length <> 0) And _
            (IsDate(System.DateTime.Now) = True)) Then
            searchAttributeValue = ""
            Dim dtNow As Date = System.DateTime.Now
            searchAttributeValue = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) _
            & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

            Args(6) = "LastModifiedDate = '" + Trim(searchAttributeValue) + "'"

        Else
            Args(6) = "LastModifiedDate = NULL"
        End If


        If Trim(Session("LoginID")).Length Then
            Dim OwnerIDTrimmed As Object    ' Used for review information area - creates a change name message
            OwnerIDTrimmed = Trim(Session("LoginID"))
            ' Submitter and LastModifiedBy are added only when the login ID is non-blank;
            ' otherwise those elements stay Nothing.
            Args(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If
        If Trim(Session("LoginID")).Length Then
            Args(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        ' call EasyAccess to save Attribute Data
        EAAttributeData = CreateObject("EasyAccess.biz")
        ' EASave inserts into the Attribute table using the Args assignments and returns the new
        ' row's AttributeID.
        MyAttributeID = EAAttributeData.EASave("Attribute", "AttributeID", Args, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAAttributeData = Nothing

        Attribute.Text = ""
        AttributeValue.Text = ""
        If AttributesList.Items.Count > 0 Then
            ' The first list entry has its text blanked and is selected, leaving both pick-lists
            ' showing an empty choice.
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If

        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If

        ' reset this module's activity buttons
        JournalEntry.Visible = False
        ' The following block hides journal and attachment controls, shows every attribute
        ' control, and disables only the Attributes button, since it is the mode now shown.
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
        ' Attachment Button controls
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

        ' reset some session variables
        Session.Remove("ContactDatagridType")
        ' ContactDatagridType is forced to Attributes so BindData below lists this contact's
        ' attributes, including the new one.
        Session.Add("ContactDatagridType", "Attributes")

        Session.Remove("RecordLockContactAttributeID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")


        ' bind grid again to display new data
        BindData(Session("ContactDatagridType"))

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Starts an attribute delete by arming the Yes/No confirmation buttons; DBID holding no text
    ''' means no attribute row was chosen.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                        & Application.Item(Session("Language") & " Please select an Attribute to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' enable/disable sure/not sure buttons
            DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
            DeleteAttribute.Enabled = False
            DeleteAttributeYes.Enabled = True
            DeleteAttributeNo.Enabled = True
        End If

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Deletes the confirmed attribute, then clears the selection state, rebinds the grid in its
    ''' current mode and restores the delete buttons.
    ''' </summary>
    Private Sub DeleteAttributeYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim SQLstring As String     ' sql string
        Dim EADelete As Object      ' EADelete as object

        Dim Result As String

        Dim myRecordset As New ADODB.Recordset

        'set up attributeid to delete
        SQLstring = "AttributeID = " & Session("RecordLockContactAttributeID") & " And EAModuleID = " & Session("RecordLockContactID") & " And EAModule = 'Contact'"

        ' call EasyAccess to delete Attribute
        EADelete = CreateObject("EasyAccess.biz")
        Result = EADelete.EADelete("Attribute", SQLstring, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EADelete = Nothing

        ' ClearDirtyData runs after the delete and before the grid is rebound.
        ClearDirtyData()

        ' reset some session variables
        Session.Remove("RecordLockContactAttributeID")
        ' The deleted row's ID and the page index are removed so the rebound grid shows no stale
        ' selection.
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")

        ' bind grid again to display new data
        BindData(Session("ContactDatagridType"))

        ' reset display 
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Cancels an attribute delete by putting the Delete button back to its normal label and state
    ''' and disabling Yes and No.
    ''' </summary>
    Private Sub DeleteAttributeNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Resets the buttons back to their original state

        ' user does not want to delete
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

        Exit Sub

ErrorHandler:

    End Sub

#End Region

End Class
