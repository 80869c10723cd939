' Code-behind handlers for a contact page that let the user pick predefined attributes, add, edit
' and delete journal entries, and switch which related-record grid is shown. Each handler keeps
' its state in session: "ContactDatagridType" selects the grid that BindData fills, and
' "RecordLockContactJournalEntryID" decides whether a save inserts or updates and which row a
' delete targets. Reads and writes go through a COM object created from "EasyAccess.biz" with
' CreateObject, always passed the login type, login ID and session ID. Button captions come from
' Application items keyed by the session language followed by a phrase.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Contact
    Inherits System.Web.UI.Page

   Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
      ' The error jump is installed only when Tracing is exactly "False"; then any runtime error
      ' skips to NextStep and the handler ends quietly. Otherwise errors propagate.
      If Session("Tracing") = "False" Then On Error GoTo NextStep

      ' A missing LoggedIn value sends the user to the login page with a timeout flag.
      If Session("LoggedIn") Is Nothing Then
         Response.Redirect("Login.aspx?SessionTimeout=True")
      End If
      Dim ors As New ADODB.Recordset
      Dim bizObject
      Dim PreDefinedAttributeValue
      Dim PreDefinedAttributeName
      ' Runs only when the chosen item has a non-blank Value. A blank Value, such as the empty
      ' first entry, clears the attribute editor instead.
      If (Not IsNothing(AttributesList.SelectedItem.Text)) And (Not (Trim(AttributesList.SelectedItem.Value).Length = 0)) Then
         PreDefinedAttributeValue = AttributesList.SelectedItem.Value
         PreDefinedAttributeName = AttributesList.SelectedItem.Text
         Attribute.Text = Trim(PreDefinedAttributeName)
         ValuesList.Items.Clear()
         ' A blank first entry means no value starts out chosen.
         ValuesList.Items.Add(" ")
         bizObject = CreateObject("EasyAccess.biz")
         ' The filter matches AttributeName against the selected item's Value, not its Text, with
         ' single quotes doubled so the value stays inside the SQL literal. The call also passes
         ' 99999 and "AttributeValue", then the session login type, login ID and session ID; the
         ' result is walked as an ADODB recordset.
         ors = bizObject.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", _
             "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(PreDefinedAttributeValue), "'", "''") & "'", _
             99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
         ' Drops the COM reference once the recordset is returned.
         bizObject = Nothing
         If ors.EOF Then
            'No data so nothing to do
         Else
            Do While Not ors.EOF
               ' Each list item shows the attribute value and carries its PreDefinedAttributeID as
               ' the item value.
               ValuesList.Items.Add(New ListItem(ors.Fields("AttributeValue").Value, ors.Fields("PreDefinedAttributeID").Value))
               ors.MoveNext()
            Loop
         End If
         ors.Close()
         AttributeValue.Text = ""
         ' Captions are looked up by language plus phrase; with a Language of "English" the key is
         ' "English Save Attribute".
         SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
      Else
         ' Clearing DBID and switching the caption to Modify Attribute resets the editor to its
         ' empty state.
         DBID.Text = ""
         AttributeValue.Text = ""
         Attribute.Text = ""
         SaveAttribute.Text = Application.Item(Session("Language") & " Modify Attribute")
         ValuesList.Items.Clear()
         ValuesList.Items.Add("")
      End If
