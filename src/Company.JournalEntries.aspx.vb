Imports System
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Mail
Imports ADODB
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls

Partial Public Class Company
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Second step of the two-step attribute delete. The error handler is armed only when Tracing
    ''' is exactly "False"; a failure then jumps to PROC_ERR, which resumes at PROC_EXIT with no
    ''' message, so every step after the failure is skipped.
    ''' </summary>
    Private Sub DeleteAttributeYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim Ret As String
        Dim Criteria As String
        Dim objBiz As Object
        Dim rsTemp As New ADODB.Recordset

        ' The delete is limited to the attribute row of the company held in session, under the
        ' Company module. Both IDs are placed into the filter text as they stand.
        Criteria = "AttributeID = " & Session("RecordLockCompanyAttributeID") & " And EAModuleID = " & Session("RecordLockCompanyID") & " And EAModule = 'Company'"

        objBiz = CreateObject("EasyAccess.biz")

        Ret = objBiz.EADelete("Attribute", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing

        ClearDirtyData()

        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        ' Dropping the highlight and page index means later loads of the page start on the first
        ' grid page with no highlighted row, so the row-dependent action buttons stay off.
        Session.Remove("HighlightedAssetAttributeID")
        Session.Remove("RecordLockCompanyAttributeID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("HighlightedCompanyDatagridID")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        ' Returns the confirm pair to its starting state: Delete on, Yes and No off.
        ' DeleteAttributeNo_Click sets the same state.
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False
        BindData(Session("CompanyDatagridType"))
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' Cancels the attribute delete by resetting only the buttons. Nothing is deleted and no
    ''' session value changes.
    ''' </summary>
    Private Sub DeleteAttributeNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Resume PROC_EXIT

    End Sub

    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim objBiz As Object
        Dim rsTemp As New ADODB.Recordset

        ' The list's blank first entry is a single space, which trims to empty, so picking it
        ' takes the Else branch and clears the fields.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then

            Dim AttributeID = AttributesList.SelectedItem.Value
            Dim AttributeName = AttributesList.SelectedItem.Text

            Attribute.Text = Trim(AttributeName)
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' The selected item's value is the attribute name, as filled in Page_Load. Single
            ' quotes in it are doubled so it stays inside the quoted filter. Predefined values
            ' come back sorted by value, at most 99999 rows.
            rsTemp = objBiz.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(AttributeID), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsTemp.EOF Then
                While Not rsTemp.EOF
                    ' Each item shows the value and carries the PreDefinedAttributeID as its item
                    ' value. The blank entry added above stays first, so no value starts out
                    ' chosen.
                    ValuesList.Items.Add(New System.Web.UI.WebControls.ListItem(rsTemp.Fields("AttributeValue").Value, rsTemp.Fields("PreDefinedAttributeID").Value))
                    rsTemp.MoveNext()
                End While
            End If
            rsTemp.Close()
            objBiz = Nothing
            AttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        Else
            ' With no attribute picked, the ID, name and value fields are emptied and the values
            ' list is reduced to one blank entry.
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify Attribute")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If


PROC_EXIT:
        Exit Sub

PROC_ERR:
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' Switches the grid to attributes. Highlight, page index and sort settings are cleared so the
    ''' new grid starts on page one, unsorted, with no selection.
    ''' </summary>
    Private Sub ShowAttributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attributes")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))

    End Sub

    Private Sub SaveJournal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveJournal.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' An empty or whitespace-only entry shows a localized message and exits before anything is
        ' saved.
        If Trim(JournalEntry.Text) = "" Then
            ' The message is written into ErrorMessage as a client-side VBScript MsgBox block,
            ' titled from the MsgBoxTitle session value.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Journal Entry") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(JournalEntry.Text) <> "" Then
            Dim objBiz As Object
            ' Slots 0 to 6 are filled for every save; slots 7 and 8 are added only for an update.
            ' The remaining slots stay Nothing.
            Dim Criteria(255) As Object
            Dim journalNow As Date = Date.Now
            ' The parts are not zero-padded and Hour gives a 24-hour value, so 14:05:09 becomes
            ' "14:5:9". JournalEntryDate and CreateDate receive the same string.
            Dim DateString As String = CStr(Year(journalNow)) & "-" & CStr(Month(journalNow)) & "-" & CStr(Day(journalNow)) & " " & CStr(Hour(journalNow)) & ":" & CStr(Minute(journalNow)) & ":" & CStr(Second(journalNow))

            Dim Ret As Object

            Criteria(0) = "EAModuleID = " & Session("RecordLockCompanyID")
            ' Single quotes in the entry are doubled so the text stays inside the quoted value.
            Criteria(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
            Criteria(1) = Replace(Criteria(1), ";", ";")
            Criteria(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Criteria(3) = "JournalEntryDate = '" & DateString & "'"
            Criteria(4) = "CreateDate = '" & DateString & "'"
            Criteria(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Criteria(6) = "EAModule = 'Company'"

            ' No entry ID in session means a new entry, saved with JournalEntryID as the key
            ' column. Otherwise the existing entry is updated, and the last-modified fields are
            ' added.
            If IsNothing(Session("RecordLockCompanyJournalEntryID")) Then
                objBiz = CreateObject("EasyAccess.biz")
                Ret = objBiz.EASave("JournalEntry", "JournalEntryID", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBiz = Nothing
            Else

                Criteria(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Criteria(8) = "LastModifiedDate = '" & DateString & "'"
                Dim Retl As Long
                ' The entry ID is converted to Long and passed to EAUpdate together with a filter
                ' on that same ID.
                Retl = Session("RecordLockCompanyJournalEntryID")
                objBiz = CreateObject("EasyAccess.biz")
                Ret = objBiz.EAUpdate(Retl, "JournalEntry", "JournalEntryID = " & Session("RecordLockCompanyJournalEntryID"), Replace(Session("LoginID"), "'", "''"), Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBiz = Nothing

            End If
        End If
        ' After a save, the journal panel is shown and its toggle disabled, while the attribute
        ' and attachment panels are hidden and their toggles enabled. This matches Page_Load's
        ' journal branch.
        JournalEntry.Text = ""
        JournalEntry.Enabled = True
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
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
        ' Clearing the entry ID makes the next save insert a new entry. The grid type is set to
        ' journal entries and the page index cleared before the grid is rebound.
        Session.Remove("RecordLockCompanyJournalEntryID")
        Session.Remove("HighlightedCompanyDatagridID")

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "JournalEntries")
        Session.Remove("CompanyPageIndex")
        BindData(Session("CompanyDatagridType"))
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Double quotes in the error text are doubled, and CR and LF become spaces, so the text
        ' fits in one VBScript string literal on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
        Resume PROC_EXIT
    End Sub

    ''' <summary>
    ''' Same reset as ShowAttributes_Click, but it selects the journal entries grid.
    ''' </summary>
    Private Sub ShowJournalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "JournalEntries")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))

    End Sub

    ''' <summary>
    ''' First step of the two-step journal delete. The button's caption becomes the localized "Are
    ''' You Sure?" and the Yes/No pair is enabled.
    ''' </summary>
    Private Sub DeleteJournalEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Are You Sure?")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = True
        DeleteJournalEntryYes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the journal delete by restoring the starting button state.
    ''' </summary>
    Private Sub DeleteJournalEntryNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
    End Sub

    Private Sub DeleteJournalEntryYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim Ret As String
        Dim Criteria As String
        Dim objBiz As Object
        Dim rsTemp As New ADODB.Recordset

        ' The delete is limited to the journal entry whose ID is in session, under this company
        ' and the Company module.
        Criteria = "JournalEntryID = " & Session("RecordLockCompanyJournalEntryID") & " And EAModuleID = " & Session("RecordLockCompanyID") & " And EAModule = 'Company'"

        objBiz = CreateObject("EasyAccess.biz")

        Ret = objBiz.EADelete("JournalEntry", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing
        ' Clearing the entry ID makes the next SaveJournal insert rather than update.
        Session.Remove("RecordLockCompanyJournalEntryID")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        ' Delete stays disabled, unlike after an attribute delete, because no entry is highlighted
        ' any more.
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        JournalEntry.Text = ""

        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        ' The grid is rebound with the grid type already in session, so the journal list reloads
        ' without the deleted entry.
        BindData(Session("CompanyDatagridType"))
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Resume PROC_EXIT

    End Sub

End Class
