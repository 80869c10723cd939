' Handles the journal-entry panel and the related-record list buttons for one organization record.
' Saving turns the typed text and session values into "column = value" strings and passes them to
' a late-bound EasyAccess.biz object. It inserts when
' Session("RecordLockOrganizationJournalEntryID") is empty and updates that entry otherwise.
' Deleting takes two clicks: DeleteJournalEntry, then DeleteJournalEntryYes or
' DeleteJournalEntryNo. The list handlers and both journal actions store the list type in
' Session("OrganizationDatagridType"), drop the highlight and page keys, and pass that type to
' BindData.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.Win32
Imports System.Configuration.ConfigurationSettings
Imports System.Math
Imports ADODB


Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the typed journal entry for the organization in Session("RecordLockOrganizationID"),
    ''' then resets the panel so the next save starts a new entry.
    ''' </summary>
    Private Sub SaveJournal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveJournal.Click
        ' The handler is set only when Tracing is exactly "False". When Tracing is missing or
        ' holds any other value, errors go unhandled up to ASP.NET instead of appearing as a
        ' message box.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        
        Dim ErrorString As String
        Dim DefaultJournalEntry As Object
        
        ' Blank or whitespace-only input is refused before any object is created. Trim means "   "
        ' counts as empty.
        If Trim(JournalEntry.Text) = "" Then
            ' The message is a client-side VBScript MsgBox placed in the ErrorMessage label. Its
            ' text is looked up in Application under the language name plus a fixed key. For
            ' example, Language "English" gives the key "English Please enter the Journal Entry.",
            ' with one space between the two parts.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Journal Entry.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        
        If Trim(JournalEntry.Text) <> "" Then
            ' Holds up to 256 "column = value" fragments that are handed whole to EASave or
            ' EAUpdate. Only slots 0 to 6 are filled for an insert and 0 to 8 for an update; the
            ' rest stay Nothing.
            Dim UpdateJournalEntryValues(255) As Object
            Dim JournalObject As Object
            Dim journalNow As Date = Date.Now
            ' Builds the timestamp from unpadded parts. A time of 9:05:02 becomes "9:5:2", and
            ' single-digit months and days also appear without a leading zero. The same string is
            ' used for the entry date, the create date and, on update, the last-modified date.
            Dim CreateDate As String = Year(journalNow) & "-" & Month(journalNow) & "-" & Day(journalNow) & " " & Hour(journalNow) & ":" & Minute(journalNow) & ":" & Second(journalNow)
            Dim TempOrganizationJournalEntryiD As Long
            
            'data to be stored with the Journal Entry
            UpdateJournalEntryValues(0) = "EAModuleID = " & Session("RecordLockOrganizationID")
            ' Single quotes are doubled because each value is placed inside a quoted SQL-style
            ' literal. For example, O'Brien becomes 'O''Brien'.
            UpdateJournalEntryValues(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
            UpdateJournalEntryValues(1) = Replace(UpdateJournalEntryValues(1), ";", ";")
            UpdateJournalEntryValues(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            UpdateJournalEntryValues(3) = "JournalEntryDate = '" & CreateDate & "'"
            UpdateJournalEntryValues(4) = "CreateDate = '" & CreateDate & "'"
            UpdateJournalEntryValues(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            UpdateJournalEntryValues(6) = "EAModule = 'Organization'"
            
            ' Which path runs depends on whether a journal entry is currently selected. With no
            ' selected ID the fragments go to EASave, keyed on the JournalEntryID column. With a
            ' selected ID they go to EAUpdate for that ID.
            If IsNothing(Session("RecordLockOrganizationJournalEntryID")) Then
            
                JournalObject = CreateObject("EasyAccess.biz")
                DefaultJournalEntry = JournalObject.EASave("JournalEntry", _
                "JournalEntryID", _
                UpdateJournalEntryValues, _
                Session("LoginType"), _
                Session("LoginID"), Session.SessionID)
                JournalObject = Nothing
            Else
            
                ' Only updates add the LastModifiedBy and LastModifiedDate fragments. An insert
                ' records just the submitter and the create date.
                UpdateJournalEntryValues(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                UpdateJournalEntryValues(8) = "LastModifiedDate = '" & CreateDate & "'"
                ' CLng raises an error when the stored ID is not numeric. When Tracing is "False"
                ' that error lands in ErrorHandler, skipping the panel reset below.
                TempOrganizationJournalEntryiD = CLng(Session("RecordLockOrganizationJournalEntryID"))
                JournalObject = CreateObject("EasyAccess.biz")
                ' The criteria string repeats the raw session ID, so it must hold a numeric value
                ' to form a valid condition. The login ID goes in a second time with its quotes
                ' doubled.
                DefaultJournalEntry = JournalObject.EAUpdate(TempOrganizationJournalEntryiD, "JournalEntry", _
                "JournalEntryID = " & Session("RecordLockOrganizationJournalEntryID"), Replace(Session("LoginID"), "'", "''"), UpdateJournalEntryValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                JournalObject = Nothing
                
            End If
        End If

        ' After a save, the journal panel is put back into an empty new-entry state. Attribute and
        ' attachment controls are hidden, JournalEntriesButton is disabled, and AttributesButton
        ' and Attachments are enabled.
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
        ' Removing the selected entry ID means the next save takes the insert branch. Switching
        ' the list to JournalEntries and dropping the page index makes BindData show the journal
        ' list with the saved change.
        Session.Remove("RecordLockOrganizationJournalEntryID")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "JournalEntries")
        Session.Remove("OrganizationPageIndex")
        BindData(Session("OrganizationDatagridType"))
        Exit Sub

ErrorHandler:
        ' Err.Description is made safe for the VBScript string literal. Double quotes are doubled
        ' and CR/LF become spaces, so a multi-line error still forms one MsgBox call. The session
        ' keys stay as they were, so saving again retries the same insert or update.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Switches the list to journal entries. It removes the highlight, page and sort keys, so none
    ''' of the previous list's values under those keys reach BindData.
    ''' </summary>
    Private Sub ShowJournalEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click

        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "JournalEntries")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))

    End Sub

    ''' <summary>
    ''' First step of the two-click delete. It relabels the button to the localized "Are You Sure?"
    ''' and moves the enabled state over to the Yes and No buttons.
    ''' </summary>
    Private Sub DeleteJournalEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Are You Sure?")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = True
        DeleteJournalEntryYes.Enabled = True

    End Sub

    ''' <summary>
    ''' Cancels the pending delete by restoring the button's label and enabled state. The selected
    ''' entry and the list are left unchanged.
    ''' </summary>
    Private Sub DeleteJournalEntryNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes the selected journal entry after the user confirms, then clears the selection and
    ''' rebinds the current list type.
    ''' </summary>
    Private Sub DeleteJournalEntryYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click

        ' As in the save handler, errors skip the session reset and show a message only when
        ' Tracing is "False".
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim DefaultJournalEntry As String
        Dim JournalEntryCriteria As String
        Dim MyObject As Object

        ' A lost session sends the user to the login page. Response.Redirect ends the request by
        ' raising ThreadAbortException, which is why ErrorHandler filters out that exception type.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim JournalEntrySql As Recordset = New Recordset

        ' The criteria require the entry ID, the organization ID and the module name to match
        ' together. This way only an entry attached to the current organization under
        ' 'Organization' can match.
        JournalEntryCriteria = "JournalEntryID = " & Session("RecordLockOrganizationJournalEntryID") & " And EAModuleID = " & Session("RecordLockOrganizationID") & " And EAModule = 'Organization'"
        MyObject = CreateObject("EasyAccess.biz")
        DefaultJournalEntry = MyObject.EADelete("JournalEntry", JournalEntryCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyObject = Nothing

        ' The grid type is kept rather than reset, so BindData redraws whichever list was showing.
        ' Clearing the page index sends that list back to its first page.
        Session.Remove("RecordLockOrganizationJournalEntryID")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        ' Delete stays disabled until another entry is selected, because the selection was just
        ' cleared.
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        JournalEntry.Text = ""
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        BindData(Session("OrganizationDatagridType"))
        Exit Sub

ErrorHandler:
        ' For any real failure the error is shown, and the delete buttons return to the first-step
        ' state with the selection kept, so the user can retry. A redirect's ThreadAbortException
        ' is let through silently.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
            DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
            DeleteJournalEntry.Enabled = True
            DeleteJournalEntryNo.Enabled = False
            DeleteJournalEntryYes.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ShowJournalEntries_Click, with "Open Incidents" as the list type passed to
    ''' BindData.
    ''' </summary>
    Private Sub ShowOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Open Incidents")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))
    End Sub

    ''' <summary>
    ''' Same pattern, with "Change Requests" as the list type.
    ''' </summary>
    Private Sub ShowChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Change Requests")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))
    End Sub

    ''' <summary>
    ''' Same pattern, with "Projects" as the list type.
    ''' </summary>
    Private Sub ShowProjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowProjects.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Projects")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))
    End Sub

    ''' <summary>
    ''' Same pattern, with "Audit" as the list type.
    ''' </summary>
    Private Sub ShowAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAudit.Click

        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Audit")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))

    End Sub

    ''' <summary>
    ''' Same pattern, with "Assets" as the list type.
    ''' </summary>
    Private Sub ShowAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssets.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Assets")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))
    End Sub

    ''' <summary>
    ''' Removes the session keys that hold incident form values. Removing a key that is absent does
    ''' nothing. On success, execution falls through to the ErrorHandler label, which simply exits.
    ''' </summary>
    Sub ClearIncidentDirtyData()

        ' When Tracing is "False", an error abandons the remaining removals silently instead of
        ' surfacing.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentAsset")
        Session.Remove("IncidentDepartment")
        Session.Remove("IncidentOffice")
        Session.Remove("IncidentTraderID")
        Session.Remove("IncidentCostCode")
        Session.Remove("IncidentAlias")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

' Both the normal path and the error path end here. Any keys not yet removed when an error
' occurred stay in the session.
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Removes the session keys that hold change-request form values. It uses the same fall-through
    ''' exit as the incident routine.
    ''' </summary>
    Sub ClearChangeDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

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

' This label is reached both after the last removal and on an error while Tracing is "False".
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Removes the session keys that hold project form values, including the tier and list
    ''' selections. It uses the same fall-through exit.
    ''' </summary>
    Sub ClearProjectDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("ProjectID")
        Session.Remove("ProjectDBID")
        Session.Remove("ProjectName")
        Session.Remove("ProjectStatus")
        Session.Remove("ProjectPriority")
        Session.Remove("ProjectLocation")
        Session.Remove("ProjectImpact")
        Session.Remove("ProjectSLA")
        Session.Remove("ProjectComment")
        Session.Remove("ProjectOwner")
        Session.Remove("ProjectManager")
        Session.Remove("ProjectSteeringCommitteeList")
        Session.Remove("ProjectProjectPlayerList")
        Session.Remove("ProjectCommittee")
        Session.Remove("ProjectProjectPlayer")
        Session.Remove("ProjectProposedStart")
        Session.Remove("ProjectActualStart")
        Session.Remove("ProjectProposedEnd")
        Session.Remove("ProjectActualEnd")
        Session.Remove("ProjectDeadline")
        Session.Remove("ProjectAuditDate")
        Session.Remove("ProjectCompany")
        Session.Remove("ProjectBusinessUnit")
        Session.Remove("ProjectSiteDropDown")
        Session.Remove("ProjectOrganization")
        Session.Remove("ProjectDepartment")
        Session.Remove("ProjectAssignedTo")
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")

ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Removes the session keys that hold asset form values, including the paired _Text/_Value and
    ''' Text/Value entries. It also removes ShowInDatagrid.
    ''' </summary>
    Private Sub ClearAssetDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("AssetID")
        Session.Remove("AssetAssetID")
        Session.Remove("AssetComment")
        Session.Remove("AssetAssignedTo_Text")
        Session.Remove("AssetAssignedTo_Value")
        Session.Remove("AssetAssetName")
        Session.Remove("AssetLocation")
        Session.Remove("AssetBackupAssetID_Text")
        Session.Remove("AssetBackupAssetID_Value")
        Session.Remove("AssetStatusText")
        Session.Remove("AssetStatusValue")
        Session.Remove("AssetStatusReasonText")
        Session.Remove("AssetStatusReasonValue")
        Session.Remove("AssetLastModifiedByText")
        Session.Remove("AssetLastModifiedByValue")
        Session.Remove("AssetLastModifiedDateText")
        Session.Remove("AssetLastModifiedDateValue")
        Session.Remove("AssetSubmitterText")
        Session.Remove("AssetSubmitterValue")
        Session.Remove("AssetSubmitDateText")
        Session.Remove("AssetSubmitDateValue")
        Session.Remove("AssetImpactText")
        Session.Remove("AssetImpactValue")
        Session.Remove("AssetPriorityText")
        Session.Remove("AssetPriorityValue")
        Session.Remove("AssetTagNumber")
        Session.Remove("AssetModelNumber")
        Session.Remove("AssetClassText")
        Session.Remove("AssetClassValue")
        Session.Remove("AssetTypeText")
        Session.Remove("AssetTypeValue")
        Session.Remove("AssetSupplier")
        Session.Remove("AssetSerialNumber")
        Session.Remove("AssetVersion")
        Session.Remove("AssetMfgName")
        Session.Remove("AssetSupplierName")
        Session.Remove("AssetPartNumber")
        Session.Remove("AssetSupportedText")
        Session.Remove("AssetSupportedValue")
        Session.Remove("AssetOwnershipTypeText")
        Session.Remove("AssetOwnershipTypeValue")
        Session.Remove("AssetReceivedDate")
        Session.Remove("AssetAvailabilityDate")
        Session.Remove("AssetDeployedDate")
        Session.Remove("AssetReturnDate")
        Session.Remove("AssetAuditDate")
        Session.Remove("AssetDisposalDate")
        Session.Remove("AssetDBID")
        Session.Remove("AssetCompanyText")
        Session.Remove("AssetBusinessUnitText")
        Session.Remove("AssetSiteText")
        Session.Remove("AssetOrganizationText")
        Session.Remove("AssetDepartmentText")
        Session.Remove("AssetTier1Text")
        Session.Remove("AssetTier2Text")
        Session.Remove("AssetTier3Text")
        Session.Remove("AssetTier4Text")
        Session.Remove("AssetSubmitter")
        Session.Remove("AssetSubmitDate")
        Session.Remove("AssetLastModifiedBy")
        Session.Remove("AssetLastModifiedDate")
        Session.Remove("ShowInDatagrid")

' This label is reached both after the last removal and on an error while Tracing is "False".
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Copies the chosen predefined value into the AttributeValue text box.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        ' SelectedItem is Nothing when no item is selected, so the guard prevents a null reference
        ' when the event fires without a selection.
        If IsNothing(ValuesList.SelectedItem) = False Then
            AttributeValue.Text = ValuesList.SelectedItem.Text
        End If
    End Sub

End Class