NextStep:
   End Sub

   ''' <summary>
   ''' Each Show handler stores the grid type, clears the highlighted row, page index and sort
   ''' settings so the new grid opens on its first page unsorted, then rebinds.
   ''' </summary>
   Private Sub ShowAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Attributes")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub SaveJournal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveJournal.Click
      ' Saves the text box as a journal entry on the current contact, then resets the panel to
      ' journal mode and rebinds the journal grid.
      If Session("Tracing") = "False" Then On Error GoTo NextStep

      Dim bizObject
      Dim ok
      Dim journalEntryDate As String
      ' Blank or whitespace-only text writes a VBScript MsgBox block into ErrorMessage and returns
      ' before anything is saved.
      If Trim(JournalEntry.Text) = "" Then
         ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Journal Entry.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
         Exit Sub
      End If
      Dim journalNow As Date = Date.Now
      ' The timestamp is built without zero padding. Month 3, day 4, 9:05:03 gives "YYYY-3-4
      ' 9:5:3", with YYYY being the four-digit year.
      journalEntryDate = CStr(Year(journalNow)) & "-" & CStr(Month(journalNow)) & "-" & CStr(Day(journalNow)) & " " & CStr(Hour(journalNow)) & ":" & CStr(Minute(journalNow)) & ":" & CStr(Second(journalNow))
      If Trim(JournalEntry.Text) <> "" Then
         ' The array has 256 slots. Only the first seven are filled for an insert, or nine for an
         ' update; the rest stay Nothing.
         Dim values(255)
         ' The contact ID is concatenated unquoted, so it must be numeric. User and login text is
         ' quote-doubled before going into the assignments.
         values(0) = "EAModuleID = " & Session("RecordLockContactID")
         values(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
         values(1) = Replace(values(1), ";", ";")
         values(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
         values(3) = "JournalEntryDate = '" & journalEntryDate & "'"
         values(4) = "CreateDate = '" & journalEntryDate & "'"
         values(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
         values(6) = "EAModule = 'Contact'"
         ' With no journal entry ID in session the row is inserted. Otherwise the held entry is
         ' updated and stamped with LastModifiedBy and LastModifiedDate.
         If IsNothing(Session("RecordLockContactJournalEntryID")) Then
            bizObject = CreateObject("EasyAccess.biz")
            ok = bizObject.EASave("JournalEntry", "JournalEntryID", values, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
         Else
            values(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            values(8) = "LastModifiedDate = '" & journalEntryDate & "'"

            ' The session value is converted to Long here. A non-numeric value raises an error,
            ' which ends the handler when tracing is off.
            Dim JournalEntryID As Long = Session("RecordLockContactJournalEntryID")
            bizObject = CreateObject("EasyAccess.biz")
            ok = bizObject.EAUpdate(JournalEntryID, "JournalEntry", "JournalEntryID = " & Session("RecordLockContactJournalEntryID"), Replace(Session("LoginID"), "'", "''"), values, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

         End If
      End If
      ' Resets the panel: the journal editor is visible and enabled, Delete is back to its caption
      ' and disabled, and attribute and attachment controls are hidden. The Attributes and
      ' Attachments buttons are enabled while the Journal button is disabled.
      JournalEntry.Text = ""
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
      JournalEntry.Enabled = True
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
      ' Removing the ID makes the next save an insert. The grid type is forced to JournalEntries,
      ' and highlight and paging are cleared, but sort settings are kept.
      Session.Remove("RecordLockContactJournalEntryID")
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "JournalEntries")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      BindData(Session("ContactDatagridType"))

NextStep:
   End Sub

   Private Sub ShowJournalEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "JournalEntries")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   ''' <summary>
   ''' First step of a two-step delete: the caption becomes "Are You Sure?" and only the Yes and No
   ''' buttons are enabled.
   ''' </summary>
   Private Sub DeleteJournalEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click
      DeleteJournalEntry.Text = Application.Item(Session("Language") & " Are You Sure?")
      DeleteJournalEntry.Enabled = False
      DeleteJournalEntryNo.Enabled = True
      DeleteJournalEntryYes.Enabled = True
   End Sub

   ''' <summary>
   ''' Backs out of the confirmation and restores the normal Delete button state.
   ''' </summary>
   Private Sub DeleteJournalEntryNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click
      DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
      DeleteJournalEntry.Enabled = True
      DeleteJournalEntryNo.Enabled = False
      DeleteJournalEntryYes.Enabled = False
   End Sub

   ''' <summary>
   ''' Second step of the delete; it acts on whatever entry ID is held in session.
   ''' </summary>
   Private Sub DeleteJournalEntryYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click
      If Session("Tracing") = "False" Then On Error GoTo NextStep

      If Session("LoggedIn") Is Nothing Then
         Response.Redirect("Login.aspx?SessionTimeout=True")
      End If

      Dim ok As String
      Dim ors As New ADODB.Recordset
      Dim where As String
      Dim bizObject
      ' The filter requires the entry ID, the current contact ID and the Contact module, so only
      ' an entry attached to this contact is removed.
      where = "JournalEntryID = " & Session("RecordLockContactJournalEntryID") & " And EAModuleID = " & Session("RecordLockContactID") & " And EAModule = 'Contact'"
      bizObject = CreateObject("EasyAccess.biz")
      ok = bizObject.EADelete("JournalEntry", where, Session("LoginType"), Session("LoginID"), Session.SessionID)
      bizObject = Nothing
      ' Clears the entry ID so a later save inserts instead of updating the deleted row.
      Session.Remove("RecordLockContactJournalEntryID")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
      DeleteJournalEntry.Enabled = False
      DeleteJournalEntryNo.Enabled = False
      DeleteJournalEntryYes.Enabled = False
      JournalEntry.Text = ""
      ' Rebinds whichever grid type is already in session instead of forcing the journal grid.
      BindData(Session("ContactDatagridType"))

NextStep:
   End Sub

   Private Sub ShowOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Open Incidents")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub ShowChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Change Requests")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub ShowProjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowProjects.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Projects")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub ShowAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAudit.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Audit")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub ShowAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssets.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Assets")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   Private Sub ShowAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click
      Session.Remove("ContactDatagridType")
      Session.Add("ContactDatagridType", "Associations")
      Session.Remove("HighlightedContactDatagridID")
      Session.Remove("ContactPageIndex")
      Session.Remove("ContactSearchSortColumn")
      Session.Remove("ContactSearchSortOrder")
      Session.Remove("ContactSearchSortColumnNumber")
      BindData(Session("ContactDatagridType"))
   End Sub

   ''' <summary>
   ''' Delegates to a bizClass instance; errors are swallowed when tracing is off.
   ''' </summary>
   Public Sub ClearIncidentDirtyData()
      If Session("Tracing") = "False" Then On Error GoTo NextStep

      Dim Sql As New bizClass
      Sql.ClearIncidentDirtyData()
      Sql = Nothing
NextStep:
   End Sub

   ''' <summary>
   ''' Removes every Change-prefixed session key listed below, so a later change form starts empty.
   ''' Keys must match the names used when they were stored, spelled exactly as here.
   ''' </summary>
   Public Sub ClearChangeDirtyData()
      If Session("Tracing") = "False" Then On Error GoTo NextStep

      Session.Remove("ChangeStatus")
      Session.Remove("ChangeStatusReason")
      Session.Remove("ChangeApprovalPhase")
      Session.Remove("ChangeApprovalStatus")
      Session.Remove("ChangeChangeID")
      Session.Remove("ChangeContactID")
      Session.Remove("ChangeFirstName")
      Session.Remove("ChangeLastName")
      Session.Remove("ChangePhone")
      Session.Remove("ChangeEMail")
      Session.Remove("ChangeCompanyDropDownList")
      Session.Remove("ChangeBusinessUnit")
      Session.Remove("ChangeSite")
      Session.Remove("ChangeOrganization")
      Session.Remove("ChangeDepartment")
      Session.Remove("ChangeAssestDropDownList")
      Session.Remove("ChangeAddress")
      Session.Remove("ChangeCity")
      Session.Remove("ChangeState")
      Session.Remove("ChangeZip")
      Session.Remove("ChangeSummary")
      Session.Remove("ChangeProduct")
      Session.Remove("ChangeVersion")
      Session.Remove("ChangePlatform")
      Session.Remove("ChangeDatabase")
      Session.Remove("ChangeSequence")
      Session.Remove("ChangePriority")
      Session.Remove("ChangeRisk")
      Session.Remove("ChangeImpact")
      Session.Remove("ChangeType")
      Session.Remove("ChangeSLA")
      Session.Remove("ChangeUrgency")
      Session.Remove("ChangeAssignedToGroup")
      Session.Remove("ChangeAssignedTo")
      Session.Remove("ChangeChangeManager")
      Session.Remove("ChangeImplementor")
      Session.Remove("ChangeImplementorGroup")
      Session.Remove("ChangePlannedStartDate")
      Session.Remove("ChangePlannedEndDate")
      Session.Remove("ChangeAcutalStartDate")
      Session.Remove("ChangeActualEndDate")
      Session.Remove("ChangePlannedDuration")
      Session.Remove("ChangeActualDuration")
      Session.Remove("ChangeSubmitter")
      Session.Remove("ChangeCreateDate")
      Session.Remove("ChangeLastModifiedBy")
      Session.Remove("ChangeLastModifiedDate")
      Session.Remove("ChangeCompletionDate")
      Session.Remove("ChangeDuration")
NextStep:
   End Sub

End Class
