Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Security.Principal
Imports ADODB

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Second step of the attribute delete confirmation. It removes the attribute row for the
    ''' locked attribute ID and business unit, resets the attribute editor and rebinds the grid. For
    ''' example, attribute 7 on unit 42 gives the criteria "AttributeID = 7 And EAModuleID = 42 And
    ''' EAModule = 'BusinessUnit'".
    ''' </summary>
    Private Sub DeleteAttributeYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click
        ' With Tracing "False", errors go to PROC_ERR and are shown in a message box. With any
        ' other value they propagate to the page.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim strSQLCriteria As String
        Dim objRs As New ADODB.Recordset
        Dim obj As Object
        Dim X As String

        strSQLCriteria = "AttributeID = " & Session("RecordLockBusinessUnitAttributeID") & " And EAModuleID = " & Session("RecordLockBusinessUnitID") & " And EAModule = 'BusinessUnit'"

        obj = CreateObject("EasyAccess.biz")

        X = obj.EADelete("Attribute", strSQLCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing

        ClearDirtyData()

        ' The first item is blanked and selected, so neither list shows the deleted attribute or
        ' its value as chosen.
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex() = 0
        End If

        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex() = 0
        End If

        Attribute.Text = ""
        AttributeValue.Text = ""

        ' Both captions go back to their normal wording after the "Are you sure" state set by the
        ' first step.
        SaveBusinessUnitAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")

        ' Yes and No are disabled again. Delete is disabled below because no attribute is selected
        ' after the removal.
        DeleteAttributeNo.Enabled = False
        DeleteAttributeYes.Enabled = False

        ' Dropping the page index and highlighted row makes the rebound grid start at its first
        ' page with nothing highlighted.
        Session.Remove("BusinessUnitAttribute")
        Session.Remove("BusinessUnitValuesList")
        Session.Remove("BusinessUnitAttributesList")
        Session.Remove("BusinessUnitAttributeValue")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        DeleteAttribute.Enabled = False

        ' The grid is rebound in whatever mode it was already showing, so the deleted attribute
        ' drops out of the visible list.
        BindData(Session("BusinessUnitDatagridType"))

        Exit Sub

PROC_ERR:
        ' Response.Redirect ends the request by raising ThreadAbortException, so that exception
        ' gets no message. Quotes are doubled and CR/LF become spaces so the text stays inside one
        ' VBScript string literal. For example, Bad "x" becomes Bad ""x"".
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Cancels the confirmation. Delete is re-enabled with its normal caption, and Yes and No are
    ''' disabled.
    ''' </summary>
    Private Sub DeleteAttributeNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

        Exit Sub

' The handler is empty, so with Tracing "False" an error ends the click silently.
PROC_ERR:

    End Sub

    ''' <summary>
    ''' Picking a predefined attribute copies its name into the Attribute box and loads that
    ''' attribute's predefined values into ValuesList. Picking the blank item resets the editor
    ''' instead.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim obj
        Dim objRs As New ADODB.Recordset
        Dim X As Object
        Dim Y As Object

        ' A value that is blank after trimming, such as the blank first item, fails this test and
        ' takes the Else branch.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            Y = AttributesList.SelectedItem.Value
            X = AttributesList.SelectedItem.Text

            Attribute.Text = Trim(CType(X, String))
            ValuesList.Items.Clear()
            ' The blank first entry keeps any predefined value from appearing selected.
            ValuesList.Items.Add(" ")

            obj = CreateObject("EasyAccess.biz")
            ' Values are looked up by attribute name under the 'Contact' module. Single quotes are
            ' doubled so a name like O'Neil stays inside its SQL literal.
            objRs = obj.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(Y), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRs.EOF = False Then
                While objRs.EOF = False
                    ' Each item shows the value text and carries the PreDefinedAttributeID as its
                    ' value.
                    ValuesList.Items.Add(New ListItem(CType(objRs.Fields("AttributeValue").Value, String), CType(objRs.Fields("PreDefinedAttributeID").Value, String)))
                    objRs.MoveNext()
                End While
            End If
            objRs.Close()

            obj = Nothing

            AttributeValue.Text = ""
            SaveBusinessUnitAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        Else
            ' The Else branch clears DBID along with the attribute fields and switches the save
            ' caption to "Modify Attribute".
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveBusinessUnitAttribute.Text = Application.Item(Session("Language") & " Modify Attribute")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        Exit Sub

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Switches the grid to attribute mode. The highlight, page index and sort settings are
    ''' cleared, so the list starts on page one in its default order.
    ''' </summary>
    Private Sub ShowAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attributes")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")

        BindData(Session("BusinessUnitDatagridType"))

        Exit Sub

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Saves the journal text as a new entry, or as an update when an entry is locked. It then
    ''' resets the journal editor, hides the attribute and attachment controls and shows the grid in
    ''' journal mode.
    ''' </summary>
    Private Sub SaveJournal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveJournal.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim X As Object
        Dim obj As Object
        Dim strSQLDate As String
        ' Each element holds one "Column = value" assignment for the back end. Only indexes 0 to 6
        ' are filled on insert, and 0 to 8 on update.
        Dim strSQLData(255) As Object
        Dim lngJournalEntryID As Long

        ' Empty or whitespace-only text shows a prompt and exits before anything is saved. When
        ' the ElseIf is reached, it is always true.
        If Trim(JournalEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Journal Entry.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not Trim(JournalEntry.Text) = "" Then
            Dim journalNow As Date = Date.Now
            ' Parts are not zero-padded, so hour 14, minute 5, second 9 gives "14:5:9".
            strSQLDate = CType(Year(journalNow), String) & "-" & CType(Month(journalNow), String) & "-" & CType(Day(journalNow), String) & " " & CType(Hour(journalNow), String) & ":" & CType(Minute(journalNow), String) & ":" & CType(Second(journalNow), String)

            strSQLData(0) = "EAModuleID = " & Session("RecordLockBusinessUnitID")
            ' Single quotes in the entry are doubled so the text stays one SQL literal.
            strSQLData(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
            strSQLData(1) = Replace(strSQLData(1), ";", ";")
            strSQLData(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strSQLData(3) = "JournalEntryDate = '" & strSQLDate & "'"
            strSQLData(4) = "CreateDate = '" & strSQLDate & "'"
            strSQLData(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strSQLData(6) = "EAModule = 'BusinessUnit'"

            ' The lock key decides between insert and update. An update uses that ID and also adds
            ' the two LastModified assignments.
            If IsNothing(Session("RecordLockBusinessUnitJournalEntryID")) Then
                obj = CreateObject("EasyAccess.biz")
                X = obj.EASave("JournalEntry", "JournalEntryID", strSQLData, Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing
            Else
                strSQLData(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strSQLData(8) = "LastModifiedDate = '" & strSQLDate & "'"
                lngJournalEntryID = Session("RecordLockBusinessUnitJournalEntryID")
                obj = CreateObject("EasyAccess.biz")
                ' JournalEntryDate and CreateDate in the array are overwritten with the current
                ' time on update as well.
                X = obj.EAUpdate(lngJournalEntryID, "JournalEntry", "JournalEntryID = " & Session("RecordLockBusinessUnitJournalEntryID"), Replace(Session("LoginID"), "'", "''"), strSQLData, Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing
            End If
        End If

        ' The editor returns to new-entry state. Delete and its Yes and No buttons are disabled
        ' because no entry is selected.
        JournalEntry.Text = ""
        JournalEntry.Enabled = True
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True

        ' The journal button is disabled while its panel is shown. The attributes and attachments
        ' buttons are enabled so the user can switch panels.
        JournalEntriesButton.Enabled = False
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

        ' Releasing the lock makes the next save insert a new entry instead of updating this one.
        Session.Remove("RecordLockBusinessUnitJournalEntryID")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitDatagridType")
        ' The grid is forced into journal mode so the saved entry appears in the list.
        Session.Add("BusinessUnitDatagridType", "JournalEntries")
        Session.Remove("BusinessUnitPageIndex")

        BindData(Session("BusinessUnitDatagridType"))

        Exit Sub

PROC_ERR:
        ' Any error under Tracing "False", including a failed save, ends here with the same
        ' message box escaping.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Same reset as ShowAttributes_Click, but the grid is put into journal mode.
    ''' </summary>
    Private Sub ShowJournalEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "JournalEntries")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")

        BindData(Session("BusinessUnitDatagridType"))

        Exit Sub

PROC_ERR:

    End Sub

    ''' <summary>
    ''' First step only; nothing is deleted here. Delete is disabled while Yes and No are enabled,
    ''' and DeleteJournalEntryNo_Click reverses all three.
    ''' </summary>
    Private Sub DeleteJournalEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Are You Sure?")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = True
        DeleteJournalEntryYes.Enabled = True

        Exit Sub

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the Delete caption and disabling Yes and No.
    ''' </summary>
    Private Sub DeleteJournalEntryNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

        Exit Sub

PROC_ERR:

    End Sub
End Class
