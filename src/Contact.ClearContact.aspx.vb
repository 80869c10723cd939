Imports System.IO

Partial Public Class Contact
    Inherits System.Web.UI.Page

    Public Sub ClearContact()
        If Session("Tracing") = "False" Then On Error GoTo ERROR_HANDLER

        'clears all form field in Contact screen
        '***********************************************************************************************************
        Dim vNumRecords As Object

        Dim rstData As New ADODB.Recordset

        ContactID.Text = ""
        FirstName.Text = ""
        LastName.Text = ""
        Address.Text = ""
        City.Text = ""
        Country.Text = ""
        ZIP.Text = ""
        DBID.Text = ""
        Phone.Text = ""
        Fax.Text = ""
        Pager.Text = ""
        Email.Text = ""
        Notes.Text = ""
        Password.Attributes.Add("value", "")
        Title.Text = ""
        Workstation.Text = ""
        Role.Text = ""
        State.Items.Clear()
        State.Items.Add(" ")
        StartDate.Text = ""
        EndDate.Text = ""
        RenewalDate.Text = ""
        ExpiryDate.Text = ""
        'set default label value for Contacts table in Language table
        Label2.Text = Application(Session("Language") & " Contact Information")


        CompanyDropDown.Items.Clear()
        BusinessUnitDropdown.Items.Clear()
        SiteDropDown.Items.Clear()
        OrganizationDropDown.Items.Clear()
        DepartmentDropDown.Items.Clear()
        SaveContactButton.Text = Application(Session("Language") & " Save")

        'get State dropdown - return all states, no distinct for State table
        '***********************************************
        'the State list is now populated without the use of a stored proc
        'rather than use EAGet and just return the State field from all records I felt
        'it was the cleanist appraoch to add a new method to the biz object - getStates
        'that will not return any data that has some sort of restricted access. The State
        'data is not restricted at all so everyone will see the same list of values
        Dim objBiz As Object = CreateObject("EasyAccess.biz")
        rstData = objBiz.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not rstData.EOF Then
            rstData.MoveFirst()
            While Not rstData.EOF
                State.Items.Add(New System.Web.UI.WebControls.ListItem(rstData.Fields("State").Value))
                rstData.MoveNext()
            End While

        End If

        rstData.Close()
        objBiz = Nothing

        'clear and refill the Default Language drop down since the spanish page is using this one
        If DefaultLanguage.Items.Count < 1 Then
            DefaultLanguage.Items.Add("")
            DefaultLanguage.Items.Add("English")
            DefaultLanguage.Items.Add("Français")
            If Session("Spanish") = True Then
                DefaultLanguage.Items.Add("Español")
            End If
        End If


        'get Company drop downs
        '***********************************************
        vNumRecords = 1
        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")
        objBiz = CreateObject("EasyAccess.biz")
        rstData = objBiz.EAGet("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not rstData.EOF Then
            rstData.MoveFirst()
            While Not rstData.EOF
                CompanyDropDown.Items.Add(rstData.Fields("CompanyName").Value)
                CompanyDropDown.Items.Item(vNumRecords).Text = rstData.Fields("CompanyName").Value
                CompanyDropDown.Items.Item(vNumRecords).Value = rstData.Fields("CompanyID").Value
                vNumRecords = vNumRecords + 1
                rstData.MoveNext()
            End While

        End If

        rstData.Close()
        objBiz = Nothing

        'remove session related to the correct record found by the e-mail link
        Session.Remove("RecordLockContactID")

        'removes the session object that holds which record is highlighted from LoadRecord procedure when called from email link
        Session.Remove("HighlightedContactID")

        'remove page index of Contact
        Session.Remove("ContactPageIndex")

        'remove the highlighted ContactID in datagrid
        Session.Remove("HighlightedContactDatagridID")

        'clears all data in datagrid
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        NumFoundLabel.Text = ""
        PageLabel1.Text = ""

        'disables the SelectContact subroutine since the record is cancelled
        SelectContact.Enabled = False

        'changes session to "Clear" - this variable registers the type of data displayed in the datagrid
        'it is used in several other procedures as well
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Clear")

        'remove session used for attribute record locking
        Session.Remove("RecordLockContactAttributeID")

        'set delete button back to Disabled
        DeleteContactButton.Text = Application(Session("Language") & " Delete")
        DeleteContactButton.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        'disable attribute delete buttons
        ShowAttachment.Enabled = False
        ShowAssociations.Enabled = False
        SaveToDisk.Enabled = False
        DeleteAttachment.Enabled = False
        AddAttachment.Enabled = False
        SaveAttribute.Enabled = False
        SaveJournal.Enabled = False

        'remove highlighting on Show buttons
        ShowOpenIncidents.Enabled = False
        ShowChangeRequests.Enabled = False
        ShowProjects.Enabled = False
        ShowAudit.Enabled = False
        ShowJournalEntries.Enabled = False
        ShowAttributes.Enabled = False
        ShowAssets.Enabled = False
        ShowAttachments.Enabled = False

        'disable the Save Journal button
        SaveJournal.Enabled = False

        'set Save Journal Entry button to original text
        SaveJournal.Text = Application(Session("Language") & " Save Journal Entry")

        'set variables so Journal Entry field is reset
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True

        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = False
        JournalEntry.Text = ""

        'set variables so the Attributes tab is reset when record is cancelled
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
        AttributesButton.Enabled = False

        'set variable to dispaly Attachments tab correctly when Changes are canceled
        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False
        Attachments.Enabled = False

        'remove session related to the correct record found by the e-mail link
        Session.Remove("RecordLockContactJournalEntryID")

        'remove session related to the correct record found by the e-mail link
        Session.Remove("RecordLockContactAttributeID")

        'remove hidden data field holding original ContactID... for locking purposes
        Session.Remove("OriginalContactID")
ERROR_HANDLER:
        'exit sub
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        If Session("Tracing") = "False" Then On Error GoTo ERROR_HANDLER

        'Saves the selected file to disk, then puts an entry into the attachment table

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim vSaveResult As Object
        Dim intcount As Integer
        Dim filename, folder, strsource As String
        Dim vDate As String
        Dim vField(2555) As Object
        Dim bizObject As Object
        Dim rstattachments As New ADODB.Recordset

        If Session("RecordLockContactID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating a Contact to save an Attachment. Please save this Contact first, or select an existing Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        filename = FileInput.PostedFile.FileName
        strsource = Replace(filename, "/", "\")
        intcount = 1
        While intcount <> 0
            intcount = InStr(strsource, "\")
            strsource = Mid(strsource, intcount + 1)
        End While
        'strsource contains the original name of the file

        If IsBlockedAttachment(strsource) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'this places the newly uploaded file into a directory specific to the Contact DBID given to the record
        'this is the correct location of where the file will be accessed for deleting or copying the file
        folder = Server.MapPath(".")

        filename = Session("AttachmentUNC") & "\Contact" & Session("RecordLockContactID") & "\" & strsource

        'check whether file exists, if it does, then display error message and exit sub routine
        If System.IO.File.Exists(filename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " A file by this name is already attached to the Contact. Please delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check to see if Contact directory exists - if not then create it
        If System.IO.Directory.Exists(Session("AttachmentUNC") & "\Contact" & Session("RecordLockContactID")) = False Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Contact" & Session("RecordLockContactID"))
        End If

        'save file in the Contact directory
        FileInput.PostedFile.SaveAs(filename)

        Dim dtNow As Date = Now
        vDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        vField(0) = "EAModule = 'Contact'"
        vField(1) = "EAModuleID = " & Session("RecordLockContactID")
        vField(2) = "FileName = '" & Replace(filename, "'", "''") & "'"
        vField(3) = "FileDate = '" & vDate & "'"
        vField(4) = "FileSize = " & FileInput.PostedFile.ContentLength   'Length of browsers file
        vField(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'"
        bizObject = CreateObject("EasyAccess.biz")
        vSaveResult = bizObject.EASave("Attachments", "AttachmentID", vField, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        AttachmentComments.Text = ""

        'field displaying Journal entry and Save Journal button disappears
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

        'rebinds the data to be displayed in datagrid BEFORE information is refreshed and message label appears
        'datagrid data is changed to the currently selected sessions so Open Incidents are not displayed
        'instead it shows all the data sessions are saying they want to currently display - ie: the new details added on Save
        Session.Remove("ContactDatagridType")
        Session.Remove("RecordLockContactAttachmentID")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Attachments")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        BindData(Session("ContactDatagridType"))

ERROR_HANDLER:
        'exit sub
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        'hides yes and no buttons after the user indicates they DO NOT want to proceed with the deletion
        'if variable "LoggedIn" is Null - that means they've pressed the back button after looggin out
        On Error Resume Next

        'If variable "LoggedIn" is Null then redirect to login page
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'sets Delete button to Enabled TRUE, and change text to Delete Attachment -- awaiting new delete
        'button press
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True

        'sets Yes and No buttons to Enabled FALSE
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
    End Sub

    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then On Error GoTo ERROR_HANDLER

        'deletes the file from disk
        'compares the value in DataGrid1 against the attachment table and deletes the record.
        'A re-BindData is done to update the datagrid 

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rstData As New ADODB.Recordset
        Dim strattachdetect, vTempFileName As String
        Dim vWhere As String
        Dim vNumChars As Integer
        Dim vDeleteAttachments As Object

        vTempFileName = DataGrid1.SelectedItem.Cells(2).Text

        vNumChars = 1

        While vNumChars <> 0
            vNumChars = InStr(vTempFileName, "\")
            vTempFileName = Mid(vTempFileName, vNumChars + 1)
        End While
        'vTempFileName contains delete file name

        'vWhere contains the where condition to find the attachment record
        vWhere = "EAModule = 'Contact' And Filename = '" & Replace(Session("AttachmentUNC") & "\Contact" & Session("RecordLockContactID") & "\" & vTempFileName, "'", "''") & "'"
        'delete the record from attachment Table
        vDeleteAttachments = CreateObject("EasyAccess.biz")
        strattachdetect = vDeleteAttachments.EADelete("Attachments", vWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        vDeleteAttachments = Nothing

        'delete the associated file
        System.IO.File.Delete(Session("AttachmentUNC") & "\Contact" & Session("RecordLockContactID") & "\" & vTempFileName)

        'this button will now be Enabled TRUE
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True

        'sets Yes and No buttons to Enabled FALSE
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        'remove the highlighting of the current row in datagrid
        Session.Remove("HighlightedContactDatagridID")

        'removes the session variable that indicates which record has been selected to lock
        Session.Remove("RecordLockContactAttachmentID")

        'removes the session object that holds which record is highlighted from LoadRecord procedure when called from email link
        Session.Remove("HighlightedContactID")

        'remove page index of Contact
        Session.Remove("ContactPageIndex")

        BindData(Session("ContactDatagridType"))

ERROR_HANDLER:
        'error message "There is no selected attachment" is displayed
        'exit sub
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
