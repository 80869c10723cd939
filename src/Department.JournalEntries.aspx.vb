Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Data.OleDb

Imports System.DirectoryServices
Imports ADODB


Imports Biz.BizTimeRoutine
Imports Biz.Common
Imports Biz.ADOR
Imports Biz.ADO
Imports Biz.PageControls
Imports Biz.SqlHelper

Partial Public Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the journal text as a new entry or as an update to the locked entry. It then resets
    ''' the panels and rebinds the grid to the journal list. Error trapping is on only when the
    ''' session's Tracing value is "False". Otherwise an error propagates out of the handler rather
    ''' than reaching TraceError.
    ''' </summary>
    Private Sub SaveJournal_Click(ByVal sender As System.Object, ByVal E As System.EventArgs) Handles SaveJournal.Click
        If Session("Tracing") = "False" Then On Error GoTo TraceError
        Dim objCreateRecord, objUpdateRecord, obj As Object
        Dim actualtime As String
        Dim paramsUpdate() As Object
        Dim lngRowCount As Long

        ' Text that is blank or only whitespace is rejected before anything is saved. The message
        ' is a client-side script placed in ErrorMessage, and its wording is looked up in
        ' Application state under the session language followed by the phrase.
        If Trim(JournalEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                          Application.Item(Session("Language") & " Please enter the Journal Entry.") & _
                          " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(JournalEntry.Text) <> "" Then
            ' This gives 256 slots. A create fills slots 0 to 6 and an update fills 0 to 8, so
            ' every later slot is left as Nothing.
            ReDim paramsUpdate(255)
            '   on the IN parameters, the name doesn't matter.
            '   do the dateadd so that it converts based on the server location.
            Dim journalNow As Date = Date.Now
            ' The parts are joined without zero padding, so a minute of 5 is written as 5 rather
            ' than 05. The same stamp goes into every date column of this save, so
            ' JournalEntryDate, CreateDate and LastModifiedDate match exactly.
            actualtime = Year(journalNow) & "-" & Month(journalNow) & "-" & Day(journalNow) & " " & Hour(journalNow) & ":" & Minute(journalNow) & ":" & Second(journalNow)
            ' Each slot holds a complete "Column = value" fragment. Numeric columns are written
            ' bare and text columns are wrapped in apostrophes.
            paramsUpdate(0) = "EAModuleID = " & Session("RecordLockDepartmentID")
            ' Apostrophes are doubled inside the quoted text, so O'Neil is stored through the
            ' fragment 'O''Neil'.
            paramsUpdate(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
            paramsUpdate(1) = Replace(paramsUpdate(1), ";", ";")
            paramsUpdate(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            paramsUpdate(3) = "JournalEntryDate = '" & actualtime & "'"
            paramsUpdate(4) = "CreateDate = '" & actualtime & "'"
            paramsUpdate(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            paramsUpdate(6) = "EAModule = 'Department'"
            ' Whether a journal lock exists in the session decides the path. With no lock a new
            ' row is created through EASave, given the table and its key column. With a lock the
            ' row with that ID is updated, and the last-modified fields are added first.
            If IsNothing(Session("RecordLockDepartmentJournalEntryID")) Then

                objCreateRecord = CreateObject("EasyAccess.biz")
                obj = objCreateRecord.EASave("JournalEntry", "JournalEntryID", paramsUpdate, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objCreateRecord = Nothing
            Else
                paramsUpdate(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                paramsUpdate(8) = "LastModifiedDate = '" & actualtime & "'"
                ' CLng raises an error for a lock value that is not numeric. That error goes to
                ' TraceError only when trapping is on.
                lngRowCount = CLng(Session("RecordLockDepartmentJournalEntryID"))
                objUpdateRecord = CreateObject("EasyAccess.biz")
                ' The where clause selects the single entry by JournalEntryID. The login ID is
                ' passed separately with its apostrophes doubled.
                obj = objUpdateRecord.EAUpdate(lngRowCount, "JournalEntry", "JournalEntryID = " & Session("RecordLockDepartmentJournalEntryID"), Replace(Session("LoginID"), "'", "''"), paramsUpdate, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objUpdateRecord = Nothing

            End If

        End If
        ' After a successful save, the controls return to the same layout that
        ' JournalEntriesButton_Click produces. The journal editor is shown and the attribute and
        ' attachment panels are hidden.
        JournalEntry.Text = ""

        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        ' No entry is highlighted after the save, so there is nothing to delete and both steps of
        ' the delete confirmation are switched off.
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntry.Text = "Delete Entry"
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

        ' Dropping the journal lock means the next save creates a new entry instead of overwriting
        ' this one. Removing the page index lets the grid bind from its first page, because
        ' Page_Load only sets CurrentPageIndex when that key exists. The sort keys are kept here,
        ' unlike in the Show handlers.
        Session.Remove("RecordLockDepartmentJournalEntryID")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "JournalEntries")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        BindData(Session("DepartmentDatagridType"))
        Exit Sub

' Reached only when trapping is on. Any control resets and session removals after the failing step
' are skipped, so the lock and the typed text stay as they were.
TraceError:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Journal Entry could not be saved. "", vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Switches the grid to journal entries. It also clears the highlight, the page index and all
    ''' three sort keys, so the list is bound without any saved paging or sort settings.
    ''' </summary>
    Private Sub ShowJournalEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "JournalEntries")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    ''' <summary>
    ''' This is the first step of a two-step delete. It only changes the caption and arms the Yes
    ''' and No buttons. The delete itself happens in DeleteJournalEntryYes_Click.
    ''' </summary>
    Private Sub DeleteJournalEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Are You Sure?")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = True
        DeleteJournalEntryYes.Enabled = True

    End Sub

    ''' <summary>
    ''' Cancels the confirmation. The caption goes back to its localized form, Delete is enabled
    ''' again, and Yes and No are disarmed.
    ''' </summary>
    Private Sub DeleteJournalEntryNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click

        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

    End Sub

    Private Sub DeleteJournalEntryYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click
        If Session("Tracing") = "False" Then On Error GoTo TraceError
        ' When the session has expired, Response.Redirect ends the request by throwing
        ' ThreadAbortException. With trapping on, that exception reaches TraceError, which is why
        ' the handler checks for it first.
        If Session.Item("LoggedIn") Is Nothing Then

            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rs As New ADODB.Recordset
        Dim obj, sql As String
        Dim objDelete As Object

        ' All three conditions must match: the locked entry ID, the locked department ID and the
        ' module name. An entry that belongs to another record or module is therefore not removed.
        ' The session values are inserted without quotes.
        sql = "JournalEntryID = " & Session.Item("RecordLockDepartmentJournalEntryID") & " And EAModuleID = " & Session.Item("RecordLockDepartmentID") & " And EAModule = 'Department'"

        objDelete = CreateObject("EasyAccess.biz")
        obj = objDelete.EADelete("JournalEntry", sql, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objDelete = Nothing

        ' With the lock and the highlight removed, no row stays selected. A later save then
        ' creates a new entry. The grid type is left unchanged, so the same list is rebound.
        Session.Remove("RecordLockDepartmentJournalEntryID")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")

        DeleteJournalEntry.Text = "Delete Entry"
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        JournalEntry.Text = ""

        BindData(Session("DepartmentDatagridType"))
        Exit Sub

TraceError:
        ' A redirect for a timed-out session arrives here as a thread abort. It leaves without
        ' touching the controls, because the response is already ending.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Exit Sub
        ' After a failure, Delete is re-enabled and Yes and No are disarmed, so the user can try
        ' the confirmation again.
        DeleteJournalEntry.Text = "Delete Entry"
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Journal Entry could not be deleted. "", vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Every Show handler follows this same pattern. It stores a grid type, clears the highlight,
    ''' the page index and the sort keys, and then rebinds. On a first request Page_Load checks only
    ''' for JournalEntries, Attributes and Attachments, so any other type, such as this one, leaves
    ''' the journal editor visible.
    ''' </summary>
    Private Sub ShowOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Open Incidents")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    Private Sub ShowChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Change Requests")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    Private Sub ShowProjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowProjects.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Projects")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    Private Sub ShowAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAudit.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Audit")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub
    ''' <summary>
    ''' Identical to the other Show handlers apart from the "Assets" grid type string.
    ''' </summary>
    Private Sub ShowAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssets.Click

        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Assets")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    '*******************************************************************************
    '
    ' Subroutine:  ClearChangeDirtyData
    '
    ' Description: Clear all Session Variables used by Change Requests
    '
    '*******************************************************************************
    Public Sub ClearChangeDirtyData()
        ' Removes every session key that holds change-request form data, so that form starts empty
        ' next time. Removing a key that is absent does nothing. A key name that differs by even
        ' one letter from the one used when the value was stored is left in place.
        If Session("Tracing") = "False" Then On Error GoTo TraceError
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
' A trapped error lands here and silently stops the removals partway. Normal completion also falls
' through this label, which is harmless because nothing follows it.
TraceError:

    End Sub
    '*******************************************************************************
    '
    ' Subroutine:  ClearProjectDirtyData
    '
    ' Description: Clear all Session Variables used by Projects
    '
    '*******************************************************************************
    Public Sub ClearProjectDirtyData()
        ' Same approach as the change-request version, applied to the project form's session keys,
        ' including the four tier keys.
        If Session("Tracing") = "False" Then On Error GoTo TraceError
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
TraceError:

    End Sub

    ''' <summary>
    ''' Clears the asset form's session keys. Both the Text and Value halves of each list selection
    ''' are removed. ShowInDatagrid is removed as well, and because it has no Asset prefix, any
    ''' other code that reads that key will find it gone.
    ''' </summary>
    Private Sub ClearAssetDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo TraceError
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

' As in the other two clear routines, an error stops the removals partway without any message.
TraceError:
    End Sub


    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        ' When nothing is selected, the text box is left alone. Copying the picked value lets the
        ' user either choose a predefined value or type their own into the same box. Page_Load
        ' keeps at least one empty item in ValuesList.
        If Not IsNothing(ValuesList.SelectedItem) Then
            AttributeValue.Text = ValuesList.SelectedItem.Text
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to associations, using the same reset steps as the other Show handlers.
    ''' </summary>
    Private Sub ShowAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Associations")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")
        BindData(Session("DepartmentDatagridType"))
    End Sub

    ''' <summary>
    ''' Opens the journal editor and switches the grid to journal entries. Unlike the Show handlers
    ''' it keeps the sort keys, and unlike the save it keeps the journal lock and the typed text. An
    ''' entry that is still highlighted can therefore still be modified.
    ''' </summary>
    Private Sub JournalEntriesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JournalEntriesButton.Click
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "JournalEntries")
        Session.Remove("HighlightedDepartmentDatagridID")
        'reset the search variables
        Session.Remove("DepartmentPageIndex")
        ' The grid is rebound before the other panels are hidden. None of the later visibility
        ' settings depend on the result of the binding.
        BindData(Session("DepartmentDatagridType"))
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
        ' The Attributes and Attachments buttons are re-enabled here so the user can switch back
        ' to those panels. Page_Load disables them again on every request that has no department
        ' lock.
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

    End Sub

End Class
