' Code-behind for a contact page whose one shared data grid switches between journal entries,
' attributes and attachments, plus helpers that drop groups of session values. Each of the three
' tab buttons shows its own controls, hides the other two groups, disables itself and re-enables
' the other two buttons. It then stores its grid type in Session("ContactDatagridType") and
' rebinds through BindData. ClearAttribute_Click later rebinds with whatever type that key holds,
' so the last tab clicked decides which grid it refreshes. The remaining handlers copy a list
' choice into a text box or redirect to other pages.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Contact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Drops every session value that holds a project's data, so the next project form starts empty
    ''' rather than showing values from an earlier project. Removing a key that is not present is
    ''' harmless, so this can be called whether or not a project was loaded.
    ''' </summary>
    Public Sub ClearProjectDirtyData()

        ' Error trapping is switched on only when tracing is the string "False". Then any failure
        ' jumps to ErrorHandler and the method quietly returns, possibly with some keys still
        ' present. With tracing on, or with any other value, errors propagate to the caller.
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorHandler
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
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")

' Normal execution also falls through to this label, which does nothing, so both paths end the
' method the same way.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Does the same clean-up for asset data, including paired _Text/_Value keys for list fields.
    ''' It also drops ShowInDatagrid, which carries no Asset prefix, so anything relying on that key
    ''' after this call will find it missing.
    ''' </summary>
    Private Sub ClearAssetDirtyData()

        ' Same tracing rule as in ClearProjectDirtyData: errors are swallowed only when
        ' Session("Tracing") equals "False".
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorHandler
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
        Session.Remove("AssetSubmitter")
        Session.Remove("AssetSubmitDate")
        Session.Remove("AssetLastModifiedBy")
        Session.Remove("AssetLastModifiedDate")
        Session.Remove("ShowInDatagrid")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Copies the text of the chosen value into AttributeValue so the user can save it or edit it
    ''' first. The empty branch skips the copy when nothing is selected, which avoids dereferencing
    ''' a Nothing SelectedItem.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        If IsNothing(ValuesList.SelectedItem) Then
        Else
            AttributeValue.Text = ValuesList.SelectedItem.Text
        End If
    End Sub

    ''' <summary>
    ''' Switches the page to journal-entry mode. The attribute and attachment controls are hidden
    ''' and their tab buttons re-enabled, so the user can always reach the other two modes.
    ''' </summary>
    Private Sub JournalEntriesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JournalEntriesButton.Click
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True

        ' Remove followed by Add replaces the grid type, because Add would not overwrite a key
        ' that already exists. Clearing the highlighted row and page index makes the new grid
        ' start on its first page with nothing selected, instead of carrying over a row ID or page
        ' number from another grid type.
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "JournalEntries")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        BindData(Session("ContactDatagridType"))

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
    End Sub

    ''' <summary>
    ''' Switches to attribute mode, showing the attribute picker, value list, editing box and
    ''' save/clear/delete buttons. SaveAttribute is also explicitly enabled, so a save button left
    ''' disabled earlier becomes usable again.
    ''' </summary>
    Private Sub AttributesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesButton.Click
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
        SaveAttribute.Enabled = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        AttributesButton.Enabled = False

        ' Same session reset as the other tabs, with the grid type set to "Attributes" before
        ' BindData reads it back.
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Attributes")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        BindData(Session("ContactDatagridType"))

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
    ''' Switches to attachment mode by showing the upload input, attachment buttons and comment
    ''' fields and disabling its own button. Here the grid type is stored after the controls are
    ''' toggled, while the other tabs store it earlier. Only its value matters when BindData runs.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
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

        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Attachments")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        BindData(Session("ContactDatagridType"))
    End Sub

    ''' <summary>
    ''' Resets the attribute editor to a blank state. If the lists have items, the first item's text
    ''' is overwritten with an empty string and selected, which makes item 0 act as a blank
    ''' placeholder.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click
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

        ' Restores the button captions from application-level text keyed by language. For example,
        ' with Session("Language") = "English" the key is "English Save Attribute". This undoes
        ' any caption change made while an attribute was being edited.
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")

        ' Removes the remembered attribute selection along with the grid's page and highlight.
        ' Without this, a later postback could restore the old values into the cleared controls.
        Session.Remove("ContactAttribute")
        Session.Remove("ContactValuesList")
        Session.Remove("ContactAttributesList")
        Session.Remove("ContactAttributeValue")
        Session.Remove("ContactPageIndex")
        Session.Remove("HighlightedContactDatagridID")

        ' Delete stays disabled until an attribute is selected again. The grid is then rebound
        ' with the current grid type so it loses its highlight.
        DeleteAttribute.Enabled = False
        BindData(Session("ContactDatagridType"))
    End Sub

    ''' <summary>
    ''' Leaves this page for the contact console; no session values are cleared first.
    ''' </summary>
    Private Sub ContactConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Opens the page that looks up contact information through LDAP.
    ''' </summary>
    Private Sub ContactInfoViaLDAP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactInfoViaLDAP.Click
        Response.Redirect("LDAPContact.aspx")
    End Sub

    ''' <summary>
    ''' Opens the help console; like the other redirects, it ends processing of this request.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
