' Resets the company maintenance page and uploads file attachments for the company currently held
' in the session. ClearCompany blanks the text fields, refills the State, Status, SLA, Category
' and Connectivity lists from a late-bound COM business object, empties the grid, and disables the
' actions that need a selected company while removing the session key RecordLockCompanyID.
' AddAttachment_Click requires that key, reduces the uploaded name to a bare file name, writes the
' file into a per-company folder, and then records it through SaveAttachmentRecord, which deletes
' the written file if the save raises. Both subs send errors to Err_Handler only when session
' Tracing is "False".
Imports System.Data.SqlClient
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.Math
Partial Public Class Company
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Puts the page into an empty, new-company state; the session keys it removes or sets are the
    ''' ones AddAttachment_Click and the grid binding read later.
    ''' </summary>
    Sub ClearCompany()
        ' With Tracing holding anything other than "False", no handler is installed, so errors
        ' leave the sub instead of reaching Err_Handler.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'If this record is "Dirty" then data was returned to the form and we want to leave it alone
        ClearDirtyData()

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objCOMObject
        Dim RS As New ADODB.Recordset()

        ' Application holds display text keyed by the session language followed by an English
        ' phrase, so the label text depends on both parts matching a stored key.
        Label1.Text = Application(Session("Language") & " Company Information")
        Name.Text = ""
        Address.Text = ""
        Phone.Text = ""
        Fax.Text = ""
        City.Text = ""
        Comment.Text = ""
        Zip.Text = ""
        Vendor.Text = ""
        Website.Text = ""
        Country.Text = ""
        DBID.Text = ""
        StartDate.Text = ""
        EndDate.Text = ""
        RenewalDate.Text = ""
        ExpiryDate.Text = ""

        BusinessUnitDropdown.Items.Clear()
        SiteDropDown.Items.Clear()

        OrganizationDropDown.Items.Clear()
        DepartmentDropDown.Items.Clear()
        ContactDropDown.Items.Clear()

        '"Forget" current record ID
        Session.Remove("RecordLockCompanyID")
        '"Forget" the rownumber that was highlighted in the datagrid
        Session.Remove("HighlightedCompanyDatagridID")
        'Forget the datagrid page index
        Session.Remove("CompanyPageIndex")

        Session.Remove("OriginalCompanyName")

        State.Items.Clear()
        ' The blank first entry gives each dropdown a "nothing selected" choice; if the recordset
        ' is empty, it is the only item.
        State.Items.Add(" ")
        ' A fresh COM object is created for each list and released after its recordset is closed;
        ' each call passes login type, login ID and session ID.
        objCOMObject = CreateObject("EasyAccess.biz")
        RS = objCOMObject.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is only attempted when rows exist, because an empty recordset is already at
        ' EOF.
        If RS.EOF = False Then
            RS.MoveFirst()
            Do While RS.EOF = False
                State.Items.Add(New ListItem(RS("State").Value))
                RS.MoveNext()
            Loop
        End If
        RS.Close()
        objCOMObject = Nothing

        Status.Items.Clear()
        Status.Items.Add(" ")
        objCOMObject = CreateObject("EasyAccess.biz")
        RS = objCOMObject.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
        End If
        ' This loop sits outside the EOF check but still works on an empty recordset, since EOF is
        ' already true and the body never runs.
        Do While RS.EOF = False
            Status.Items.Add(RS("CompanyStatus").Value)
            RS.MoveNext()
        Loop
        RS.Close()
        objCOMObject = Nothing

        SLA.Items.Clear()
        SLA.Items.Add(" ")
        objCOMObject = CreateObject("EasyAccess.biz")
        RS = objCOMObject.getSLAShortList("Company", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
        End If
        Do While RS.EOF = False
            SLA.Items.Add(RS("SLAName").Value)
            RS.MoveNext()
        Loop
        RS.Close()
        objCOMObject = Nothing

        Category.Items.Clear()
        Category.Items.Add(" ")
        objCOMObject = CreateObject("EasyAccess.biz")
        RS = objCOMObject.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
        End If
        Do While RS.EOF = False
            Category.Items.Add(RS("CompanyCategory").Value)
            RS.MoveNext()
        Loop
        RS.Close()
        objCOMObject = Nothing

        Connectivity.Items.Clear()
        Connectivity.Items.Add(" ")
        objCOMObject = CreateObject("EasyAccess.biz")
        RS = objCOMObject.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
        End If
        Do While RS.EOF = False
            Connectivity.Items.Add(RS("Connectivity").Value)
            RS.MoveNext()
        Loop
        RS.Close()
        objCOMObject = Nothing
        'Clear the datagrids.
        DataGrid1.DataSource = Nothing
        ' The page index is reset to 0 before binding so the emptied grid does not keep the page
        ' number of the previous company.
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        NumFoundLabel.Text = ""
        PageLabel1.Text = ""

        SaveCompany.Text = Application(Session("Language") & " Save")

        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyDatagridType")
        ' "Clear" marks the grid as showing nothing; AddAttachment_Click later replaces it with
        ' "Attachments" and passes the value to BindData.
        Session.Add("CompanyDatagridType", "Clear")

        '"Forget" current Attribute association record ID
        Session.Remove("RecordLockCompanyAttributeID")

        DeleteCompany.Text = Application(Session("Language") & " Delete")
        ' Delete, confirmation, attachment and related-record buttons are disabled because no
        ' company ID is held in the session after the removal above.
        DeleteCompany.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        'Image Attachment                
        ShowAttachment.Enabled = False
        SaveToDisk.Enabled = False
        DeleteAttachment.Enabled = False
        AddAttachment.Enabled = False

        SaveAttribute.Enabled = False
        SaveJournal.Enabled = False
        ShowOpenIncidents.Enabled = False
        ShowChangeRequests.Enabled = False
        ShowProjects.Enabled = False
        ShowAudit.Enabled = False
        ShowJournalEntries.Enabled = False
        ShowAssociations.Enabled = False
        ShowAttributes.Enabled = False
        ShowAssets.Enabled = False
        ShowAttachments.Enabled = False
        ShowCategorizations.Enabled = False

        SaveJournal.Enabled = False
        SaveJournal.Text = Application(Session("Language") & " Save Journal Entry")
        '"Forget" current Journal Entry ID
        Session.Remove("RecordLockCompanyJournalEntryID")
        '"Forget" current Attribute association record ID
        Session.Remove("RecordLockCompanyAttributeID")

        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntry.Text = Application(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        ' The Journal Entries and Attributes panel buttons stay disabled until a company is
        ' selected; AddAttachment_Click re-enables them.
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = False
        JournalEntry.Text = ""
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
        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute")
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False
        AttributesButton.Enabled = False
        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False
        Attachments.Enabled = False
        Exit Sub
' Reached only when On Error was installed; the location string names the page and sub so the
' report identifies where the error was raised.
Err_Handler:
        'Send email that contains the details of the problem
        Dim errorNumber As String
        Dim errorDescription As String
        Dim ErrorLocation As String
        Dim Recipients As String
        Dim FromAddress As String
        errorNumber = Err.Number
        ' Apostrophes are stripped from the error text before it is passed on.
        errorDescription = Replace(Err.Description, "'", "")
        ErrorLocation = "Page: Company.aspx Sub: ClearCompany"
        Recipients = Application("SysAdminEmailAddresses")
        FromAddress = "Easy Access Application System Services"
        Send_Error(errorNumber, errorDescription, ErrorLocation, Recipients, FromAddress)
    End Sub

    ''' <summary>
    ''' Uploads the chosen file for the company whose ID is in RecordLockCompanyID, then switches
    ''' the lower panel to the attachments view and rebinds the grid.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' The session is abandoned here before redirecting, so any remaining session values
            ' are discarded along with the expired login.
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Ret As Object

        ' After ClearCompany this key is absent, so an attachment cannot be added until a company
        ' is saved or selected.
        If Session("RecordLockCompanyID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating a Company to save an Attachment. Please save this Company first, or select an existing Company.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty posted file name means the Browse button was not used.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim index As Integer
        Dim LocalName As String
        Dim SlashPos As String
        Dim rs As New ADODB.Recordset

        Dim FileName As String
        FileName = FileInput.PostedFile.FileName

        SlashPos = FileName
        index = 1
        ' Strips every leading part up to each backslash. Example: "C:\docs\a.txt" gives
        ' "docs\a.txt", then "a.txt"; InStr then returns 0, Mid(…, 1) keeps "a.txt", and the loop
        ' stops.
        While index <> 0
            index = InStr(SlashPos, "\")
            SlashPos = Mid(SlashPos, index + 1)
        End While
        ' Path.GetFileName also removes any forward-slash directory parts that the backslash loop
        ' did not handle.
        SlashPos = Path.GetFileName(SlashPos)
        ' A blocked name stops the upload before any folder is created or any file is written.
        If IsBlockedAttachment(SlashPos) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        LocalName = Server.MapPath(".")
        ' Target is AttachmentUNC\Company<ID>\<name>; with ID 42 and name a.txt it becomes
        ' ...\Company42\a.txt.
        FileName = Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID") & "\" & SlashPos

        Dim CompanyFolder As String
        CompanyFolder = Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID")
        ' The resolved parent folder of the target must equal the company folder, compared without
        ' case and with its trailing backslash trimmed; OrElse stops at the first failing test, so
        ' ".", ".." and empty names are refused before any path is resolved.
        If SlashPos = "" OrElse SlashPos = "." OrElse SlashPos = ".." OrElse Not String.Equals(Path.GetDirectoryName(Path.GetFullPath(FileName)), Path.GetFullPath(CompanyFolder).TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'See if this file already exists on the server
        If File.Exists(FileName) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " A file by this name is already attached to the Company. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if there is a folder for this company created on the server
        If Not Directory.Exists(Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID")) Then
            ' The company folder is created on the first attachment for that company.
            Directory.CreateDirectory(Session("AttachmentUNC") & "\Company" & Session("RecordLockCompanyID"))
        End If
        ' The file is written before the attachment record is saved. If EASave then raises an
        ' error, the file is removed so that a retry with the same name can succeed.
        FileInput.PostedFile.SaveAs(FileName)

        ' Only indexes 0 to 5 are filled; each entry is a "column = value" fragment passed to
        ' EASave.
        Dim FieldValues(2555) As Object

        Dim theDate As String
        Dim dtNow As Date = Date.Now
        ' Date parts are not zero-padded, so a month of 3 and a minute of 7 appear as "3" and "7".
        theDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        FieldValues(0) = "EAModule = 'Company'"
        FieldValues(1) = "EAModuleID = " & Session("RecordLockCompanyID")
        ' The full server path is stored, not just the file name; single quotes are doubled so the
        ' value stays inside its quoted literal.
        FieldValues(2) = "FileName = '" & Replace(FileName, "'", "''") & "'"
        FieldValues(3) = "FileDate = '" & theDate & "'"
        FieldValues(4) = "FileSize = " & FileInput.PostedFile.ContentLength
        FieldValues(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'"

        Dim objCOMObject As Object
        objCOMObject = CreateObject("EasyAccess.biz")

        ' If the save raises, SaveAttachmentRecord deletes the file and rethrows, so control jumps
        ' to Err_Handler and the view reset below is skipped.
        Ret = SaveAttachmentRecord(objCOMObject, FieldValues, FileName)

        'Now Tidy Up our system resources
        objCOMObject = Nothing

        AttachmentComments.Text = ""

        ' Hides the journal and attribute controls and shows the attachment controls, leaving the
        ' Attachments button disabled while its own view is displayed.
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
        ' The grid type, highlighted row, page index and selected attachment are reset so BindData
        ' shows the first page of attachments, including the new file, with nothing selected.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attachments")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        'Forget current atachment record ID
        Session.Remove("RecordLockCompanyAttachmentID")
        BindData(Session("CompanyDatagridType"))
        Exit Sub
Err_Handler:
        'Send email that contains the details of the problem
        Dim errorNumber As String
        Dim errorDescription As String
        Dim ErrorLocation As String
        Dim Recipients As String
        Dim FromAddress As String
        errorNumber = Err.Number
        errorDescription = Replace(Err.Description, "'", "")
        ErrorLocation = "Page: Company.aspx Sub: AddAttachment"
        Recipients = Application("SysAdminEmailAddresses")
        FromAddress = "Easy Access Application System Services"
        Send_Error(errorNumber, errorDescription, ErrorLocation, Recipients, FromAddress)
    End Sub

    ' Saves the attachment record. If the save raises an error, the file just written is removed.
    Private Function SaveAttachmentRecord(ByVal objCOMObject As Object, ByVal FieldValues() As Object, ByVal FileName As String) As Object
        ' The catch covers every exception; Throw rethrows the original so the caller's error
        ' handling still sees it after the orphaned file is removed.
        Try
            Return objCOMObject.EASave("Attachments", "AttachmentID", FieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Catch
            File.Delete(FileName)
            Throw
        End Try
    End Function

End Class
