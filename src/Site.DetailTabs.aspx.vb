' Handles the tab buttons and cleanup routines of a site detail page. Most handlers store a grid
' type string in Session("SiteDatagridType"), drop the highlighted row and page index from
' session, then call BindData with that string, so these session keys carry the page state between
' postbacks. The Journal, Attributes and Attachments handlers also switch which group of input
' controls is visible, hiding the other two groups and re-enabling their buttons. Journal entry
' deletion and the attribute list refill go through a late-bound EasyAccess.biz COM object. The
' three Clear...DirtyData routines strip other consoles' session keys.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports ADODB
Partial Public Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the user confirms deletion of the journal entry whose ID was stored in session
    ''' when it was selected; afterwards it resets the delete controls and rebinds the current grid.
    ''' </summary>
    Private Sub DeleteJournalEntryYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click
        ' When Session("Tracing") is "False", any runtime error jumps to the ErrorHandler label at
        ' the end of the Sub, so the remaining steps are skipped silently. Any other value leaves
        ' errors unhandled, so they surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn key means the session expired, so the user is sent to the login page
        ' with a timeout flag before anything is deleted.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim strError As String
        Dim strSearch As String
        ' Declared as Object so that EADelete is resolved at run time through late binding on the
        ' COM component.
        Dim objEasyAccess As Object
        Dim rstAudit As New ADODB.Recordset

        ' Limits the delete to one journal entry of this site. With RecordLockSiteJournalEntryID =
        ' 7 and RecordLockSiteID = 3, the expression becomes "JournalEntryID = 7 And EAModuleID =
        ' 3 And EAModule = 'Site'".
        strSearch = "JournalEntryID = " & Session("RecordLockSiteJournalEntryID") & " And EAModuleID = " & Session("RecordLockSiteID") & " And EAModule = 'Site'"

        ' Creates the COM component from its ProgID on every click. The reference is released
        ' again right after the single call.
        objEasyAccess = CreateObject("EasyAccess.biz")
        ' Passes the login type, login ID and ASP.NET session ID along with the table name and
        ' search expression. The returned string is kept in strError.
        strError = objEasyAccess.EADelete("JournalEntry", strSearch, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objEasyAccess = Nothing

        ' Drops the locked entry ID, the highlighted row and the page index, so the rebound grid
        ' opens on its first page with no row selected.
        Session.Remove ("RecordLockSiteJournalEntryID")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")

        ' Restores the delete button's localized caption, looked up in Application state under the
        ' language name plus " Delete Entry". The confirm and cancel buttons are disabled together
        ' with it.
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

        JournalEntry.Text = ""

        ' Rebinds using whatever grid type is already in session, so the user stays on the tab
        ' they deleted from.
        BindData(Session("SiteDatagridType"))

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each tab handler in this form stores its own fixed grid type string. It also clears the
    ''' highlight, page index and all three sort keys, so the new grid opens unsorted on page one.
    ''' BindData then receives the string read back from session.
    ''' </summary>
    Private Sub ShowOpenIncidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Open Incidents")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    ''' <summary>
    ''' Same reset sequence as the Open Incidents tab, with "Change Requests" as the grid type.
    ''' </summary>
    Private Sub ShowChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Change Requests")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    ''' <summary>
    ''' Same reset sequence, with "Projects" as the grid type.
    ''' </summary>
    Private Sub ShowProjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowProjects.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Projects")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    ''' <summary>
    ''' Same reset sequence, with "Audit" as the grid type.
    ''' </summary>
    Private Sub ShowAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAudit.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Audit")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    ''' <summary>
    ''' Same reset sequence, with "Assets" as the grid type.
    ''' </summary>
    Private Sub ShowAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssets.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Assets")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    'Remove change console dirty-data variables
    Public Sub ClearChangeDirtyData()
        ' Public so that other code can call it. Removing a key that is absent has no effect, so
        ' the routine can run whether or not the change console was used. Keys are matched by
        ' their exact name.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove ("ChangeStatus")
        Session.Remove ("ChangeStatusReason")
        Session.Remove ("ChangeApprovalPhase")
        Session.Remove ("ChangeApprovalStatus")
        Session.Remove ("ChangeChangeID")
        Session.Remove ("ChangeContactID")
        Session.Remove ("ChangeFirstName")
        Session.Remove ("ChangeLastName")
        Session.Remove ("ChangePhone")
        Session.Remove ("ChangeEMail")
        Session.Remove ("ChangeCompanyDropDownList")

        'remove business unit
        Session.Remove ("ChangeBusinessUnit")

        Session.Remove ("ChangeSite")
        Session.Remove ("ChangeOrganization")
        Session.Remove ("ChangeDepartment")
        Session.Remove ("ChangeAssestDropDownList")

        Session.Remove ("ChangeAddress")
        Session.Remove ("ChangeCity")
        Session.Remove ("ChangeState")
        Session.Remove ("ChangeZip")

        Session.Remove ("ChangeSummary")
        Session.Remove ("ChangeProduct")
        Session.Remove ("ChangeVersion")
        Session.Remove ("ChangePlatform")
        Session.Remove ("ChangeDatabase")

        Session.Remove ("ChangeSequence")
        Session.Remove ("ChangePriority")
        Session.Remove ("ChangeRisk")
        Session.Remove ("ChangeImpact")
        Session.Remove ("ChangeType")
        Session.Remove ("ChangeSLA")
        Session.Remove ("ChangeUrgency")

        Session.Remove ("ChangeAssignedToGroup")
        Session.Remove ("ChangeAssignedTo")
        Session.Remove ("ChangeChangeManager")
        Session.Remove ("ChangeImplementor")
        Session.Remove ("ChangeImplementorGroup")

        Session.Remove ("ChangePlannedStartDate")
        Session.Remove ("ChangePlannedEndDate")
        Session.Remove ("ChangeAcutalStartDate")
        Session.Remove ("ChangeActualEndDate")
        Session.Remove ("ChangePlannedDuration")
        Session.Remove ("ChangeActualDuration")

        Session.Remove ("ChangeSubmitter")
        Session.Remove ("ChangeCreateDate")
        Session.Remove ("ChangeLastModifiedBy")
        Session.Remove ("ChangeLastModifiedDate")

        Session.Remove ("ChangeCompletionDate")
        Session.Remove ("ChangeDuration")

ErrorHandler:
    End Sub

    'Remove project console dirty-data variables
    Public Sub ClearProjectDirtyData()
        ' Removes every Project-prefixed key, including the committee and player list keys, so the
        ' project console's next load reads no leftover values.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove ("ProjectID")
        Session.Remove ("ProjectDBID")

        Session.Remove ("ProjectName")
        Session.Remove ("ProjectStatus")
        Session.Remove ("ProjectPriority")
        Session.Remove ("ProjectLocation")
        Session.Remove ("ProjectImpact")
        Session.Remove ("ProjectSLA")
        Session.Remove ("ProjectComment")

        Session.Remove ("ProjectOwner")
        Session.Remove ("ProjectManager")
        Session.Remove ("ProjectSteeringCommitteeList")
        Session.Remove ("ProjectProjectPlayerList")
        Session.Remove ("ProjectCommittee")
        Session.Remove ("ProjectProjectPlayer")

        Session.Remove ("ProjectProposedStart")
        Session.Remove ("ProjectActualStart")
        Session.Remove ("ProjectProposedEnd")
        Session.Remove ("ProjectActualEnd")
        Session.Remove ("ProjectDeadline")
        Session.Remove ("ProjectAuditDate")

        Session.Remove ("ProjectCompany")
        Session.Remove ("ProjectBusinessUnit")
        Session.Remove ("ProjectSiteDropDown")
        Session.Remove ("ProjectOrganization")
        Session.Remove ("ProjectDepartment")

        Session.Remove ("ProjectAssignedTo")
        Session.Remove ("ProjectTier1")
        Session.Remove ("ProjectTier2")
        Session.Remove ("ProjectTier3")
        Session.Remove ("ProjectTier4")

ErrorHandler:
    End Sub

    'Clear asset console dirty-data variables
    'This routine finds and removes all the asset Session variables
    Private Sub ClearAssetDirtyData()

        ' Removes each paired _Text/_Value or Text/Value key together with its partner. The last
        ' removal, ShowInDatagrid, has no Asset prefix, so it also clears that flag for any other
        ' reader of the key.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove ("AssetID")
        Session.Remove ("AssetAssetID")
        Session.Remove ("AssetComment")
        Session.Remove ("AssetAssignedTo_Text")
        Session.Remove ("AssetAssignedTo_Value")
        Session.Remove ("AssetAssetName")
        Session.Remove ("AssetLocation")
        Session.Remove ("AssetBackupAssetID_Text")
        Session.Remove ("AssetBackupAssetID_Value")
        Session.Remove ("AssetStatusText")
        Session.Remove ("AssetStatusValue")
        Session.Remove ("AssetStatusReasonText")
        Session.Remove ("AssetStatusReasonValue")
        Session.Remove ("AssetLastModifiedByText")
        Session.Remove ("AssetLastModifiedByValue")
        Session.Remove ("AssetLastModifiedDateText")
        Session.Remove ("AssetLastModifiedDateValue")
        Session.Remove ("AssetSubmitterText")
        Session.Remove ("AssetSubmitterValue")
        Session.Remove ("AssetSubmitDateText")
        Session.Remove ("AssetSubmitDateValue")
        Session.Remove ("AssetImpactText")
        Session.Remove ("AssetImpactValue")
        Session.Remove ("AssetPriorityText")
        Session.Remove ("AssetPriorityValue")
        Session.Remove ("AssetTagNumber")
        Session.Remove ("AssetModelNumber")
        Session.Remove ("AssetClassText")
        Session.Remove ("AssetClassValue")
        Session.Remove ("AssetTypeText")
        Session.Remove ("AssetTypeValue")
        Session.Remove ("AssetSupplier")
        Session.Remove ("AssetSerialNumber")
        Session.Remove ("AssetVersion")
        Session.Remove ("AssetMfgName")
        Session.Remove ("AssetSupplierName")
        Session.Remove ("AssetPartNumber")
        Session.Remove ("AssetSupportedText")
        Session.Remove ("AssetSupportedValue")
        Session.Remove ("AssetOwnershipTypeText")
        Session.Remove ("AssetOwnershipTypeValue")
        Session.Remove ("AssetReceivedDate")
        Session.Remove ("AssetAvailabilityDate")
        Session.Remove ("AssetDeployedDate")
        Session.Remove ("AssetReturnDate")
        Session.Remove ("AssetAuditDate")
        Session.Remove ("AssetDisposalDate")
        Session.Remove ("AssetDBID")
        Session.Remove ("AssetCompanyText")
        Session.Remove ("AssetBusinessUnitText")
        Session.Remove ("AssetSiteText")
        Session.Remove ("AssetOrganizationText")
        Session.Remove ("AssetDepartmentText")
        Session.Remove ("AssetTier1Text")
        Session.Remove ("AssetTier2Text")
        Session.Remove ("AssetTier3Text")
        Session.Remove ("AssetTier4Text")
        Session.Remove ("AssetSubmitter")
        Session.Remove ("AssetSubmitDate")
        Session.Remove ("AssetLastModifiedBy")
        Session.Remove ("AssetLastModifiedDate")

        Session.Remove ("ShowInDatagrid")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Copies the chosen value's display text into the AttributeValue box. The guard skips this
    ''' when the postback arrives with no item selected.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing (ValuesList.SelectedItem) Then
            AttributeValue.Text = ValuesList.SelectedItem.Text
        End If

        ' Rebuilds the page title from the localized "Site" text plus the site name. For language
        ' "English", the lookup key is "English Site". HtmlEncode makes markup characters in the
        ' name render as text.
        Label1.Text = Application.Item(Session("Language") & " Site") & " " & Server.HtmlEncode(Name.Text)

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Same reset sequence as the other tabs, with "Associations" as the grid type.
    ''' </summary>
    Private Sub ShowAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Associations")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")
        Session.Remove ("SiteSearchSortColumn")
        Session.Remove ("SiteSearchSortOrder")
        Session.Remove ("SiteSearchSortColumnNumber")

        BindData(Session("SiteDatagridType"))
    End Sub

    ''' <summary>
    ''' Shows and enables the journal controls and disables this button so that the active tab
    ''' cannot be re-clicked.
    ''' </summary>
    Private Sub JournalEntriesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JournalEntriesButton.Click
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True

        ' Unlike the tab handlers above, this clears only the grid type, highlight and page index.
        ' The sort keys stay in session.
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "JournalEntries")
        Session.Remove ("HighlightedSiteDatagridID")
        Session.Remove ("SitePageIndex")

        BindData(Session("SiteDatagridType"))

        ' Hides the attribute and attachment control groups and re-enables their buttons, so that
        ' only one of the three groups is visible at a time.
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

        Label1.Text = Application.Item(Session("Language") & " Site") & " " & Server.HtmlEncode(Name.Text)
    End Sub

    ''' <summary>
    ''' Mirror of the journal handler: hides the journal group, shows the attribute group with
    ''' SaveAttribute explicitly enabled, and disables this button while it is active.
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
        ' Switches the grid to "Attributes" and resets the highlight and page index. Sort keys are
        ' left as they were.
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Attributes")
        Session.Remove ("HighlightedSiteDatagridID")

        Session.Remove ("SitePageIndex")
        BindData(Session("SiteDatagridType"))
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
        ' Unlike the journal handler, this title uses a literal "Site " prefix instead of the
        ' Application lookup.
        Label1.Text = "Site " & Server.HtmlEncode(Name.Text)
    End Sub

    ''' <summary>
    ''' Shows the file upload, attachment comment and attachment action controls, hides the journal
    ''' and attribute groups, and disables this button while its tab is active.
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

        ' Binds the "Attachments" grid from its first page with no highlighted row.
        Session.Remove ("SiteDatagridType")
        Session.Add ("SiteDatagridType", "Attachments")
        Session.Remove ("HighlightedSiteDatagridID")

        Session.Remove ("SitePageIndex")
        BindData(Session("SiteDatagridType"))

        Label1.Text = "Site " & Server.HtmlEncode(Name.Text)
    End Sub

    ''' <summary>
    ''' Returns the attribute editor to an empty state, refills the lists if they hold no items, and
    ''' rebinds the current grid.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objEasyAccess As Object
        Dim rstMain As New ADODB.Recordset
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Blanks the text of the first entry and selects it, so the list shows an empty choice.
        ' That entry's Value is not changed.
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If

        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If

        Attribute.Text = ""
        AttributeValue.Text = ""

        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")

        ' Removes the attribute editor's saved selections and the grid position, so neither the
        ' form nor the grid restores the previous choice.
        Session.Remove ("SiteAttribute")
        Session.Remove ("SiteValuesList")
        Session.Remove ("SiteAttributesList")
        Session.Remove ("SiteAttributeValue")
        Session.Remove ("SitePageIndex")
        Session.Remove ("HighlightedSiteDatagridID")

        ' This is true only when the list had no items at all, because a non-empty list still
        ' holds its blanked first entry from above.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            ' A single-space entry is added first so that the list opens with nothing chosen ahead
            ' of the real names.
            AttributesList.Items.Add(" ")

            objEasyAccess = CreateObject("EasyAccess.biz")
            ' Fetches distinct attribute names defined for the 'Contact' module, sorted ascending.
            ' Each name becomes both the text and the value of a list item.
            rstMain = objEasyAccess.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An EOF check on a freshly opened recordset means no rows were returned, so the loop
            ' is skipped and only the blank entry remains.
            If Not rstMain.EOF Then
                rstMain.MoveFirst()
                Do While Not rstMain.EOF
                    AttributesList.Items.Add(New ListItem(rstMain.Fields("AttributeName").Value, rstMain.Fields("AttributeName").Value))
                    rstMain.MoveNext()
                Loop
            End If

            ' Closes the recordset and drops the COM reference, so neither outlives this request.
            rstMain.Close()
            objEasyAccess = Nothing
        End If

        ' Gives an empty values list one blank entry, so it never renders with no items.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        ' Delete is disabled because the cleared form has no attribute selected to delete.
        DeleteAttribute.Enabled = False

        ' Rebinds the grid type that was already active, now with no highlighted row and on page
        ' one.
        BindData(Session("SiteDatagridType"))

ErrorHandler:
    End Sub

    Private Sub ContactConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        ' Leaves this page for the contact console without clearing any Site session keys.
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Redirects to the help console. The session state of this page is left untouched.
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
