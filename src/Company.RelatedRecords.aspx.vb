' Drives the related-records area of the company page. Each Show button records its listing type
' in the session key CompanyDatagridType, removes the paging, sorting and highlight keys, then
' calls BindData with that same session value. Four of the Show buttons first call
' CheckPermissions and stop with a client-side message box when read access is refused. The
' journal, attribute and attachment buttons act as a tab set: each shows its own controls, hides
' the other two groups and re-enables the other two buttons. The Clear routines drop cached form
' fields from session, and their error handling depends on the session value Tracing.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Configuration.ConfigurationManager
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Web.Mail

Partial Class Company
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Access is checked before any session key changes, so a refused request leaves the current
    ''' listing and its paging as they were. The login ID is passed with every apostrophe doubled,
    ''' so O'Neil becomes O''Neil, together with the action Read and the module name Incident.
    ''' </summary>
    Private Sub ShowOpenIncidents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The refusal is written into ErrorMessage as a VBScript MsgBox block. Its text is
            ' looked up in Application state under the session language, a space and the English
            ' sentence, so a language value of EN gives the key "EN You do not have
            ' permission...". The box title comes from the session value MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & _
                " You do not have permission to view the Incident Management Module information.") & _
                " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The string stored here is read straight back and passed to BindData. ClearAttribute
        ' later rebinds from this same key, so the stored value must stay the selector that
        ' BindData expects.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Open Incidents")
        ' The highlighted row, page index and sort settings belong to the listing being replaced,
        ' and removing them lets the new listing bind without them.
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' This follows the incident handler step for step, but checks Read access to the Change module
    ''' and stores the type Change Requests.
    ''' </summary>
    Private Sub ShowChangeRequests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & _
                " You do not have permission to view the Change Management Module information.") & _
                " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Change Requests")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' This follows the incident handler, but checks Read access to the Project module and stores
    ''' the type Projects.
    ''' </summary>
    Private Sub ShowProjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowProjects.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & _
                " You do not have permission to view the Project Management Module information.") & _
                " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Projects")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' No permission check is made here, so any user who reaches the page can switch the grid to
    ''' the audit listing.
    ''' </summary>
    Private Sub ShowAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAudit.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Audit")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' This follows the incident handler, but checks Read access to the Asset module and stores the
    ''' type Assets.
    ''' </summary>
    Private Sub ShowAssets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAssets.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & _
                " You do not have permission to view the Asset Management Module information.") & _
                " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Assets")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' Like the audit button, this switches listings without a permission check.
    ''' </summary>
    Private Sub ShowCategorizations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowCategorizations.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Categorizations")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' The incident form state is cleared by delegating to bizClass rather than by removing keys
    ''' here. When the session value Tracing is the string False, any error jumps to WriteTrace and
    ''' the routine returns quietly. With any other value, including a missing one, which compares
    ''' as an empty string, errors propagate to the caller.
    ''' </summary>
    Sub ClearIncidentDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo WriteTrace
        End If
        Dim myObj As New bizClass
        myObj.ClearIncidentDirtyData()
        myObj = Nothing
