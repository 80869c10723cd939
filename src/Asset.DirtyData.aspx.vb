Imports System
Imports System.Data.SqlClient
Imports System.Web.mail
Imports System.Web.MailMessage
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls

Partial Public Class Asset
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field goes under its own fixed session key prefixed "Asset". Remove then Add replaces
    ''' the previous entry for that key. Code that restores the form must use exactly these key
    ''' names.
    ''' </summary>
    Private Sub SaveDirtyData()

        '------------------------
        ' Purpose: To save all not-required fields that
        '          the user has entered so far
        '------------------------

        On Error GoTo PROC_ERR


        ' The error trap here is armed on every call, whatever the Tracing session value, unlike
        ' the page handlers. So a failure while saving is passed to ShowMessage instead of
        ' reaching the caller, and the caller's redirect still happens.
        Dim Biz As New bizClass

        ' While a record lock is held, its asset ID replaces the general "AssetID" key. That key
        ' is separate from "AssetAssetID" below, which holds whatever is typed in the box.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            ' When no record lock is held, this block is skipped and any AssetID already in the
            ' session keeps its earlier value rather than being cleared.
            Session.Remove("AssetID")
            Session.Add("AssetID", Session("RecordLockAssetID"))
        End If

        ' AssetID
        If Not IsNothing(AssetID.Text) Then
            ' An empty box still passes this test, because IsNothing("") is False. A blank ID is
            ' therefore stored as an empty string and overwrites any earlier saved value.
            Session.Remove("AssetAssetID")
            Session.Add("AssetAssetID", AssetID.Text)
        End If

        'comment
        If Not IsNothing(Comment.Text) Then
            ' The comment is saved as raw text, line breaks included, with no trimming.
            Session.Remove("AssetComment")
            Session.Add("AssetComment", Comment.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(AssignedTo.SelectedItem) Then
            ' Both the text and the value of the selection are kept under separate _Text and
            ' _Value keys. Department_SelectedIndexChanged fills this list with contact IDs added
            ' as plain strings, so the two normally hold the same ID.
            Session.Remove("AssetAssignedTo_Text")
            Session.Add("AssetAssignedTo_Text", AssignedTo.SelectedItem.Text)
            Session.Remove("AssetAssignedTo_Value")
            Session.Add("AssetAssignedTo_Value", AssignedTo.SelectedItem.Value)
        End If

        ' AssetName
        If Not IsNothing(AssetName.Text) Then
            Session.Remove("AssetAssetName")
            Session.Add("AssetAssetName", AssetName.Text)
        End If

        ' Location
        If Not IsNothing(Location.Text) Then
            Session.Remove("AssetLocation")
            Session.Add("AssetLocation", Location.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(BackupAssetID.SelectedItem) Then
            ' When a dropdown has no selected item, nothing is written, and whatever was saved
            ' under these keys on an earlier call stays in the session.
            Session.Remove("AssetBackupAssetID_Text")
            Session.Add("AssetBackupAssetID_Text", BackupAssetID.SelectedItem.Text)
            Session.Remove("AssetBackupAssetID_Value")
            Session.Add("AssetBackupAssetID_Value", BackupAssetID.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Status.SelectedItem) Then
            ' The saved reason only makes sense inside the reason list for the saved status,
            ' because Status_SelectedIndexChanged rebuilds StatusReason from whichever status is
            ' chosen.
            Session.Remove("AssetStatusText")
            Session.Add("AssetStatusText", Status.SelectedItem.Text)
            Session.Remove("AssetStatusValue")
            Session.Add("AssetStatusValue", Status.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(StatusReason.SelectedItem) Then
            ' The blank first entry of StatusReason is a single space, so choosing "no reason"
            ' stores " " here, not an empty string.
            Session.Remove("AssetStatusReasonText")
            Session.Add("AssetStatusReasonText", StatusReason.SelectedItem.Text)
            Session.Remove("AssetStatusReasonValue")
            Session.Add("AssetStatusReasonValue", StatusReason.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(AssetClass.SelectedItem) Then
            ' Class and type are paired the same way as status and reason, since
            ' AssetClass_SelectedIndexChanged rebuilds AssetType from the chosen class.
            Session.Remove("AssetClassText")
            Session.Add("AssetClassText", AssetClass.SelectedItem.Text)
            Session.Remove("AssetClassValue")
            Session.Add("AssetClassValue", AssetClass.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(AssetType.SelectedItem) Then
            ' As with reasons, the blank first type is a single space, so a cleared type is saved
            ' as " ".
            Session.Remove("AssetTypeText")
            Session.Add("AssetTypeText", AssetType.SelectedItem.Text)
            Session.Remove("AssetTypeValue")
            Session.Add("AssetTypeValue", AssetType.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("AssetImpactText")
            Session.Add("AssetImpactText", Impact.SelectedItem.Text)
            Session.Remove("AssetImpactValue")
            Session.Add("AssetImpactValue", Impact.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("AssetPriorityText")
            Session.Add("AssetPriorityText", Priority.SelectedItem.Text)
            Session.Remove("AssetPriorityValue")
            Session.Add("AssetPriorityValue", Priority.SelectedItem.Value)
        End If

        ' TagNumber
        If Not IsNothing(TagNumber) Then
            ' From here on the test is on the control itself, not on its Text. The branch
            ' therefore runs whenever the control exists, and empty text is written as an empty
            ' string.
            Session.Remove("AssetTagNumber")
            Session.Add("AssetTagNumber", TagNumber.Text)
        End If

        ' ModelNumber
        If Not IsNothing(ModelNumber) Then
            Session.Remove("AssetModelNumber")
            Session.Add("AssetModelNumber", ModelNumber.Text)
        End If

        ' SerialNumber
        If Not IsNothing(SerialNumber) Then
            Session.Remove("AssetSerialNumber")
            Session.Add("AssetSerialNumber", SerialNumber.Text)
        End If

        ' Version
        If Not IsNothing(Version) Then
            Session.Remove("AssetVersion")
            Session.Add("AssetVersion", Version.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(MfgName.SelectedItem) Then
            ' For manufacturer and supplier, only the displayed text is saved. No _Value key is
            ' written for them.
            Session.Remove("AssetMfgName")
            Session.Add("AssetMfgName", MfgName.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(SupplierName.SelectedItem) Then
            Session.Remove("AssetSupplierName")
            Session.Add("AssetSupplierName", SupplierName.SelectedItem.Text)
        End If

        ' PartNumber
        If Not IsNothing(PartNumber) Then
            Session.Remove("AssetPartNumber")
            Session.Add("AssetPartNumber", PartNumber.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Supported.SelectedItem) Then
            Session.Remove("AssetSupportedText")
            Session.Add("AssetSupportedText", Supported.SelectedItem.Text)
            Session.Remove("AssetSupportedValue")
            Session.Add("AssetSupportedValue", Supported.SelectedItem.Value)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(OwnershipType.SelectedItem) Then
            Session.Remove("AssetOwnershipTypeText")
            Session.Add("AssetOwnershipTypeText", OwnershipType.SelectedItem.Text)
            Session.Remove("AssetOwnershipTypeValue")
            Session.Add("AssetOwnershipTypeValue", OwnershipType.SelectedItem.Value)
        End If

        ' ReceivedDate
        If Not IsNothing(ReceivedDate) Then
            ' The dates are stored exactly as typed, as text, with no parsing, so an invalid date
            ' is kept as it was entered.
            Session.Remove("AssetReceivedDate")
            Session.Add("AssetReceivedDate", ReceivedDate.Text)
        End If

        ' LastModifiedDate
        If Not IsNothing(LastModifiedDate) Then
            ' The audit fields (last modified, submit date, submitter, last modified by) are saved
            ' along with the user's edits, under the same Asset prefix.
            Session.Remove("AssetLastModifiedDate")
            Session.Add("AssetLastModifiedDate", LastModifiedDate.Text)
        End If

        ' SubmitDate
        If Not IsNothing(SubmitDate) Then
            Session.Remove("AssetSubmitDate")
            Session.Add("AssetSubmitDate", SubmitDate.Text)
        End If

        'Submitter
        If Not IsNothing(Submitter) Then
            Session.Remove("AssetSubmitter")
            Session.Add("AssetSubmitter", Submitter.Text)
        End If

        ' LastModifiedBy
        If Not IsNothing(LastModifiedBy) Then
            Session.Remove("AssetLastModifiedBy")
            Session.Add("AssetLastModifiedBy", LastModifiedBy.Text)
        End If


        ' AvailabilityDate
        If Not IsNothing(AvailabilityDate) Then
            Session.Remove("AssetAvailabilityDate")
            Session.Add("AssetAvailabilityDate", AvailabilityDate.Text)
        End If

        ' DeployedDate
        If Not IsNothing(DeployedDate) Then
            Session.Remove("AssetDeployedDate")
            Session.Add("AssetDeployedDate", DeployedDate.Text)
        End If

        ' ReturnDate
        If Not IsNothing(ReturnDate) Then
            Session.Remove("AssetReturnDate")
            Session.Add("AssetReturnDate", ReturnDate.Text)
        End If

        ' DisposalDate
        If Not IsNothing(DisposalDate) Then
            Session.Remove("AssetDisposalDate")
            Session.Add("AssetDisposalDate", DisposalDate.Text)
        End If

        ' AuditDate
        If Not IsNothing(AuditDate.Text) Then
            ' AuditDate is tested on its Text, like AssetID, so an empty box is still written.
            Session.Remove("AssetAuditDate")
            Session.Add("AssetAuditDate", AuditDate.Text)
        End If

        ' DBID
        If Not IsNothing(DBID) Then
            Session.Remove("AssetDBID")
            Session.Add("AssetDBID", DBID.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Company.SelectedItem) Then
            ' Company through Department are saved by display text.
            ' Department_SelectedIndexChanged also filters contacts by these names (CompanyName,
            ' BusinessUnitName and so on), and a blank here means "none" at that level in that
            ' filter.
            Session.Remove("AssetCompany")
            Session.Add("AssetCompany", Company.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("AssetBusinessUnit")
            Session.Add("AssetBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(AssetSite.SelectedItem) Then
            ' The key is AssetSite, with no doubled prefix, even though the control is also named
            ' AssetSite.
            Session.Remove("AssetSite")
            Session.Add("AssetSite", AssetSite.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("AssetOrganization")
            Session.Add("AssetOrganization", Organization.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("AssetDepartment")
            Session.Add("AssetDepartment", Department.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Tier1.SelectedItem) Then
            ' The four tier dropdowns are saved by text only, under AssetTier1Text to
            ' AssetTier4Text. No value keys are written for them.
            Session.Remove("AssetTier1Text")
            Session.Add("AssetTier1Text", Tier1.SelectedItem.Text)

        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Tier2.SelectedItem) Then
            Session.Remove("AssetTier2Text")
            Session.Add("AssetTier2Text", Tier2.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Tier3.SelectedItem) Then
            Session.Remove("AssetTier3Text")
            Session.Add("AssetTier3Text", Tier3.SelectedItem.Text)
        End If

        '----------------------------- 
        ' dropdown box
        '-------------------------------
        If Not IsNothing(Tier4.SelectedItem) Then
            Session.Remove("AssetTier4Text")
            Session.Add("AssetTier4Text", Tier4.SelectedItem.Text)
        End If

' Reached both after the last field is saved and through Resume from the error handler.
PROC_EXIT:
        Exit Sub

' An error at any step jumps here, so fields before the failing one remain in the session and
' fields after it are not written. Resume PROC_EXIT clears the error before leaving.
PROC_ERR:
        ' ErrorToString with no argument gives the message of the error that set off the trap.
        ShowMessage(ErrorToString())
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' This is the counterpart to SaveDirtyData, called once a save succeeds. The actual removal is
    ''' done by bizClass.ClearAssetDirtyData.
    ''' </summary>
    Private Sub ClearDirtyData()
        '------------------------
        'Purpose: Clear Dirty Data upon save
        '------------------------

        On Error GoTo PROC_ERR


        ' The New here and the call below are both covered by the trap. An error in either goes to
        ' PROC_ERR.
        Dim Biz As New bizClass

        ' CreateNewAsset_Click calls this before starting a new record, so edits pending from the
        ' previous asset are dropped rather than saved.
        Biz.ClearAssetDirtyData()
        ' This releases the reference straight away rather than holding it until the method ends.
        Biz = Nothing

' Reached on success and also after an error has been reported, so the method always returns
' normally.
PROC_EXIT:
        Exit Sub

' A failure in the clear is reported and then swallowed, so the caller carries on as if the clear
' had completed.
PROC_ERR:

        ' The message shown is the text of whichever error was raised, either creating bizClass or
        ' clearing the data.
        ShowMessage(ErrorToString())
        Resume PROC_EXIT

    End Sub


End Class
