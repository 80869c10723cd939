' Releases the record locks held by the current login and wipes the session keys that each
' module's edit screens keep, and also loads per-login settings, permissions, last-login time and
' language into session state. Each Clear…DirtyData method but the purchase-order one follows one
' pattern: if a RecordLock ID for its module is in session, it asks the late-bound COM business
' object to delete the matching RecordLock row, then removes a long fixed list of keys, sometimes
' re-adding a default. The lock delete must come before the lock-ID key is removed, because the
' module ID is read from that key. GetSettings stores the Tracing flag that CheckPermissions,
' GetLastLoginTime, GetLanguage and ClearIncidentDirtyData test; until it holds "False", those
' methods let runtime errors propagate instead of jumping to their NextStep label. All database
' work goes through EAGet, EADelete or CheckPermissions on that object, each passed the caller's
' login type, login ID and session ID.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Derives from Page so that Session is the current request's session state; every member depends
''' on it, so they only work while a request with session state enabled is being handled, since
''' Page.Session throws when no session is available.
''' </summary>
Public Class bizClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Ends work on a Software record for this login: releases the Software record lock, then
    ''' removes the keys for the Software main form and its licence, component, attribute, finance
    ''' and schedule sub-screens. Session.Remove does nothing for an absent key, so the method can
    ''' be called whether or not a Software record was ever opened, and calling it twice has the
    ''' same effect as once. No error handler is installed, so a failure in the lock release
    ''' propagates to the caller and the key removal below is skipped.
    ''' </summary>
    Sub ClearSoftwareDirtyData()

        ' The lock is released only when a lock ID was recorded; with no key present the method
        ' goes straight to clearing keys and makes no call to the business object.
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            Dim ReturnValue
            ' Converting through the Integer-based VariantType enum turns the stored lock ID into
            ' a number; a stored value that cannot convert to an integer raises a conversion error
            ' here, before any key has been removed.
            Dim p_SoftwareID As VariantType = CType(Session("RecordLockSoftwareID"), VariantType)
            Dim SearchCriteria As String = ""
            ' The login is quoted with every single quote doubled so it stays one string literal.
            ' Example: login ab'c and lock ID 42 give LockOwner = 'ab''c' and EAModule =
            ' 'Software' and EAModuleID = 42. Matching on owner, module and ID means only this
            ' login's lock on this record is deleted; locks other users hold on the same record
            ' are not matched.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Software' and EAModuleID = " & CType(p_SoftwareID, String)
            ' A new late-bound COM instance is created for each call; its members are resolved at
            ' run time, so a misspelled method name surfaces only when the line executes.
            Dim bizObject = CreateObject("EasyAccess.biz")
            ' Deletes from the RecordLock table every row matching the criteria; the caller's
            ' login type, login ID and session ID travel with the request, as in every
            ' business-object call in this class.
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Key removal starts only after the lock release, because the release reads
        ' RecordLockSoftwareID; removing that key first would leave the lock row in place.
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordLockSoftwareID")
        Session.Remove("CurrentSoftware")
        Session.Remove("SoftwareID")
        Session.Remove("SoftwareSoftwareID")
        Session.Remove("SoftwareComment")
        Session.Remove("SoftwareAssignedTo_Text")
        Session.Remove("SoftwareAssignedTo_Value")
        Session.Remove("SoftwareSoftwareName")
        Session.Remove("SoftwareLocation")
        Session.Remove("SoftwareBackupSoftwareID_Text")
        Session.Remove("SoftwareBackupSoftwareID_Value")
        Session.Remove("SoftwareStatusText")
        Session.Remove("SoftwareStatusValue")
        Session.Remove("SoftwareStatusReasonText")
        Session.Remove("SoftwareStatusReasonValue")
        Session.Remove("SoftwareLastModifiedByText")
        Session.Remove("SoftwareLastModifiedByValue")
        Session.Remove("SoftwareLastModifiedDateText")
        Session.Remove("SoftwareLastModifiedDateValue")
        Session.Remove("SoftwareSubmitterText")
        Session.Remove("SoftwareSubmitterValue")
        Session.Remove("SoftwareSubmitDateText")
        Session.Remove("SoftwareSubmitDateValue")
        Session.Remove("SoftwareImpactText")
        Session.Remove("SoftwareImpactValue")
        Session.Remove("SoftwarePriorityText")
        Session.Remove("SoftwarePriorityValue")
        Session.Remove("SoftwareTagNumber")
        Session.Remove("SoftwareModelNumber")
        Session.Remove("SoftwareClassText")
        Session.Remove("SoftwareClassValue")
        Session.Remove("SoftwareTypeText")
        Session.Remove("SoftwareTypeValue")
        Session.Remove("SoftwareSupplier")
        Session.Remove("SoftwareSerialNumber")
        Session.Remove("SoftwareVersion")
        Session.Remove("SoftwareMfgName")
        Session.Remove("SoftwareSupplierName")
        Session.Remove("SoftwarePartNumber")
        Session.Remove("SoftwareSupportedText")
        Session.Remove("SoftwareSupportedValue")
        Session.Remove("SoftwareOwnershipTypeText")
        Session.Remove("SoftwareOwnershipTypeValue")
        Session.Remove("SoftwareReceivedDate")
        Session.Remove("SoftwareAvailabilityDate")
        Session.Remove("SoftwareDeployedDate")
        Session.Remove("SoftwareReturnDate")
        Session.Remove("SoftwareAuditDate")
        Session.Remove("SoftwareDisposalDate")
        Session.Remove("SoftwareDBID")
        Session.Remove("SoftwareCompany")
        Session.Remove("SoftwareBusinessUnit")
        Session.Remove("SoftwareSite")
        Session.Remove("SoftwareOrganization")
        Session.Remove("SoftwareDepartment")
        Session.Remove("SoftwareTier1Text")
        Session.Remove("SoftwareTier2Text")
        Session.Remove("SoftwareTier3Text")
        Session.Remove("SoftwareTier4Text")
        Session.Remove("SoftwareSubmitter")
        Session.Remove("SoftwareSubmitDate")
        Session.Remove("SoftwareLastModifiedBy")
        Session.Remove("SoftwareLastModifiedDate")
        ' From here on the keys belong to the licence grid and the component sub-form shown inside
        ' a Software record rather than to the main Software form.
        Session.Remove("ShowInSoftwareLicenseDatagrid")
        Session.Remove("SoftwareLocked")
        Session.Remove("SoftwareLicensesPageIndex")
        Session.Remove("HighlightedSoftwareLicenseID")
        Session.Remove("RecordLockIndividualLicenseID")
        ' SoftwareID is removed again further down; a second Remove on an absent key has no
        ' effect, so the repeats change nothing.
        Session.Remove("SoftwareID")
        ' SoftwareComponent_ keys hold the component fields edited from within a Software record;
        ' they are separate from the Component_ keys cleared by ClearComponentDirtyData.
        Session.Remove("SoftwareComponent_ComponentID")
        Session.Remove("SoftwareComponent_Comment")
        Session.Remove("SoftwareComponent_SerialNumber")
        Session.Remove("SoftwareComponent_Model")
        Session.Remove("SoftwareComponent_MfgID")
        Session.Remove("SoftwareComponent_SupplierID")
        Session.Remove("SoftwareComponent_ReceivedDate")
        Session.Remove("SoftwareComponent_AvailabilityDate")
        Session.Remove("SoftwareComponent_DeployedDate")
        Session.Remove("SoftwareComponent_ReturnDate")
        Session.Remove("SoftwareComponent_SupportDate")
        Session.Remove("SoftwareComponent_ComponentName")
        Session.Remove("SoftwareComponent_Location")
        Session.Remove("SoftwareComponent_PartNumber")
        Session.Remove("SoftwareComponent_Version")
        Session.Remove("SoftwareComponent_MfgName")
        Session.Remove("SoftwareComponent_Supplier")
        Session.Remove("SoftwareComponent_Tier1_Text")
        Session.Remove("SoftwareComponent_Tier1_Value")
        Session.Remove("SoftwareComponent_Tier2_Text")
        Session.Remove("SoftwareComponent_Tier2_Value")
        Session.Remove("SoftwareComponent_Tier3_Text")
        Session.Remove("SoftwareComponent_Tier3_Value")
        Session.Remove("SoftwareComponent_Tier4_Text")
        Session.Remove("SoftwareComponent_Tier4_Value")
        Session.Remove("SoftwareComponent_SoftwareID_Text")
        Session.Remove("SoftwareComponent_SoftwareID_Value")
        Session.Remove("SoftwareComponent_Status_Text")
        Session.Remove("SoftwareComponent_Status_Value")
        Session.Remove("SoftwareComponent_Supported_Text")
        Session.Remove("SoftwareComponent_Supported_Value")
        Session.Remove("SoftwareComponent_OwnershipType_Text")
        Session.Remove("SoftwareComponent_OwnershipType_Value")
        Session.Remove("SoftwareComponent_DBID")
        Session.Remove("ShowInSoftwareLicenseDatagrid")
        Session.Remove("HighlightedSoftwareLicenseID")
        Session.Remove("SoftwareHighlightedComponentID")
        ' Attribute sub-screen state: grid page, highlighted row, its lock ID and the selected
        ' attribute name and value lists.
        Session.Remove("SoftwareAttributesPageIndex")
        Session.Remove("HighlightedSoftwareAttributeID")
        Session.Remove("RecordLockSoftwareAttributeID")
        Session.Remove("RecordLockSoftwareAttributeIDTryAndGetLock")
        Session.Remove("SoftwareID")
        Session.Remove("SoftwareAttributes_AttributeID")
        Session.Remove("SoftwareAttributes_DBID")
        Session.Remove("SoftwareAttributes_AttributesList_Text")
        Session.Remove("SoftwareAttributes_AttributesList_Value")
        Session.Remove("SoftwareAttributes_ValuesList_Value")
        Session.Remove("SoftwareAttributes_ValuesList_Text")
        Session.Remove("SoftwareAttributes_Attribute")
        Session.Remove("SoftwareAttributes_AttributeValue")
        ' AttributeSearchCriteria has no module prefix; ClearAssetDirtyData removes the same key,
        ' so clearing either module also drops the other's attribute search.
        Session.Remove("AttributeSearchCriteria")
        ' Finance sub-screen keys; the ID of any finance lock is only dropped from session, no
        ' RecordLock row is deleted for it here.
        Session.Remove("HighlightedSoftwareFinanceID")
        Session.Remove("SoftwareFinancesPageIndex")
        Session.Remove("RecordLockSoftwareFinanceID")
        Session.Remove("SoftwareID")
        Session.Remove("HighlightedSoftwareFinanceID")
        Session.Remove("SoftwareFinance_PONumber")
        Session.Remove("SoftwareFinancePurchaseDate")
        Session.Remove("SoftwareFinance_PRNumber")
        Session.Remove("SoftwareFinance_InvoiceNumber")
        Session.Remove("SoftwareFinance_CostCategory_Text")
        Session.Remove("SoftwareFinance_CostCategory_Value")
        Session.Remove("SoftwareFinance_Description")
        Session.Remove("SoftwareFinance_CostCenterCode_Text")
        Session.Remove("SoftwareFinance_CostCenterCode_Value")
        Session.Remove("SoftwareFinance_BudgetCode_Text")
        Session.Remove("SoftwareFinance_BudgetCode_Value")
        Session.Remove("SoftwareFinance_AccountingCode_Text")
        Session.Remove("SoftwareFinance_AccountingCode_Value")
        Session.Remove("SoftwareFinance_CostType_Text")
        Session.Remove("SoftwareFinance_CostType_Value")
        Session.Remove("SoftwareFinance_UnitPrice")
        Session.Remove("SoftwareFinance_SalesTax")
        Session.Remove("SoftwareFinance_CostAmount")
        Session.Remove("SoftwareFinance_Currency")
        Session.Remove("SoftwareFinance_CostDate")
        Session.Remove("SoftwareFinance_CostCenterName_Text")
        Session.Remove("SoftwareFinance_CostCenterName_Value")
        Session.Remove("SoftwareFinance_CostTerm")
        Session.Remove("SoftwareFinance_LastModifiedDate")
        Session.Remove("SoftwareFinance_LastModifiedBy")
        Session.Remove("SoftwareFinance_Submitter")
        Session.Remove("SoftwareFinance_SubmitDate")
        Session.Remove("SoftwareFinance_DBID")
        Session.Remove("SoftwareFinanceSearchCriteria")
        ' Schedule sub-screen keys, covering type, class, frequency, the four categorisation
        ' tiers, the organisation fields and planned and actual dates.
        Session.Remove("SoftwareSchedulePageIndex")
        Session.Remove("HighlightedSoftwareScheduleID")
        Session.Remove("RecordLockSoftwareScheduleID")
        Session.Remove("SoftwareSchedule_ScheduleType_Text")
        Session.Remove("SoftwareSchedule_ScheduleType_Value")
        Session.Remove("SoftwareSchedule_Name")
        Session.Remove("SoftwareSchedule_Description")
        Session.Remove("SoftwareSchedule_ScheduleClass_Value")
        Session.Remove("SoftwareSchedule_ScheduleClass_Text")
        Session.Remove("SoftwareSchedule_ScheduleType_Value")
        Session.Remove("SoftwareSchedule_ScheduleType_Text")
        Session.Remove("SoftwareSchedule_ScheduleFrequency_Value")
        Session.Remove("SoftwareSchedule_ScheduleFrequency_Text")
        Session.Remove("SoftwareSchedule_Period")
        Session.Remove("SoftwareSchedule_ScheduleTier1_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier1_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier2_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier2_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier3_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier3_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier4_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier4_Text")
        Session.Remove("SoftwareScheduleCompany")
        Session.Remove("SoftwareScheduleBusinessUnit")
        Session.Remove("SoftwareScheduleSite")
        Session.Remove("SoftwareScheduleOrganization")
        Session.Remove("SoftwareScheduleDepartment")
        Session.Remove("SoftwareScheduleAssignedTo")
        Session.Remove("SoftwareSchedule_ScheduleAssignedTo_Text")
        Session.Remove("SoftwareSchedule_ScheduleStatus_Value")
        Session.Remove("SoftwareSchedule_ScheduleStatus_Text")
        Session.Remove("SoftwareSchedule_ScheduleStartDate")
        Session.Remove("SoftwareSchedule_ScheduleEndDate")
        Session.Remove("SoftwareSchedule_Duration")
        Session.Remove("SoftwareSchedule_ActualStartDate")
        Session.Remove("SoftwareSchedule_ActualEndDate")
        Session.Remove("SoftwareSchedule_Duration")
        Session.Remove("SoftwareSchedule_DBID")
        Session.Remove("SoftwareSchedule_Submitter")
        Session.Remove("SoftwareSchedule_SubmitDate")
        Session.Remove("SoftwareSchedule_LastModifiedBy")
        Session.Remove("SoftwareSchedule_LastModifiedDate")
        Session.Remove("RecordLockScheduleID")

    End Sub

    ''' <summary>
    ''' Ends work on a Component record: releases the Component lock held by this login, then clears
    ''' the Component form with its attribute, asset-grid, finance and association sub-screens. One
    ''' key is re-added with a default value, so after the call the session is not fully free of
    ''' Component keys.
    ''' </summary>
    Sub ClearComponentDirtyData()

        ' Without a RecordLockComponentID in session no delete is sent and only the key clearing
        ' runs.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            Dim ReturnValue
            Dim p_ComponentID As VariantType = CType(Session("RecordLockComponentID"), VariantType)
            Dim SearchCriteria As String = ""
            ' Same criteria shape as the other modules with EAModule = 'Component'; for login xy
            ' and lock ID 7 it reads LockOwner = 'xy' and EAModule = 'Component' and EAModuleID =
            ' 7.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Component' and EAModuleID = " & CType(p_ComponentID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' The lock-ID key is removed only now, after the delete above has already read it.
        Session.Remove("RecordLockComponentID")
        Session.Remove("CurrentComponent")
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("ComponentID")
        Session.Remove("Component_ComponentID")
        Session.Remove("Component_Comment")
        Session.Remove("Component_SerialNumber")
        Session.Remove("Component_Model")
        Session.Remove("Component_SupplierName")
        Session.Remove("Component_ReceivedDate")
        Session.Remove("Component_AvailabilityDate")
        Session.Remove("Component_DeployedDate")
        Session.Remove("Component_ReturnDate")
        Session.Remove("Component_AuditDate")
        Session.Remove("Component_DisposalDate")
        Session.Remove("Component_ComponentName")
        Session.Remove("Component_Location")
        Session.Remove("Component_PartNumber")
        Session.Remove("Component_Priority_Text")
        Session.Remove("Component_TagNumber")
        Session.Remove("Component_ComponentClass")
        Session.Remove("Component_ComponentClass_Text")
        Session.Remove("Component_ComponentClass_Value")
        Session.Remove("Component_Type_Text")
        Session.Remove("Component_Type_Value")
        Session.Remove("Component_Impact_Text")
        Session.Remove("Component_Version")
        Session.Remove("Component_MfgName")
        Session.Remove("Component_Supplier")
        Session.Remove("Component_Tier1_Text")
        Session.Remove("Component_StatusReason")
        Session.Remove("Component_StatusReason_Value")
        Session.Remove("Component_StatusReason_Text")
        Session.Remove("Component_Status")
        Session.Remove("Component_Tier1_Value")
        Session.Remove("Component_Tier2_Text")
        Session.Remove("Component_Tier2_Value")
        Session.Remove("Component_Tier3_Text")
        Session.Remove("Component_Tier3_Value")
        Session.Remove("Component_Tier4_Text")
        Session.Remove("Component_Tier4_Value")
        Session.Remove("Component_AssetID_Text")
        Session.Remove("Component_AssetID_Value")
        Session.Remove("Component_Status_Text")
        Session.Remove("Component_Status_Value")
        Session.Remove("Component_Supported_Text")
        Session.Remove("Component_Supported_Value")
        Session.Remove("Component_OwnershipType_Text")
        Session.Remove("Component_OwnershipType_Value")
        Session.Remove("Component_DBID")
        Session.Remove("Component_Submitter")
        Session.Remove("Component_SubmitDate")
        Session.Remove("Component_LastModifiedBy")
        Session.Remove("Component_LastModifiedDate")
        Session.Remove("ComponentCompany")
        Session.Remove("ComponentBusinessUnit")
        Session.Remove("ComponentSite")
        Session.Remove("ComponentOrganization")
        Session.Remove("ComponentDepartment")
        Session.Remove("Component_AssignedTo_Text")
        ' Component attribute sub-screen keys, including its own lock and try-and-get-lock keys.
        Session.Remove("ComponentAttributesPageIndex")
        Session.Remove("HighlightedComponentAttributeID")
        Session.Remove("RecordLockComponentAttributeID")
        Session.Remove("RecordLockComponentAttributeIDTryAndGetLock")
        Session.Remove("ComponentID")
        Session.Remove("ComponentAttributes_AttributeID")
        Session.Remove("ComponentAttributes_DBID")
        Session.Remove("ComponentAttributes_Attribute_Text")
        Session.Remove("ComponentAttributes_AttributeValue_Text")
        Session.Remove("ComponentAttributes_NewAttribute")
        Session.Remove("ComponentAttributes_NewAttributeValue")
        Session.Remove("ComponentAttributes_Submitter")
        Session.Remove("ComponentAttributes_SubmitDate")
        Session.Remove("ComponentAttributes_LastModifiedDate")
        Session.Remove("ComponentAttributes_LastModifiedBy")
        ' The asset grid selector is reset to "Components Asset" instead of being left absent, so
        ' code that reads ShowInComponentAssetDataGrid after a clear gets that value rather than
        ' Nothing.
        Session.Remove("ShowInComponentAssetDataGrid")
        Session.Add("ShowInComponentAssetDataGrid", "Components Asset")
        Session.Remove("HighlightedComponentAssetID")
        ' Component finance sub-screen: highlighted row, page index and lock ID, then every
        ' finance form field.
        Session.Remove("HighlightedComponentFinanceID")
        Session.Remove("ComponentFinancePageIndex")
        Session.Remove("RecordLockComponentFinanceID")
        Session.Remove("ComponentID")
        Session.Remove("HighlightedComponentFinanceID")
        Session.Remove("ComponentFinance_PONumber")
        Session.Remove("ComponentFinancePurchaseDate")
        Session.Remove("ComponentFinance_PRNumber")
        Session.Remove("ComponentFinance_InvoiceNumber")
        Session.Remove("ComponentFinance_CostCategory_Text")
        Session.Remove("ComponentFinance_CostCategory_Value")
        Session.Remove("ComponentFinance_Description")
        Session.Remove("ComponentFinance_CostCenterCode_Text")
        Session.Remove("ComponentFinance_CostCenterCode_Value")
        Session.Remove("ComponentFinance_BudgetCode_Text")
        Session.Remove("ComponentFinance_BudgetCode_Value")
        Session.Remove("ComponentFinance_AccountingCode_Text")
        Session.Remove("ComponentFinance_AccountingCode_Value")
        Session.Remove("ComponentFinance_CostType_Text")
        Session.Remove("ComponentFinance_CostType_Value")
        Session.Remove("ComponentFinance_UnitPrice")
        Session.Remove("ComponentFinance_SalesTax")
        Session.Remove("ComponentFinance_CostAmount")
        Session.Remove("ComponentFinance_Currency")
        Session.Remove("ComponentFinance_CostDate")
        Session.Remove("ComponentFinance_CostCenterName_Text")
        Session.Remove("ComponentFinance_CostCenterName_Value")
        Session.Remove("ComponentFinance_CostTerm")
        Session.Remove("ComponentFinance_LastModifiedDate")
        Session.Remove("ComponentFinance_LastModifiedBy")
        Session.Remove("ComponentFinance_Submitter")
        Session.Remove("ComponentFinance_SubmitDate")
        Session.Remove("ComponentFinance_DBID")
        ' Association sub-screen state: both grids' page indexes, highlighted rows, sort order and
        ' the module chosen for association searches.
        Session.Remove("ComponentAssociationsPageIndex")
        Session.Remove("RecordLockComponentAssociationID")
        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("ComponentAssociationOrder")
        Session.Remove("ComponentAssociationsDatagrid2PageIndex")
        Session.Remove("ComponentHighlightedModuleAssociationID")
        Session.Remove("ComponentAssociationSearchEAModule")

    End Sub

    ''' <summary>
    ''' Ends work on an Asset record: releases the Asset lock for this login, then removes the Asset
    ''' form keys and the Asset attribute sub-screen keys. It installs no error handler, so a
    ''' failing lock release stops it before any key is removed.
    ''' </summary>
    Sub ClearAssetDirtyData()

        ' No lock ID in session means no delete call; the key clearing still runs.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            Dim ReturnValue
            Dim p_AssetID As VariantType = CType(Session("RecordLockAssetID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'Asset'; the rest of the criteria match the other modules, with the
            ' login's single quotes doubled.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Asset' and EAModuleID = " & CType(p_AssetID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Both lock keys are removed after the release so the stored ID was still available to
        ' build the criteria.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordLockAssetID")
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
        Session.Remove("AssetCompany")
        Session.Remove("AssetBusinessUnit")
        Session.Remove("AssetSite")
        Session.Remove("AssetOrganization")
        Session.Remove("AssetDepartment")
        Session.Remove("AssetTier1Text")
        Session.Remove("AssetTier2Text")
        Session.Remove("AssetTier3Text")
        Session.Remove("AssetTier4Text")
        Session.Remove("AssetSubmitter")
        Session.Remove("AssetSubmitDate")
        Session.Remove("AssetLastModifiedBy")
        Session.Remove("AssetLastModifiedDate")
        ' Grid selector, current-asset marker and locked flag; unlike the Component method, no
        ' default grid selector is put back.
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Remove("CurrentAsset")
        Session.Remove("AssetLocked")
        ' This key has no module prefix and is also removed by ClearSoftwareDirtyData, so either
        ' call clears the shared attribute search.
        Session.Remove("AttributeSearchCriteria")
        ' Asset attribute sub-screen: highlighted row, page index, lock IDs and the selected
        ' attribute and value entries.
        Session.Remove("HighlightedAssetAttributeID")
        Session.Remove("AssetAttributesPageIndex")
        Session.Remove("RecordLockAssetAttributeID")
        Session.Remove("RecordLockAssetAttributeIDTryAndGetLock")
        Session.Remove("AssetID")
        Session.Remove("AssetAttributes_AttributeID")
        Session.Remove("AssetAttributes_DBID")
        Session.Remove("AssetAttributes_AttributesList_Text")
        Session.Remove("AssetAttributes_AttributesList_Value")
        Session.Remove("AssetAttributes_ValuesList_Value")
        Session.Remove("AssetAttributes_ValuesList_Text")
        Session.Remove("AssetAttributes_Attribute")
        Session.Remove("AssetAttributes_AttributeValue")
        ' Session keys compare without regard to case, so this entry and
        ' RecordLockAssetAttributeID above are the same key and the second removal has no effect.
        Session.Remove("RecordlockAssetAttributeID")
        Session.Remove("HighlightedAssetAttributeID")

    End Sub

    ''' <summary>
    ''' Ends work on a Change record: releases the Change lock, deletes this login's Attribute rows
    ''' that carry EAModuleID 0, then clears the Change form and its impacted-area, task, approval,
    ''' worklog, finance, association and attribute sub-screens. ShowInDatagrid is put back to a
    ''' default afterwards.
    ''' </summary>
    Sub ClearChangeDirtyData()

        ' Locals are declared at method level because SearchCriteria and bizObject are reused by
        ' the unconditional Attribute delete below.
        Dim p_ChangeID As VariantType
        Dim ReturnValue
        Dim SearchCriteria As String = ""
        Dim bizObject

        ' Lock release runs only when a Change lock ID is stored in session.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            p_ChangeID = CType(Session("RecordLockChangeID"), VariantType)
            ' EAModule is 'Change'; the stored ID goes through the VariantType conversion, so it
            ' must be convertible to an integer.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Change' and EAModuleID = " & CType(p_ChangeID, String)
            bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Runs whether or not a lock was released. For login xy the criteria are EAModuleID = 0
        ' and AgentID = 'xy', so only Attribute rows with EAModuleID 0 entered under this login
        ' are removed, whatever module they were created in.
        SearchCriteria = "EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        ' A fresh business object is created because the earlier one, if any, was already
        ' released.
        bizObject = CreateObject("EasyAccess.biz")
        ReturnValue = bizObject.EADelete("Attribute", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Clearing starts with the two lock keys; the release above has already consumed
        ' RecordLockChangeID.
        Session.Remove("RecordLockChangeID")
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Remove("CurrentChange")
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
        Session.Remove("ChangeCompletionType")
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
        Session.Remove("ChangeActualStartDate")
        Session.Remove("ChangeActualEndDate")
        Session.Remove("ChangeCompletionDate")
        Session.Remove("ChangeDuration")
        Session.Remove("ChangePlannedDuration")
        Session.Remove("ChangeActualDuration")
        Session.Remove("ChangeSubmitter")
        Session.Remove("ChangeCreateDate")
        Session.Remove("ChangeLastModifiedBy")
        Session.Remove("ChangeLastModifiedDate")
        Session.Remove("ChangeCompletionDate")
        Session.Remove("ChangeDuration")
        ' Change impacted-area form fields, grid page, highlighted row and its lock ID.
        Session.Remove("ChangeImpactedAreaStatus")
        Session.Remove("ChangeImpactedAreaDescription")
        Session.Remove("ChangeImpactedAreaCompany")
        Session.Remove("ChangeImpactedAreaBusinessUnit")
        Session.Remove("ChangeImpactedAreaSite")
        Session.Remove("ChangeImpactedAreaOrganization")
        Session.Remove("ChangeImpactedAreaDepartment")
        Session.Remove("ChangeImpactedAreaDBID")
        Session.Remove("ChangeImpactedAreaSubmitter")
        Session.Remove("ChangeImpactedAreaCreateDate")
        Session.Remove("ChangeImpactedAreaLastModifiedBy")
        Session.Remove("ChangeImpactedAreaLastModifiedDate")
        Session.Remove("ChangeImpactedAreasPageIndex")
        Session.Remove("HighlightedChangeImpactedAreasDatagridID")
        Session.Remove("RecordLockChangeImpactedAreaID")
        Session.Remove("HighlightedChangeTaskID")
        ' ShowInDatagrid is an unprefixed key reset to "Change Tasks", so after this call it is
        ' present with that value rather than absent.
        Session.Remove("ShowInDatagrid")
        Session.Add("ShowInDatagrid", "Change Tasks")
        ' Change approval form fields; the same list appears again below, and removing an absent
        ' key has no effect.
        Session.Remove("ChangeApprovalsApprovalPhase")
        Session.Remove("ChangeApprovalsApprovalStatus")
        Session.Remove("ChangeApprovalsSequence")
        Session.Remove("ChangeApprovalsActualApprover")
        Session.Remove("ChangeApprovalsApprovalDeadline")
        Session.Remove("ChangeApprovalsDecisionDate")
        Session.Remove("ChangeApprovalsSLA")
        Session.Remove("ChangeApprovalsDBID")
        Session.Remove("ChangeApprovalsSubmitter")
        Session.Remove("ChangeApprovalsCreateDate")
        Session.Remove("ChangeApprovalsLastModifiedDate")
        Session.Remove("ChangeApprovalsLastModifiedBy")
        Session.Remove("ChangeApprovalsComments")
        Session.Remove("ChangeApprovalsRejectionReason")
        Session.Remove("ChangeApprovalsApprovalGroup")
        Session.Remove("ChangeApprovalsApproverName")
        Session.Remove("ChangeApprovals.IndividualAprroverRadioButton")
        Session.Remove("ChangeApprovalsGroupApprovalRadioButton")
        Session.Remove("RecordLockApprovalID")
        ' Change worklog state: lock ID, grid page, highlighted entry with its date and duration,
        ' and the entry form fields.
        Session.Remove("RecordLockChangeWorklogID")
        Session.Remove("ChangeWorklogSelectionPageIndex")
        Session.Remove("HighlightedChangeWorklog")
        Session.Remove("ChangeWorklogEntry")
        Session.Remove("ChangeWorklogDuration")
        Session.Remove("ChangeWorklogDate")
        Session.Remove("ChangeWorklogSubmitter")
        Session.Remove("ChangeWorklogCreateDate")
        Session.Remove("ChangeWorklogLastModifiedDate")
        Session.Remove("ChangeWorklogLastModifiedBy")
        Session.Remove("ChangeWorklogWorkLogID")
        Session.Remove("HighlightedChangeWorklogEntry")
        Session.Remove("HighlightedChangeWorklogDate")
        Session.Remove("HighlightedChangeWorklogDuration")
        Session.Remove("ChangeID")
        ' Change finance form fields, repeated later in the method together with the finance grid
        ' keys.
        Session.Remove("HighlightedChangeFinanceID")
        Session.Remove("ChangeFinance_PONumber")
        Session.Remove("ChangeFinancePurchaseDate")
        Session.Remove("ChangeFinance_PRNumber")
        Session.Remove("ChangeFinance_InvoiceNumber")
        Session.Remove("ChangeFinance_CostCategory_Text")
        Session.Remove("ChangeFinance_CostCategory_Value")
        Session.Remove("ChangeFinance_Description")
        Session.Remove("ChangeFinance_CostCenterCode_Text")
        Session.Remove("ChangeFinance_CostCenterCode_Value")
        Session.Remove("ChangeFinance_BudgetCode_Text")
        Session.Remove("ChangeFinance_BudgetCode_Value")
        Session.Remove("ChangeFinance_AccountingCode_Text")
        Session.Remove("ChangeFinance_AccountingCode_Value")
        Session.Remove("ChangeFinance_CostType_Text")
        Session.Remove("ChangeFinance_CostType_Value")
        Session.Remove("ChangeFinance_UnitPrice")
        Session.Remove("ChangeFinance_SalesTax")
        Session.Remove("ChangeFinance_CostAmount")
        Session.Remove("ChangeFinance_Currency")
        Session.Remove("ChangeFinance_CostDate")
        Session.Remove("ChangeFinance_CostCenterName_Text")
        Session.Remove("ChangeFinance_CostCenterName_Value")
        Session.Remove("ChangeFinance_CostTerm")
        Session.Remove("ChangeFinance_LastModifiedDate")
        Session.Remove("ChangeFinance_LastModifiedBy")
        Session.Remove("ChangeFinance_Submitter")
        Session.Remove("ChangeFinance_SubmitDate")
        Session.Remove("ChangeFinance_DBID")
        ' Association search inputs and saved criteria, then the association grids' page indexes
        ' and highlighted rows.
        Session.Remove("ChangeAssociatedEAModule")
        Session.Remove("ChangeAssociatedEAModuleID")
        Session.Remove("ChangeAssociatedItem")
        Session.Remove("ChangeAssociatedType")
        Session.Remove("ChangeAssociatedStatus")
        Session.Remove("ChangeAssociatedDescription")
        Session.Remove("ChangeEAModule")
        Session.Remove("ChangeSearchCriteria")
        Session.Remove("ChangePreSavedCriteria")
        Session.Remove("ChangePrimaryDescription")
        Session.Remove("ChangeGlobalCriteria")
        Session.Remove("ChangeAssociationsPageIndex")
        Session.Remove("RecordLockChangeAssociationID")
        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("ChangeAssociationsDatagrid2PageIndex")
        Session.Remove("ChangeHighlightedModuleAssociationID")
        Session.Remove("ChangeAssociationSearchEAModule")
        ' Approval grid state and the original approval status, followed by a second pass over the
        ' approval form keys.
        Session.Remove("ChangeApprovalOriginalStatus")
        Session.Remove("ChangeApprovalsPageIndex")
        Session.Remove("HighlightedChangeApprovalsDatagridID")
        Session.Remove("RecordLockChangeApprovalID")
        Session.Remove("ChangeApprovalsApprovalPhase")
        Session.Remove("ChangeApprovalsApprovalStatus")
        Session.Remove("ChangeApprovalsSequence")
        Session.Remove("ChangeApprovalsActualApprover")
        Session.Remove("ChangeApprovalsApprovalDeadline")
        Session.Remove("ChangeApprovalsDecisionDate")
        Session.Remove("ChangeApprovalsSLA")
        Session.Remove("ChangeApprovalsDBID")
        Session.Remove("ChangeApprovalsSubmitter")
        Session.Remove("ChangeApprovalsCreateDate")
        Session.Remove("ChangeApprovalsLastModifiedDate")
        Session.Remove("ChangeApprovalsLastModifiedBy")
        Session.Remove("ChangeApprovalsComments")
        Session.Remove("ChangeApprovalsRejectionReason")
        Session.Remove("ChangeApprovalsApprovalGroup")
        Session.Remove("ChangeApprovalsApproverName")
        Session.Remove("ChangeApprovals.IndividualApproverRadioButton")
        Session.Remove("ChangeApprovalsGroupApprovalRadioButton")
        Session.Remove("ChangeFinancePageIndex")
        Session.Remove("HighlightedChangeFinanceID")
        Session.Remove("RecordLockChangeFinanceID")
        Session.Remove("HighlightedChangeFinanceDatagridID")
        Session.Remove("ChangeID")
        Session.Remove("HighlightedChangeFinanceID")
        Session.Remove("ChangeFinance_PONumber")
        Session.Remove("ChangeFinancePurchaseDate")
        Session.Remove("ChangeFinance_PRNumber")
        Session.Remove("ChangeFinance_InvoiceNumber")
        Session.Remove("ChangeFinance_CostCategory_Text")
        Session.Remove("ChangeFinance_CostCategory_Value")
        Session.Remove("ChangeFinance_Description")
        Session.Remove("ChangeFinance_CostCenterCode_Text")
        Session.Remove("ChangeFinance_CostCenterCode_Value")
        Session.Remove("ChangeFinance_BudgetCode_Text")
        Session.Remove("ChangeFinance_BudgetCode_Value")
        Session.Remove("ChangeFinance_AccountingCode_Text")
        Session.Remove("ChangeFinance_AccountingCode_Value")
        Session.Remove("ChangeFinance_CostType_Text")
        Session.Remove("ChangeFinance_CostType_Value")
        Session.Remove("ChangeFinance_UnitPrice")
        Session.Remove("ChangeFinance_SalesTax")
        Session.Remove("ChangeFinance_CostAmount")
        Session.Remove("ChangeFinance_Currency")
        Session.Remove("ChangeFinance_CostDate")
        Session.Remove("ChangeFinance_CostCenterName_Text")
        Session.Remove("ChangeFinance_CostCenterName_Value")
        Session.Remove("ChangeFinance_CostTerm")
        Session.Remove("ChangeFinance_LastModifiedDate")
        Session.Remove("ChangeFinance_LastModifiedBy")
        Session.Remove("ChangeFinance_Submitter")
        Session.Remove("ChangeFinance_SubmitDate")
        Session.Remove("ChangeFinance_DBID")
        ' OriginalChangeStatus is dropped with the rest, so a status held from an earlier Change
        ' record is not present after the call.
        Session.Remove("OriginalChangeStatus")
        ' Change attribute sub-screen keys, ending with its lock ID and highlighted row.
        Session.Remove("ChangeAttributesPageIndex")
        Session.Remove("HighlightedChangeAttributeID")
        Session.Remove("ChangeID")
        Session.Remove("ChangeAttributes_AttributeID")
        Session.Remove("ChangeAttributes_DBID")
        Session.Remove("ChangeAttributes_AttributesList_Text")
        Session.Remove("ChangeAttributes_AttributesList_Value")
        Session.Remove("ChangeAttributes_ValuesList_Value")
        Session.Remove("ChangeAttributes_ValuesList_Text")
        Session.Remove("ChangeAttributes_Attribute")
        Session.Remove("ChangeAttributes_AttributeValue")
        Session.Remove("RecordLockChangeAttributeID")
        Session.Remove("HighlightedChangeAttributeID")

    End Sub

    ''' <summary>
    ''' Ends work on a Knowledgebase entry: releases its lock for this login, then clears the entry
    ''' fields and association sub-screen. Errors are not trapped.
    ''' </summary>
    Sub ClearKnowledgebaseDirtyData()

        ' Lock release happens only if RecordLockKnowledgebaseID is set; RecordLockKBID, also
        ' removed below, is not consulted for the release.
        If Not IsNothing(Session("RecordLockKnowledgebaseID")) Then
            Dim ReturnValue
            Dim p_KBID As VariantType = CType(Session("RecordLockKnowledgebaseID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'Knowledgebase'; for lock ID 15 the criteria end in EAModule =
            ' 'Knowledgebase' and EAModuleID = 15.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Knowledgebase' and EAModuleID = " & CType(p_KBID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Both lock-ID key names are removed, after the release has read the one it uses.
        Session.Remove("RecordLockKBID")
        Session.Remove("RecordLockKnowledgebaseID")
        Session.Remove("KnowledgebaseSummary")
        Session.Remove("KnowledgebaseDetails")
        Session.Remove("KnowledgebaseURL")
        Session.Remove("KnowledgebaseIncidentID")
        Session.Remove("KnowledgebaseOwner")
        Session.Remove("KnowledgebaseDate")
        Session.Remove("KnowledgebaseStatus")
        Session.Remove("KnowledgebaseKBID")
        Session.Remove("KnowledgebaseProduct")
        Session.Remove("KnowledgebaseVersion")
        Session.Remove("KnowledgebasePlatform")
        Session.Remove("KnowledgebaseDatabase")
        Session.Remove("KnowledgebaseResolution")
        Session.Remove("KnowledgebaseKeyword")
        ' Keys spelled KnowledgeBase match any KnowledgeBase or Knowledgebase spelling, since
        ' session keys ignore case.
        Session.Remove("KnowledgeBaseAssociationsPageIndex")
        Session.Remove("RecordLockKnowledgeBaseAssociationID")
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseAssociationOrder")
        Session.Remove("KnowledgeBaseAssociationSearchEAModule")
        Session.Remove("KnowledgeBaseAssociationsDatagrid2PageIndex")

    End Sub

    ''' <summary>
    ''' Ends work on a Known Error record: releases its lock, then clears the main form, the worklog
    ''' sub-screen and the association sub-screen. No error handler is set, so a failed release
    ''' leaves every key in place.
    ''' </summary>
    Sub ClearKnownErrorDirtyData()

        ' Nothing is sent to the business object unless RecordLockKnownErrorID holds a value.
        If Not IsNothing(Session("RecordLockKnownErrorID")) Then
            Dim ReturnValue
            Dim p_KnownErrorID As VariantType = CType(Session("RecordLockKnownErrorID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'KnownError', written without a space, and must equal the module text
            ' stored in the lock row for the delete to match.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'KnownError' and EAModuleID = " & CType(p_KnownErrorID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Lock keys and the current and locked markers go first; the release has already used the
        ' ID.
        Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
        Session.Remove("RecordLockKnownErrorID")
        Session.Remove("CurrentKnownErrorID")
        Session.Remove("KnownErrorLocked")
        Session.Remove("KnownErrorSummary")
        Session.Remove("KnownErrorStatusReason")
        Session.Remove("KnownErrorVendorContact")
        Session.Remove("KnownErrorTicket")
        Session.Remove("KnownErrorVendorPhone")
        Session.Remove("KnownErrorVendorEMail")
        Session.Remove("KnownErrorCompanyDropDownList")
        Session.Remove("KnownErrorVendorSLA")
        Session.Remove("KnownErrorAssignedDate")
        Session.Remove("KnownErrorViewAccess")
        Session.Remove("KnownErrorLastModifiedBy")
        Session.Remove("KnownErrorLastModifiedDate")
        Session.Remove("KnownErrorPriority")
        Session.Remove("KnownErrorStatus")
        Session.Remove("KnownErrorStartDate")
        Session.Remove("KnownErrorSLA")
        Session.Remove("KnownErrorProduct")
        Session.Remove("KnownErrorVersion")
        Session.Remove("KnownErrorPlatform")
        Session.Remove("KnownErrorDatabase")
        Session.Remove("KnownErrorAssignedToGroup")
        Session.Remove("KnownErrorAssignedTo")
        Session.Remove("KnownErrorManager")
        Session.Remove("KnownErrorImpact")
        Session.Remove("KnownErrorCategory")
        Session.Remove("KnownErrorUrgency")
        Session.Remove("KnownErrorVendorName")
        Session.Remove("KnownErrorSubmitter")
        Session.Remove("KnownErrorKnownErrorDBID")
        Session.Remove("KnownErrorKBID")
        Session.Remove("StartNewKnownError")
        ' Known Error worklog state: highlighted entry, its lock ID, entry fields and grid page;
        ' KnownErrorWorklogEntry appears twice, which is harmless.
        Session.Remove("KnownErrorHighlightedWorklog")
        Session.Remove("KnownErrorRecordLockKnownErrorWorklogID")
        Session.Remove("KnownErrorHighlightedWorklogDate")
        Session.Remove("KnownErrorHighlightedWorklogDuration")
        Session.Remove("KnownErrorHighlightedWorklogEntry")
        Session.Remove("KnownErrorWorklogEntry")
        Session.Remove("KnownErrorWorklogDuration")
        Session.Remove("KnownErrorWorklogDate")
        Session.Remove("KnownErrorWorklogSelectionPageIndex")
        Session.Remove("KnownErrorWorklogEntry")
        ' Resolution and closure fields of the Known Error form, followed by the worklog audit
        ' fields.
        Session.Remove("KnownErrorResolutionDescription")
        Session.Remove("KnownErrorWorkAround")
        Session.Remove("KnownErrorKnownErrorDuration")
        Session.Remove("KnownErrorResolutionDate")
        Session.Remove("KnownErrorRootCause")
        Session.Remove("KnownErrorClosureSource")
        Session.Remove("KnownErrorKnownErrorCreated")
        Session.Remove("KnownErrorKnowledgebaseEntry")
        Session.Remove("KnownErrorWorkAroundDate")
        Session.Remove("KnownErrorWorklogSubmitter")
        Session.Remove("KnownErrorWorklogCreateDate")
        Session.Remove("KnownErrorWorklogLastModifiedDate")
        Session.Remove("KnownErrorWorklogLastModifiedBy")
        Session.Remove("KnownErrorWorklogWorkLogID")
        ' Association grids' page indexes, highlighted rows and the chosen search module.
        Session.Remove("KnownErrorAssociationsPageIndex")
        Session.Remove("HighlightedKnownErrorAssociationID")
        Session.Remove("KnownErrorAssociationsDatagrid2PageIndex")
        Session.Remove("KnownErrorHighlightedModuleAssociationID")
        Session.Remove("KnownErrorAssociationSearchEAModule")

    End Sub

    ''' <summary>
    ''' Ends work on a Problem record: releases the Problem lock, then clears the main form,
    ''' impacted-area, worklog, finance and association sub-screens. Several keys, such as
    ''' ProblemKBID and ProblemDuration, appear more than once; the extra removals do nothing.
    ''' </summary>
    Sub ClearProblemDirtyData()

        ' The lock release is skipped when no Problem lock ID is stored.
        If Not IsNothing(Session("RecordLockProblemID")) Then
            Dim ReturnValue
            Dim p_ProblemID As VariantType = CType(Session("RecordLockProblemID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'Problem'; the ID must convert to an integer or the conversion raises
            ' before the query is built.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Problem' and EAModuleID = " & CType(p_ProblemID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' The lock and try-and-get-lock keys are removed only after the release above.
        Session.Remove("RecordLockProblemIDTryAndGetLock")
        Session.Remove("RecordLockProblemID")
        Session.Remove("ProblemKnownErrorID")
        Session.Remove("CurrentProblemID")
        Session.Remove("ProblemKBID")
        Session.Remove("ProblemLocked")
        Session.Remove("OpenProblemRedirect")
        ' Priority1Redirect has no module prefix and is also removed by the Incident and
        ' purchase-order clear methods.
        Session.Remove("Priority1Redirect")
        Session.Remove("ProblemSummary")
        Session.Remove("ProblemProblemID")
        Session.Remove("ProblemBusinessUnit")
        Session.Remove("ProblemSite")
        Session.Remove("ProblemOrganization")
        Session.Remove("ProblemDepartment")
        Session.Remove("ProblemAssets")
        Session.Remove("ProblemStatusReason")
        Session.Remove("ProblemImpact")
        Session.Remove("ProblemUrgency")
        Session.Remove("ProblemProblemManager")
        Session.Remove("ProblemProblemDriver")
        Session.Remove("ProblemTargetResolutionDate")
        Session.Remove("ProblemYesReproduce")
        Session.Remove("ProblemNoReproduce")
        Session.Remove("ProblemVendorName")
        Session.Remove("ProblemTicket")
        Session.Remove("ProblemVendorContact")
        Session.Remove("ProblemVendorPhone")
        Session.Remove("ProblemVendorEmail")
        Session.Remove("ProblemVendorSLA")
        Session.Remove("ProblemAssignedDate")
        Session.Remove("ProblemID")
        Session.Remove("ProblemSubmitter")
        Session.Remove("ProblemCreateDate")
        Session.Remove("ProblemLastModifiedBy")
        Session.Remove("ProblemLastModifiedDate")
        Session.Remove("ProblemContactID")
        Session.Remove("ProblemFirstName")
        Session.Remove("ProblemLastName")
        Session.Remove("ProblemPhone")
        Session.Remove("ProblemEMail")
        Session.Remove("ProblemCompany")
        Session.Remove("ProblemAddress")
        Session.Remove("ProblemCity")
        Session.Remove("ProblemState")
        Session.Remove("ProblemZip")
        Session.Remove("ProblemSummary")
        Session.Remove("ProblemPriority")
        Session.Remove("ProblemStatus")
        Session.Remove("ProblemStartdate")
        Session.Remove("ProblemSLA")
        Session.Remove("ProblemProduct")
        Session.Remove("ProblemVersion")
        Session.Remove("ProblemPlatform")
        Session.Remove("ProblemDatabase")
        Session.Remove("ProblemAssignedToGroup")
        Session.Remove("ProblemAssignedTo")
        Session.Remove("ProblemResolutiondate")
        Session.Remove("ProblemCauseType")
        Session.Remove("ProblemResolution")
        Session.Remove("ProblemKBID")
        Session.Remove("ProblemDuration")
        Session.Remove("ProblemSequence")
        Session.Remove("KBProblemSearch")
        Session.Remove("OriginalProblemStatus")
        ' Problem impacted-area form, its lock ID, highlighted row and page index.
        Session.Remove("ProblemImpactedAreaStatus")
        Session.Remove("ProblemImpactedAreaDescription")
        Session.Remove("ProblemImpactedAreaCompany")
        Session.Remove("ProblemImpactedAreaBusinessUnit")
        Session.Remove("ProblemImpactedAreaSite")
        Session.Remove("ProblemImpactedAreaOrganization")
        Session.Remove("ProblemImpactedAreaDepartment")
        Session.Remove("ProblemImpactedAreaDBID")
        Session.Remove("ProblemImpactedAreaSubmitter")
        Session.Remove("ProblemImpactedAreaCreateDate")
        Session.Remove("ProblemImpactedAreaLastModifiedBy")
        Session.Remove("ProblemImpactedAreaLastModifiedDate")
        Session.Remove("RecordLockProblemImpactedAreaID")
        Session.Remove("HighlightedProblemImpactedArea")
        Session.Remove("ProblemImpactedAreaPageIndex")
        ' Problem worklog state and entry form, followed by the resolution and closure fields.
        Session.Remove("ProblemHighlightedWorklog")
        Session.Remove("RecordLockProblemWorklogID")
        Session.Remove("ProblemHighlightedWorklogDate")
        Session.Remove("ProblemHighlightedWorklogDuration")
        Session.Remove("ProblemHighlightedWorklogEntry")
        Session.Remove("ProblemWorklogEntry")
        Session.Remove("ProblemWorklogDuration")
        Session.Remove("ProblemWorklogDate")
        Session.Remove("ProblemWorklogSelectionPageIndex")
        Session.Remove("ProblemWorklogEntry")
        Session.Remove("ProblemResolutionDescription")
        Session.Remove("ProblemWorkAround")
        Session.Remove("ProblemDuration")
        Session.Remove("ProblemRootCause")
        Session.Remove("ProblemClosureSource")
        Session.Remove("ProblemKnownErrorCreated")
        Session.Remove("ProblemKnowledgebase")
        Session.Remove("ProblemWorkAroundDate")
        Session.Remove("ProblemWorklogSubmitter")
        Session.Remove("ProblemWorklogCreateDate")
        Session.Remove("ProblemWorklogLastModifiedDate")
        Session.Remove("ProblemWorklogLastModifiedBy")
        Session.Remove("ProblemWorklogWorkLogID")
        Session.Remove("ProblemID")
        ' Problem finance form fields, grid highlight, lock ID and saved finance search.
        Session.Remove("HighlightedProblemFinanceID")
        Session.Remove("ProblemFinance_PONumber")
        Session.Remove("ProblemFinancePurchaseDate")
        Session.Remove("ProblemFinance_PRNumber")
        Session.Remove("ProblemFinance_InvoiceNumber")
        Session.Remove("ProblemFinance_CostCategory_Text")
        Session.Remove("ProblemFinance_CostCategory_Value")
        Session.Remove("ProblemFinance_Description")
        Session.Remove("ProblemFinance_CostCenterCode_Text")
        Session.Remove("ProblemFinance_CostCenterCode_Value")
        Session.Remove("ProblemFinance_BudgetCode_Text")
        Session.Remove("ProblemFinance_BudgetCode_Value")
        Session.Remove("ProblemFinance_AccountingCode_Text")
        Session.Remove("ProblemFinance_AccountingCode_Value")
        Session.Remove("ProblemFinance_CostType_Text")
        Session.Remove("ProblemFinance_CostType_Value")
        Session.Remove("ProblemFinance_UnitPrice")
        Session.Remove("ProblemFinance_SalesTax")
        Session.Remove("ProblemFinance_CostAmount")
        Session.Remove("ProblemFinance_Currency")
        Session.Remove("ProblemFinance_CostDate")
        Session.Remove("ProblemFinance_CostCenterName_Text")
        Session.Remove("ProblemFinance_CostCenterName_Value")
        Session.Remove("ProblemFinance_CostTerm")
        Session.Remove("ProblemFinance_LastModifiedDate")
        Session.Remove("ProblemFinance_LastModifiedBy")
        Session.Remove("ProblemFinance_Submitter")
        Session.Remove("ProblemFinance_SubmitDate")
        Session.Remove("ProblemFinance_DBID")
        Session.Remove("HighlightedProblemFinanceID")
        Session.Remove("RecordLockProblemFinanceID")
        Session.Remove("ProblemFinanceSearchCriteria")
        ' Association grids and search state, including the saved association search criteria.
        Session.Remove("ProblemAssociationsPageIndex")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("ProblemAssociationsDatagrid2PageIndex")
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchEAModule")
        Session.Remove("ProblemAssociationSearchCriteria")

    End Sub

    ''' <summary>
    ''' Ends work on an Incident record: releases its lock, deletes this login's Attribute rows with
    ''' EAModuleID 0, then clears the Incident form with its impacted-area, worklog, association,
    ''' approval and attribute sub-screens. StartNewImpactedArea is re-added as "False". When
    ''' Tracing is "False" any runtime error jumps to NextStep and the remaining steps are skipped
    ''' without notice.
    ''' </summary>
    Sub ClearIncidentDirtyData()

        ' Only the exact string "False" installs the handler; with Tracing absent or holding
        ' another value, errors reach the caller instead.
        If Session("Tracing") = "False" Then On Error GoTo NextStep
        Dim ReturnValue
        ' Locals sit outside the If so the Attribute delete below can reuse SearchCriteria and
        ' bizObject.
        Dim p_IncidentID As VariantType
        Dim bizObject
        Dim SearchCriteria As String = ""
        ' The release only runs when an Incident lock ID is stored.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            p_IncidentID = CType(Session("RecordLockIncidentID"), VariantType)
            ' EAModule is 'Incident'; for login xy and lock ID 3 the criteria are LockOwner = 'xy'
            ' and EAModule = 'Incident' and EAModuleID = 3.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Incident' and EAModuleID = " & CType(p_IncidentID, String)
            bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Runs on every call, lock or not: Attribute rows entered by this login with EAModuleID 0
        ' are deleted.
        SearchCriteria = "EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        bizObject = CreateObject("EasyAccess.biz")
        ReturnValue = bizObject.EADelete("Attribute", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Key clearing starts with the Incident form fields; some keys such as IncidentSummary and
        ' IncidentSite are listed twice.
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentVendor")
        Session.Remove("IncidentProblemDuration")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentDuration")
        Session.Remove("IncidentSequence")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentBusinessUnit")
        Session.Remove("IncidentSite")
        Session.Remove("IncidentOrganization")
        Session.Remove("IncidentDepartment")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartDate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutionDate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentKBID")
        Session.Remove("IncidentBusinessUnit")
        Session.Remove("IncidentSite")
        Session.Remove("IncidentOrganization")
        Session.Remove("IncidentDepartment")
        Session.Remove("IncidentStatusReason")
        Session.Remove("IncidentUrgency")
        Session.Remove("IncidentImpact")
        Session.Remove("IncidentServiceType")
        Session.Remove("IncidentManager")
        Session.Remove("IncidentVendorName")
        Session.Remove("IncidentTicket")
        Session.Remove("IncidentVendorContact")
        Session.Remove("IncidentVendorEmail")
        Session.Remove("IncidentVendorPhone")
        Session.Remove("IncidentAssignedDate")
        Session.Remove("IncidentVendorSLA")
        Session.Remove("IncidentSubmitter")
        Session.Remove("IncidentCreateDate")
        Session.Remove("IncidentLastModifiedDate")
        Session.Remove("IncidentLastModifiedBy")
        ' Lock keys are removed only here, well after the release read RecordLockIncidentID.
        Session.Remove("RecordLockIncidentID")
        Session.Remove("RecordLockIncidentIDTryAndGetLock")
        ' Priority1Redirect is shared with the Problem and purchase-order clear methods.
        Session.Remove("Priority1Redirect")
        Session.Remove("OpenIncidentRedirect")
        Session.Remove("CurrentIncidentID")
        Session.Remove("IncidentLocked")
        Session.Remove("IncidentProblemID")
        Session.Remove("HighlightedIncidentImpactedArea")
        Session.Remove("IncidentImpactedAreaPageIndex")
        ' These worklog keys carry no Incident prefix, so any other screen using the same names is
        ' cleared as well.
        Session.Remove("HighlightedWorklog")
        Session.Remove("RecordLockWorklogID")
        Session.Remove("HighlightedWorklogDate")
        Session.Remove("HighlightedWorklogDuration")
        Session.Remove("HighlightedWorklogEntry")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
        Session.Remove("WorklogSelectionPageIndex")
        Session.Remove("RecordLockIncidentWorklogID")
        ' StartNewImpactedArea is removed and put back as the string "False", so after the call it
        ' holds that text, not a Boolean.
        Session.Remove("StartNewImpactedArea")
        Session.Add("StartNewImpactedArea", "False")
        Session.Remove("IncidentImpactedAreaStatus")
        Session.Remove("IncidentImpactedAreaDescription")
        Session.Remove("IncidentImpactedAreaCompany")
        Session.Remove("IncidentImpactedAreaBusinessUnit")
        Session.Remove("IncidentImpactedAreaSite")
        Session.Remove("IncidentImpactedAreaOrganziation")
        Session.Remove("IncidentImpactedAreaDepartment")
        Session.Remove("IncidentImpactedAreaDBID")
        Session.Remove("IncidentImpactedAreaSubmitter")
        Session.Remove("IncidentImpactedAreaCreateDate")
        Session.Remove("IncidentImpactedAreaLastModifiedBy")
        Session.Remove("IncidentImpactedAreaLastModifiedDate")
        Session.Remove("RecordLockIncidentImpactedAreaID")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentResolutionDescription")
        Session.Remove("IncidentWorkAround")
        Session.Remove("IncidentDuration")
        Session.Remove("IncidentRootCause")
        Session.Remove("IncidentClosureSource")
        Session.Remove("IncidentKnownErrorCreated")
        Session.Remove("IncidentKnowledgebase")
        Session.Remove("IncidentWorkAroundDate")
        Session.Remove("IncidentWorklogSubmitter")
        Session.Remove("IncidentWorklogCreateDate")
        Session.Remove("IncidentWorklogLastModifiedDate")
        Session.Remove("IncidentWorklogLastModifiedBy")
        Session.Remove("IncidentWorklogWorkLogID")
        Session.Remove("HighlightedIncidentImpactedArea")
        Session.Remove("IncidentImpactedAreaPageIndex")
        ' Incident association grids, highlighted rows, sort order and search module.
        Session.Remove("IncidentAssociationsPageIndex")
        Session.Remove("RecordLockIncidentAssociationID")
        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("IncidentAssociationOrder")
        Session.Remove("IncidentAssociationsDatagrid2PageIndex")
        Session.Remove("IncidentHighlightedModuleAssociationID")
        Session.Remove("IncidentAssociationSearchEAModule")
        ' Incident approval form fields, then the approval lock ID, original status, grid state
        ' and approver flag.
        Session.Remove("IncidentApprovalsApprovalPhase")
        Session.Remove("IncidentApprovalsApprovalStatus")
        Session.Remove("IncidentApprovalsSequence")
        Session.Remove("IncidentApprovalsActualApprover")
        Session.Remove("IncidentApprovalsApprovalDeadline")
        Session.Remove("IncidentApprovalsDecisionDate")
        Session.Remove("IncidentApprovalsSLA")
        Session.Remove("IncidentApprovalsDBID")
        Session.Remove("IncidentApprovalsSubmitter")
        Session.Remove("IncidentApprovalsCreateDate")
        Session.Remove("IncidentApprovalsLastModifiedDate")
        Session.Remove("IncidentApprovalsLastModifiedBy")
        Session.Remove("IncidentApprovalsComments")
        Session.Remove("IncidentApprovalsRejectionReason")
        Session.Remove("IncidentApprovalsApprovalGroup")
        Session.Remove("IncidentApprovalsApproverName")
        Session.Remove("IncidentApprovals.IndividualApproverRadioButton")
        Session.Remove("IncidentApprovalsGroupApprovalRadioButton")
        Session.Remove("RecordLockIncidentApprovalID")
        Session.Remove("IncidentApprovalOriginalStatus")
        Session.Remove("HighlightedIncidentApprovalsDatagridID")
        Session.Remove("IncidentApprovalsPageIndex")
        Session.Remove("IsIncidentApprover")
        ' Attribute and service-request keys; this module clears service-request lock and page
        ' keys too.
        Session.Remove("RecordLockIncidentAttributeID")
        Session.Remove("HighlightedServiceRequestAttributeID")
        Session.Remove("ServiceRequestAttributesPageIndex")
        Session.Remove("PreDefinedServiceRequestID")
        Session.Remove("RecordLockServiceRequestID")
        Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
        Session.Remove("IncidentAttributes_AttributeID")
        Session.Remove("IncidentAttributes_DBID")
        Session.Remove("IncidentAttributes_AttributesList_Text")
        Session.Remove("IncidentAttributes_AttributesList_Value")
        Session.Remove("IncidentAttributes_ValuesList_Value")
        Session.Remove("IncidentAttributes_ValuesList_Text")
        Session.Remove("IncidentAttributes_Attribute")
        Session.Remove("IncidentAttributes_AttributeValue")
        ' OriginalIncidentStatus and IncidentChangeID are the last keys removed before the handler
        ' label.
        Session.Remove("OriginalIncidentStatus")
        Session.Remove("IncidentChangeID")

' Target of the Tracing-controlled handler; reaching it by error skips the remaining removals and
' ends the method.
NextStep:
    End Sub

    ''' <summary>
    ''' Ends work on a Project record: releases the Project lock, then clears the project form and
    ''' its items, resources, phase, dependency, worklog and association sub-screens. Errors are not
    ''' trapped here.
    ''' </summary>
    Sub ClearProjectDirtyData()

        ' The release is sent only if RecordLockProjectID has a value.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            Dim ReturnValue
            Dim p_ProjectID As VariantType = CType(Session("RecordLockProjectID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'Project'; the criteria limit the delete to this login's lock on this
            ' project ID.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Project' and EAModuleID = " & CType(p_ProjectID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Project form fields come first; RecordLockProjectID is removed further down, after the
        ' release has used it.
        Session.Remove("ProjectID")
        Session.Remove("ProjectDBID")
        Session.Remove("ProjectName")
        Session.Remove("ProjectStatus")
        Session.Remove("ProjectPriority")
        Session.Remove("ProjectLocation")
        Session.Remove("ProjectImpact")
        Session.Remove("ProjectSLA")
        Session.Remove("ProjectType")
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
        Session.Remove("ProjectSite")
        Session.Remove("ProjectOrganization")
        Session.Remove("ProjectDepartment")
        Session.Remove("ProjectAssignedTo")
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")
        ' Resource lock IDs for the steering-committee and project-player grids are only dropped
        ' from session; no RecordLock row is deleted for them.
        Session.Remove("RecordLockSteeringCommitteeID")
        Session.Remove("RecordLockProjectPlayersID")
        Session.Remove("RecordLockProjectID")
        Session.Remove("CurrentProject")
        ' Project item form fields, then the item grid page, highlighted row and lock ID.
        Session.Remove("ProjectItemsPhase")
        Session.Remove("ProjectItemsName")
        Session.Remove("ProjectItemsSequence")
        Session.Remove("ProjectItemsDescription")
        Session.Remove("ProjectItemsStatus")
        Session.Remove("ProjectItemsItemType")
        Session.Remove("ProjectItemsPriority")
        Session.Remove("ProjectItemsProjectedCost")
        Session.Remove("ProjectItemsCurrentCost")
        Session.Remove("ProjectItemsActualCost")
        Session.Remove("ProjectItemsPercentageCompleted")
        Session.Remove("ProjectItemsProposedStart")
        Session.Remove("ProjectItemsActualStart")
        Session.Remove("ProjectItemsProposedEnd")
        Session.Remove("ProjectItemsActualEnd")
        Session.Remove("ProjectItemsDeadline")
        Session.Remove("ProjectItemsAuditDate")
        Session.Remove("ProjectItemsCompany")
        Session.Remove("ProjectItemsBusinessUnit")
        Session.Remove("ProjectItemsSite")
        Session.Remove("ProjectItemsOrganization")
        Session.Remove("ProjectItemsDepartment")
        Session.Remove("ProjectItemsAssignedTo")
        Session.Remove("ProjectItemsTier1")
        Session.Remove("ProjectItemsTier2")
        Session.Remove("ProjectItemsTier3")
        Session.Remove("ProjectItemsTier4")
        Session.Remove("ProjectSelectResource")
        Session.Remove("ProjectItemsPageIndex")
        Session.Remove("HighlightedProjectItemID")
        Session.Remove("RecordLockProjectItemID")
        ' Keys prefixed Projectpp, Projectsc and Projecta hold the fields of the three resource
        ' entry forms, followed by their grid page indexes, highlighted rows and lock IDs.
        Session.Remove("ProjectppAgentList")
        Session.Remove("ProjectppStandardRate")
        Session.Remove("ProjectppOvertimeRate")
        Session.Remove("ProjectppStatus")
        Session.Remove("ProjectppBookingType")
        Session.Remove("ProjectppRole")
        Session.Remove("ProjectscAgentList")
        Session.Remove("ProjectscStandardRate")
        Session.Remove("ProjectscStatus")
        Session.Remove("ProjectscOvertimeRate")
        Session.Remove("ProjectscBookingType")
        Session.Remove("ProjectscRole")
        Session.Remove("ProjectaAsset")
        Session.Remove("ProjectaStanrdardRate")
        Session.Remove("ProjectaOvertimeRate")
        Session.Remove("ProjectassetStatus")
        Session.Remove("ProjectaProjectedCost")
        Session.Remove("ProjectaActualCost")
        Session.Remove("ProjectResourcesPageProjectPlayersIndex")
        Session.Remove("HighlightedProjectPlayersAgentID")
        Session.Remove("ProjectResourcesPageAssetIndex")
        Session.Remove("HighlightedProjectResourceAssetID")
        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
        Session.Remove("HighlightedSteeringCommitteeAgentID")
        Session.Remove("HighlightedProjectPlayersAgentID")
        Session.Remove("RecordLockProjectPlayersResourceID")
        Session.Remove("RecordLockSteeringCommitteeResourceID")
        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
        Session.Remove("HighlightedProjectResourceAssetID")
        Session.Remove("RecordLockProjectResourceAssetID")
        Session.Remove("ProjectResourcesAssetIDIndex")
        ' Project phase search, grid state, lock ID and the phase form fields with their four
        ' tiers.
        Session.Remove("ProjectPhaseSearchCriteria")
        Session.Remove("ProjectPhasePageIndex")
        Session.Remove("HighlightedProjectPhaseID")
        Session.Remove("RecordLockProjectPhaseID")
        Session.Remove("ProjectPhaseDBID")
        Session.Remove("ProjectPhaseName")
        Session.Remove("ProjectPhaseDescription")
        Session.Remove("ProjectPhaseSequence")
        Session.Remove("ProjectPhaseDuration")
        Session.Remove("ProjectPhaseProjectedCost")
        Session.Remove("ProjectPhaseCurrentCost")
        Session.Remove("ProjectPhaseActualCost")
        Session.Remove("ProjectPhasePercentageCompleted")
        Session.Remove("ProjectPhaseProposedStart")
        Session.Remove("ProjectPhaseActualStart")
        Session.Remove("ProjectPhaseProposedEnd")
        Session.Remove("ProjectPhaseActualEnd")
        Session.Remove("ProjectPhaseDeadline")
        Session.Remove("ProjectPhaseTier1")
        Session.Remove("ProjectPhaseTier2")
        Session.Remove("ProjectPhaseTier3")
        Session.Remove("ProjectPhaseTier4")
        Session.Remove("ProjectPhaseCategorizationID")
        ' Dependency grid state and the chosen successor and predecessor modules, IDs and
        ' criteria.
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("HighlightedProjectDependencyEAModuleID")
        Session.Remove("HighlightedProjectDependencyEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Remove("SelectedProjecDependencytMessage")
        ' Project worklog highlight, lock ID, entry fields and grid page.
        Session.Remove("HighlightedProjectWorklog")
        Session.Remove("RecordLockProjectWorklogID")
        Session.Remove("HighlightedProjectWorklogDate")
        Session.Remove("HighlightedProjectWorklogDuration")
        Session.Remove("HighlightedProjectWorklogEntry")
        Session.Remove("ProjectWorklogEntry")
        Session.Remove("ProjectWorklogDuration")
        Session.Remove("ProjectWorklogDate")
        Session.Remove("ProjectWorklogSelectionPageIndex")
        ' Association grids and search module for Projects close the list.
        Session.Remove("ProjectAssociationsPageIndex")
        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("RecordLockProjectAssociationID")
        Session.Remove("ProjectAssociationsDatagrid2PageIndex")
        Session.Remove("ProjectHighlightedModuleAssociationID")
        Session.Remove("ProjectAssociationSearchEAModule")

    End Sub

    ''' <summary>
    ''' Ends work on a Task record: releases the Task lock, then clears the task form, worklog and
    ''' association sub-screens. It also removes a Change try-and-get-lock key and a highlighted
    ''' change-task key, so calling it affects Change screen state as well.
    ''' </summary>
    Sub ClearTaskDirtyData()

        ' No release is sent without a stored Task lock ID.
        If Not IsNothing(Session("RecordLockTaskID")) Then
            Dim ReturnValue
            Dim p_TaskID As VariantType = CType(Session("RecordLockTaskID"), VariantType)
            Dim SearchCriteria As String = ""
            ' EAModule is 'Task'; the criteria follow the same owner, module and ID pattern as the
            ' other modules.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Task' and EAModuleID = " & CType(p_TaskID, String)
            Dim bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' The Change try-and-get-lock flag is cleared, but no Change RecordLock row is deleted by
        ' this method.
        Session.Remove("RecordLockTaskID")
        Session.Remove("RecordLockTaskIDTryAndGetLock")
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Remove("TaskContactID")
        Session.Remove("TaskFirstName")
        Session.Remove("TaskLastName")
        Session.Remove("TaskPhone")
        Session.Remove("TaskEmail")
        Session.Remove("TaskCompany")
        Session.Remove("TaskAddress")
        Session.Remove("TaskCity")
        Session.Remove("TaskState")
        Session.Remove("TaskZip")
        Session.Remove("TaskAssets")
        Session.Remove("TaskTaskID")
        Session.Remove("TaskChangeRequestID")
        Session.Remove("TaskStatus")
        Session.Remove("TaskSLA")
        Session.Remove("TaskSequence")
        Session.Remove("TaskSummary")
        Session.Remove("TaskTier1")
        Session.Remove("TaskTier2")
        Session.Remove("TaskTier3")
        Session.Remove("TaskTier4")
        Session.Remove("TaskPriority")
        Session.Remove("TaskRisk")
        Session.Remove("TaskImpact")
        Session.Remove("TaskImplementorGroup")
        Session.Remove("TaskImplementor")
        Session.Remove("TaskImplementorManager")
        Session.Remove("TaskCompletionDate")
        Session.Remove("TaskCompletionType")
        Session.Remove("TaskDuration")
        Session.Remove("TaskBusinessUnit")
        Session.Remove("TaskSite")
        Session.Remove("TaskOrganization")
        Session.Remove("TaskDepartment")
        Session.Remove("TaskStartDate")
        Session.Remove("TaskStatusReason")
        Session.Remove("TaskLastModifiedBy")
        Session.Remove("TaskLastModifiedDate")
        Session.Remove("TaskSubmitter")
        Session.Remove("TaskCreateDate")
        Session.Remove("TaskDBID")
        ' Task worklog fields, grid page and highlighted entry.
        Session.Remove("TaskWorklogEntry")
        Session.Remove("TaskWorklogDuration")
        Session.Remove("TaskWorklogDate")
        Session.Remove("TaskWorklogSubmitter")
        Session.Remove("TaskWorklogCreateDate")
        Session.Remove("TaskWorklogLastModifiedDate")
        Session.Remove("TaskWorklogLastModifiedBy")
        Session.Remove("TaskWorklogWorkLogID")
        Session.Remove("TaskWorklogSelectionPageIndex")
        Session.Remove("HighlightedTaskWorklogEntry")
        Session.Remove("HighlightedTaskWorklogDate")
        Session.Remove("HighlightedTaskWorklogDuration")
        Session.Remove("HighlightedTaskWorklog")
        ' Association search inputs and saved criteria, then the association grids.
        Session.Remove("TaskAssociatedEAModule")
        Session.Remove("TaskAssociatedEAModuleID")
        Session.Remove("TaskAssociatedItem")
        Session.Remove("TaskAssociatedType")
        Session.Remove("TaskAssociatedStatus")
        Session.Remove("TaskAssociatedDescription")
        Session.Remove("TaskEAModule")
        Session.Remove("TaskSearchCriteria")
        Session.Remove("TaskPreSavedCriteria")
        Session.Remove("TaskPrimaryDescription")
        Session.Remove("TaskGlobalCriteria")
        Session.Remove("TaskAssociationsPageIndex")
        Session.Remove("RecordLockTaskAssociationID")
        Session.Remove("TaskAssociationsDatagrid2PageIndex")
        Session.Remove("HighlightedTaskAssociationID")
        Session.Remove("TaskHighlightedModuleAssociationID")
        Session.Remove("TaskAssociationSearchEAModule")
        ' HighlightedChangeTask is cleared last so a task highlighted on a Change screen is no
        ' longer present after the call.
        Session.Remove("HighlightedChangeTask")

    End Sub

    ''' <summary>
    ''' Ends work on a Requisition record: releases its lock, deletes this login's Attribute rows
    ''' with EAModuleID 0, then clears the requisition form, approval and worklog keys. No error
    ''' handler is set.
    ''' </summary>
    Sub ClearRequisitionDirtyData()

        ' Locals are shared between the conditional lock release and the unconditional Attribute
        ' delete.
        Dim ReturnValue
        Dim p_RequisitionID As VariantType
        Dim bizObject
        Dim SearchCriteria As String = ""

        ' The lock release only runs when RecordLockRequisitionID is set.
        If Not IsNothing(Session("RecordLockRequisitionID")) Then
            p_RequisitionID = CType(Session("RecordLockRequisitionID"), VariantType)
            ' EAModule is 'Requisition'; the stored ID must convert to an integer.
            SearchCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Requisition' and EAModuleID = " & CType(p_RequisitionID, String)
            bizObject = CreateObject("EasyAccess.biz")
            ReturnValue = bizObject.EADelete("RecordLock", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' Runs on every call; for login xy the criteria are EAModuleID = 0 and AgentID = 'xy'.
        SearchCriteria = "EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        bizObject = CreateObject("EasyAccess.biz")
        ReturnValue = bizObject.EADelete("Attribute", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Requisition form fields; RequisitionSummary is listed twice.
        Session.Remove("RequisitionSummary")
        Session.Remove("RequisitionContactID")
        Session.Remove("RequisitionFirstName")
        Session.Remove("RequisitionLastName")
        Session.Remove("RequisitionDuration")
        Session.Remove("RequisitionSequence")
        Session.Remove("RequisitionPhone")
        Session.Remove("RequisitionEMail")
        Session.Remove("RequisitionCompany")
        Session.Remove("RequisitionAddress")
        Session.Remove("RequisitionCity")
        Session.Remove("RequisitionState")
        Session.Remove("RequisitionZip")
        Session.Remove("RequisitionSummary")
        Session.Remove("RequisitionPriority")
        Session.Remove("RequisitionStatus")
        Session.Remove("RequisitionStartdate")
        Session.Remove("RequisitionSLA")
        Session.Remove("RequisitionProduct")
        Session.Remove("RequisitionVersion")
        Session.Remove("RequisitionPlatform")
        Session.Remove("RequisitionDatabase")
        Session.Remove("RequisitionAssignedToGroup")
        Session.Remove("RequisitionAssignedTo")
        Session.Remove("RequisitionResolutiondate")
        Session.Remove("RequisitionCauseType")
        Session.Remove("RequisitionResolution")
        Session.Remove("RequisitionKBID")
        Session.Remove("RequisitionBusinessUnit")
        Session.Remove("RequisitionSite")
        Session.Remove("RequisitionOrganization")
        Session.Remove("RequisitionDepartment")
        Session.Remove("RequisitionStatusReason")
        Session.Remove("RequisitionApprovalStatus")
        Session.Remove("RequisitionUrgency")
        Session.Remove("RequisitionImpact")
        Session.Remove("RequisitionServiceType")
        Session.Remove("RequisitionManager")
        Session.Remove("RequisitionVendorName")
        Session.Remove("RequisitionTicket")
        Session.Remove("RequisitionVendorContact")
        Session.Remove("RequisitionVendorEmail")
        Session.Remove("RequisitionVendorPhone")
        Session.Remove("RequisitionAssignedDate")
        Session.Remove("RequisitionVendorSLA")
        Session.Remove("RequisitionSubmitter")
        Session.Remove("RequisitionCreateDate")
        Session.Remove("RequisitionCompletionDate")
        Session.Remove("RequisitionLastModifiedDate")
        Session.Remove("RequisitionLastModifiedBy")
        Session.Remove("RequisitionWorklogEntry")
        Session.Remove("RequisitionWorklogDuration")
        Session.Remove("RequisitionWorklogDate")
        ' Approval lock ID, original status and grid state, then the worklog entry and audit
        ' fields.
        Session.Remove("RecordLockRequisitionApprovalID")
        Session.Remove("RequisitionApprovalOriginalStatus")
        Session.Remove("HighlightedRequisitionApprovalsDatagridID")
        Session.Remove("RequisitionApprovalsPageIndex")
        Session.Remove("RequisitionWorklogEntry")
        Session.Remove("RequisitionWorklogDuration")
        Session.Remove("RequisitionWorklogDate")
        Session.Remove("RequisitionWorklogSubmitter")
        Session.Remove("RequisitionWorklogCreateDate")
        Session.Remove("RequisitionWorklogLastModifiedDate")
        Session.Remove("RequisitionWorklogLastModifiedBy")
        Session.Remove("RequisitionWorklogWorkLogID")
        ' Both lock keys are removed last, after the release has already read
        ' RecordLockRequisitionID.
        Session.Remove("RecordLockRequisitionWorkLogID")
        Session.Remove("RecordLockRequisitionID")

    End Sub

    ''' <summary>
    ''' Clears purchase-order line-item grid state, supplier and lock keys, plus the requisition
    ''' redirect and current-requisition keys, then sets ShowAddress to "Shipping". Unlike the other
    ''' clear methods it sends no delete to the business object, so no RecordLock row is removed
    ''' here.
    ''' </summary>
    Sub ClearPurchaseOrderDirtyData()

        ' Line-item grid page, highlighted and selected row and the sort settings.
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("PurchaseOrderSupplier")
        Session.Remove("PurchaseOrderLineItemsSearchSortOrder")
        Session.Remove("PurchaseOrderLineItemsSearchSortColumn")
        Session.Remove("PurchaseOrderLineItemsSearchSortColumnNumber")
        Session.Remove("RecordLockPurchaseOrderID")
        Session.Remove("RecordLockPurchaseOrderIDTryAndGetLock")
        ' Priority1Redirect is shared with the Problem and Incident clear methods.
        Session.Remove("Priority1Redirect")
        Session.Remove("OpenRequisitionRedirect")
        Session.Remove("CurrentRequisitionID")
        Session.Remove("PurchaseOrderSupplier")
        ' ShowAddress is put back as "Shipping", so after the call that key is present rather than
        ' absent.
        Session.Remove("ShowAddress")
        Session.Add("ShowAddress", "Shipping")

    End Sub

    ''' <summary>
    ''' Asks the business object whether an agent may perform PermissionType in EAModule and returns
    ''' its answer. When Tracing is "False" an error jumps to NextStep before the result is
    ''' assigned, so the function returns the Boolean default False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' The handler is installed only when Tracing holds exactly "False"; otherwise errors
        ' propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo NextStep

        ' LDAP logins are checked under the login type text itself in place of the passed AgentID,
        ' so every LDAP agent shares one permission identity and every LDAP contact another.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        ' A new late-bound business object per call; errors creating it fall to the handler when
        ' it is active.
        Dim x29 = CreateObject("EasyAccess.biz")
        ' Besides the three checked values, the caller's login type, login ID and session ID are
        ' passed along.
        Dim ReturnStr As Boolean = x29.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Assigning the function name sets the return value; if an error skips this line the
        ' result is False.
        CheckPermissions = ReturnStr
        x29 = Nothing

' Reached either after a normal run or by an error when the handler is active.
NextStep:

    End Function

    ''' <summary>
    ''' Loads configuration into session from three tables: the EAConfiguration row with
    ''' ConfigurationID 1, the ReportSettings row with ReportSettingsID 1, and the first
    ''' LDAPSettings row by LDAPTarget. Any runtime error jumps to NextStep, leaving the keys set so
    ''' far and skipping the rest. Several columns are stored under session keys that differ from
    ''' their column names.
    ''' </summary>
    Sub GetSettings()

        ' The handler is unconditional; Tracing is itself stored further down in this method, so
        ' it cannot decide the handling here.
        On Error GoTo NextStep
        ' The new recordset is replaced by the one EAGet returns.
        Dim rst As New ADODB.Recordset
        Dim x33 = CreateObject("EasyAccess.biz")
        ' The first row of the result is read directly; if it has no row, field access raises and
        ' the handler ends the method.
        rst = x33.EAGet("EAConfiguration", "*", "ConfigurationID = 1", 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        With rst
            ' Each optional setting is added only when its column is not null; a null leaves
            ' whatever value the key already had, or leaves it absent.
            If Not IsDBNull(.Fields("ForceCategorizations").Value) Then Session.Add("ForceCategorization", .Fields("ForceCategorizations").Value)
            If Not IsDBNull(.Fields("GroupAssignments").Value) Then Session.Add("GroupAssignments", .Fields("GroupAssignments").Value)
            If Not IsDBNull(.Fields("Auditing").Value) Then Session.Add("Auditing", .Fields("Auditing").Value)
            If Not IsDBNull(.Fields("ServerTime").Value) Then Session.Add("ServerTime", .Fields("ServerTime").Value)
            If Not IsDBNull(.Fields("AgentAssignments").Value) Then Session.Add("AgentAssignments", .Fields("AgentAssignments").Value)
            If Not IsDBNull(.Fields("AttachmentUNC").Value) Then Session.Add("AttachmentUNC", .Fields("AttachmentUNC").Value)
            ' The MaxRecords column is stored as MaxRows.
            If Not IsDBNull(.Fields("MaxRecords").Value) Then Session.Add("MaxRows", .Fields("MaxRecords").Value)
            ' The reserved columns feed the help keys: ReservedField2 becomes HelpDocumentationURL
            ' and ReservedField3 becomes HelpDocumentationUNC.
            If Not IsDBNull(.Fields("ReservedField2").Value) Then Session.Add("HelpDocumentationURL", .Fields("ReservedField2").Value)
            If Not IsDBNull(.Fields("ReservedField3").Value) Then Session.Add("HelpDocumentationUNC", .Fields("ReservedField3").Value)
            ' Session.Timeout is in minutes; a stored 45 gives a 45-minute session, and a null
            ' column falls back to 30.
            If Not IsDBNull(.Fields("SessionTimeout").Value) Then
                Session.Timeout = .Fields("SessionTimeout").Value
            Else
                Session.Timeout = 30
            End If
            ' The PurgeCriteria column supplies AttachmentURL unless it is null, empty, or exactly
            ' Status='Closed'; a value such as \\srv\att is stored as is.
            If Not IsDBNull(.Fields("PurgeCriteria").Value) AndAlso .Fields("PurgeCriteria").Value <> "" AndAlso .Fields("PurgeCriteria").Value <> "Status='Closed'" Then
                Session.Add("AttachmentURL", .Fields("PurgeCriteria").Value)
            Else
                ' In the three excluded cases the key receives a fixed marker text instead of a
                ' usable address.
                Session.Add("AttachmentURL", "_ERROR_No_Attachment_URL_Defined_")
            End If
            ' Version is always set to "MSSQL"; the Version column below only drives
            ' UpgradeNeeded.
            Session.Add("Version", "MSSQL")
            If Not IsDBNull(.Fields("Version").Value) Then
                ' InStr returns the 1-based position of the substring or 0; a version of 1.0.2
                ' gives a position above 0 and UpgradeNeeded True, while 2.1 gives 0 and False. A
                ' null Version column leaves UpgradeNeeded untouched.
                If InStr(.Fields("Version").Value, "1.0") > 0 Then
                    Session.Remove("UpgradeNeeded")
                    Session.Add("UpgradeNeeded", True)
                Else
                    Session.Remove("UpgradeNeeded")
                    Session.Add("UpgradeNeeded", False)
                End If
            End If
            ' The PurgeTime column supplies Tracing; with null it is "False", which turns on the
            ' silent error handlers of the methods that test it.
            If Not IsDBNull(.Fields("PurgeTime").Value) Then
                Session.Add("Tracing", .Fields("PurgeTime").Value)
            Else
                Session.Add("Tracing", "False")
            End If
            ' The Purging column supplies LDAPAuthenticationServer; null stores an empty string.
            If Not IsDBNull(.Fields("Purging").Value) Then
                Session.Add("LDAPAuthenticationServer", .Fields("Purging").Value)
            Else
                Session.Add("LDAPAuthenticationServer", "")
            End If
            ' A PurgeCallsAfter of 1 sets ContactViaLDAP to Enabled and any other non-null value
            ' to Disabled; null leaves the key unset.
            If Not IsDBNull(.Fields("PurgeCallsAfter").Value) Then
                If .Fields("PurgeCallsAfter").Value = 1 Then
                    Session.Add("ContactViaLDAP", "Enabled")
                Else
                    Session.Add("ContactViaLDAP", "Disabled")
                End If
            End If
            ' The configuration recordset is closed before rst is reused for the next query.
            .Close()
        End With

        x33 = Nothing

        ' Report settings: when the query returns no row, no report keys are added.
        x33 = CreateObject("EasyAccess.biz")
        rst = x33.EAGet("ReportSettings", "*", "ReportSettingsID = 1", 1, "ReportSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        With rst
            If .EOF Then
                .Close()
                x33 = Nothing
            Else
                .MoveFirst()
                ' Report values are added without null checks, so a null column is stored as
                ' DBNull.
                Session.Add("ReportServerName", .Fields("ReportServerName").Value)
                Session.Add("ReportDBLoginID", .Fields("ReportDBLoginID").Value)
                Session.Add("ReportDBLoginIDPassword", .Fields("ReportDBLoginIDPassword").Value)
                Session.Add("ReportDatabase", .Fields("ReportDatabase").Value)
                Session.Add("ReportsURL", .Fields("ReportPath").Value)
                .Close()
                x33 = Nothing
            End If
        End With

        ' With the always-true criteria 1=1 every LDAPSettings row matches; ordering by LDAPTarget
        ' ascending and reading only the first row picks the lowest target.
        x33 = CreateObject("EasyAccess.biz")
        rst = x33.EAGet("LDAPSettings", "*", "1=1", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        With rst
            If .EOF Then
                .Close()
                x33 = Nothing
            Else
                .MoveFirst()
                ' Values are trimmed before storing, so trailing padding from fixed-width columns
                ' does not reach session.
                Session.Add("LDAPServer", Trim(.Fields("LDAPServer").Value))
                Session.Add("LDAPUser", Trim(.Fields("LDAPUser").Value))
                Session.Add("LDAPPassword", Trim(.Fields("LDAPPassword").Value))
                ' LDAPDescription and LDAPTarget both receive the LDAPTarget column.
                Session.Add("LDAPDescription", Trim(.Fields("LDAPTarget").Value))
                Session.Add("LDAPTarget", Trim(.Fields("LDAPTarget").Value))
                .Close()
                x33 = Nothing
            End If
        End With

' End point for normal completion and for any error raised in this method.
NextStep:
    End Sub

    ''' <summary>
    ''' Stores the most recent SessionTime of this agent under LastLoginTime, or the current server
    ''' time for LDAP logins and for agents with no row. The value is delivered through session; the
    ''' function's own return value is not assigned.
    ''' </summary>
    Function GetLastLoginTime() As Object

        ' The handler is installed only when Tracing is exactly "False"; then an error ends the
        ' method with whatever LastLoginTime was already set.
        If Session("Tracing") = "False" Then On Error GoTo NextStep
        Dim rst As New ADODB.Recordset
        ' Both LDAP login types skip the lookup and take the Else branch.
        If Session("LoginType") <> "LDAP-Contact" And _
            Session("LoginType") <> "LDAP-Agent" Then
            Dim x35 = CreateObject("EasyAccess.biz")
            ' Results are ordered by SessionTime descending, so the first row is the latest; the
            ' login is quoted with single quotes doubled.
            rst = x35.EAGet("Agents", "SessionTime", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "SessionTime Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            With rst
                If Not .EOF Then
                    .MoveFirst()
                    ' If the latest row's SessionTime is null, no value is added and any earlier
                    ' LastLoginTime stays.
                    If Not IsDBNull(.Fields("SessionTime").Value) Then
                        Session.Add("LastLoginTime", .Fields("SessionTime").Value)
                    End If
                Else
                    ' An agent with no matching row gets the current server time.
                    Session.Add("LastLoginTime", Now())
                End If
                .Close()
            End With
            x35 = Nothing
        Else
            ' LDAP logins always receive the current server time.
            Session.Add("LastLoginTime", Now())
        End If

NextStep:
    End Function

    ''' <summary>
    ''' Chooses the UI language and stores it under Language: an Agent login takes its stored
    ''' Language value, a blank or missing result becomes English, and LDAP and Contact logins are
    ''' set from the browser LCID instead. Like GetLastLoginTime, it reports through session and
    ''' never assigns its return value.
    ''' </summary>
    Function GetLanguage(ByVal LoginType As String) As Object

        ' The handler is installed only when Tracing holds exactly "False".
        If Session("Tracing") = "False" Then On Error GoTo NextStep
        Dim rst As New ADODB.Recordset
        ' Only the login type "Agent" reads the Agents table; other types go straight to the
        ' checks below.
        If LoginType = "Agent" Then
            Dim x34 = CreateObject("EasyAccess.biz")
            rst = x34.EAGet("Agents", "Language", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Language Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            With rst
                If Not .EOF Then
                    .MoveFirst()
                    ' A null Language column adds nothing, so the blank check below decides the
                    ' value.
                    If Not IsDBNull(.Fields("Language").Value) Then
                        Session.Add("Language", .Fields("Language").Value)
                    End If
                End If
                .Close()
            End With
            x34 = Nothing
        End If

        ' Trim of a missing key gives an empty string, so both an absent and a blank Language
        ' become English.
        If Trim(Session("Language")) = "" Then
            Session.Remove("Language")
            Session.Add("Language", "English")
        End If

        ' For these three login types the language is overridden from LCID, discarding any value
        ' set above.
        If LoginType = "LDAP-Contact" Or _
           LoginType = "LDAP-Agent" Or _
           LoginType = "Contact" Then

            ' Only these five LCID values select French; any other value, or a missing LCID, falls
            ' to English.
            If Session("LCID") = 1036 Or _
                Session("LCID") = 2060 Or _
                Session("LCID") = 3084 Or _
                Session("LCID") = 4108 Or _
                Session("LCID") = 5132 Then
                Session.Remove("Language")
                Session.Add("Language", "Français")
            Else
                Session.Remove("Language")
                Session.Add("Language", "English")
            End If
        End If

' Reached after normal completion or, when the handler is active, on an error, leaving Language as
' last set.
NextStep:
    End Function
End Class