' WriteTrace only marks the exit point, and no statements follow it.
WriteTrace:
    End Sub

    ''' <summary>
    ''' Removes each cached Change Management field from session so that those values are gone.
    ''' Session.Remove on a key that is absent does nothing, so this can run when no change data was
    ''' ever stored. The Tracing rule is the same as in ClearIncidentDirtyData.
    ''' </summary>
    Sub ClearChangeDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo WriteTrace
        End If
        'Erase all session variables for Change Mangement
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
        ' The key strings must match, character for character, those used wherever the values are
        ' stored; a differing spelling here would leave that value in session.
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
WriteTrace:
    End Sub

    ''' <summary>
    ''' Removes the cached project fields, including both the list and single-value forms of the
    ''' steering committee and project players, under the same Tracing rule.
    ''' </summary>
    Sub ClearProjectDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo WriteTrace
        End If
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
        ' The four tier keys are cleared together with the company, business unit, site,
        ' organization and department keys.
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")
WriteTrace:
    End Sub

    ''' <summary>
    ''' Several asset fields are cached as a Text and Value pair, such as AssetStatusText and
    ''' AssetStatusValue. Both halves are removed here so that neither survives alone.
    ''' </summary>
    Private Sub ClearAssetDirtyData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo WriteTrace
        End If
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
        ' Submitter and last-modified fields appear both in their Text/Value form and as plain
        ' keys, and every form is removed.
        Session.Remove("AssetSubmitter")
        Session.Remove("AssetSubmitDate")
        Session.Remove("AssetLastModifiedBy")
        Session.Remove("AssetLastModifiedDate")
        ' ShowInDatagrid has no Asset prefix, but it is still cleared along with the asset fields.
        Session.Remove("ShowInDatagrid")
WriteTrace:
    End Sub

    ''' <summary>
    ''' SelectedItem is Nothing when no entry is selected, so the guard keeps the current text
    ''' instead of raising an error.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        If Not IsNothing(ValuesList.SelectedItem) Then
            AttributeValue.Text = ValuesList.SelectedItem.Text
        End If
    End Sub

    Private Sub ShowAssociations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Associations")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanySearchSortColumn")
        Session.Remove("CompanySearchSortOrder")
        Session.Remove("CompanySearchSortColumnNumber")
        BindData(Session("CompanyDatagridType"))
    End Sub

    ''' <summary>
    ''' Makes journal entries the active tab. Its controls are shown and its own button is disabled
    ''' while it is active, and the attribute and attachment groups are hidden with their buttons
    ''' enabled again.
    ''' </summary>
    Private Sub JournalEntriesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles JournalEntriesButton.Click
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True

        ' Only the page index and the highlighted row are reset here. Unlike the Show buttons,
        ' this leaves the sort keys in session.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "JournalEntries")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        BindData(Session("CompanyDatagridType"))

        'Attributes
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

        'Attachments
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

    ''' <summary>
    ''' Makes attributes the active tab, following the same pattern. SaveAttribute is explicitly
    ''' enabled as well as shown.
    ''' </summary>
    Private Sub AttributesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttributesButton.Click
        'Journal Entries
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True

        'Attributes
        SelectPreDefinedAttributeLabel.Visible = True
        OrLabel.Visible = True
        CreateNewAttributeLabel.Visible = True
        AttributesList.Visible = True
        ValuesList.Visible = True
        AttributeValue.Visible = True
        Attribute.Visible = True
        SaveAttribute.Visible = True
        SaveAttribute.Enabled = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        AttributesButton.Enabled = False
        ' The grid is rebound to Attributes with the page index and highlight cleared, while the
        ' sort keys are kept.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attributes")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        BindData(Session("CompanyDatagridType"))

        'Attachments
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

    ''' <summary>
    ''' Makes attachments the active tab, following the same pattern. The grid is rebound only after
    ''' all three groups have been set.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attachments.Click

        'Journal Entries
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True

        'Attributes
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

        'Attachments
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
        ' The page index and highlight are reset, and the sort keys stay, as in the other two tab
        ' handlers.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Attachments")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        BindData(Session("CompanyDatagridType"))

    End Sub

    ''' <summary>
    ''' Resets the attribute editor without changing the current listing. The first entry of each
    ''' list is blanked in place rather than removed, then selected, so the list shows an empty
    ''' choice. When a list has no items, both steps are skipped, because index 0 would not exist.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearAttribute.Click
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If
        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If
        AttributeValue.Text = ""
        Attribute.Text = ""
        ' The save and delete captions are reloaded from Application state, using the session
        ' language followed by the English caption as the key.
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        ' The cached attribute, value, list and paging selections are dropped, and DeleteAttribute
        ' is disabled. The grid then rebinds using whatever CompanyDatagridType currently holds.
        Session.Remove("CompanyAttribute")
        Session.Remove("CompanyValuesList")
        Session.Remove("CompanyAttributesList")
        Session.Remove("CompanyAttributeValue")
        Session.Remove("CompanyPageIndex")
        Session.Remove("HighlightedCompanyDatagridID")
        DeleteAttribute.Enabled = False
        BindData(Session("CompanyDatagridType"))
    End Sub


    ''' <summary>
    ''' Response.Redirect with only a URL ends the current response, so nothing after it in this
    ''' request runs.
    ''' </summary>
    Private Sub ContactConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' This leaves the page for the help console in the same way.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
