Imports Biz.BaseCode
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared 'functions for assigning Crystal Report Parameters
Imports System.Web.Mail
Imports System.Math
Imports System.Web
Imports System.Configuration.ConfigurationSettings

Partial Public Class Asset
    Inherits System.Web.UI.Page

#Region " Restore Dirty Data "

    'If Dirty data (from a previous Error) exists, load it back into the HTML fields
    Private Sub RestoreDirtyData()
        ' BusinessUnitFilter is shared by every cascading list below and only grows: each level
        ' that reloads appends its parent's name, so later queries carry all earlier conditions.
        ' It starts as Nothing, which Len treats as zero length.
        Dim BusinessUnitFilter As String

        ' Only the exact string "False" installs the handler; any other value, including unset,
        ' lets errors reach the caller. With the handler, the first error jumps to Skip and every
        ' field after that point keeps its current contents.
        If Session("Tracing") = "False" Then On Error GoTo Skip

        Dim IX_Restore As Integer
        Dim ocn_Restore, ocn_GlobalRestore As Object

        'Make a DB object to use in here
        Dim DBRestore As New ADODB.Recordset


        'Assign the non-List-box data
        If Not IsNothing(Session("AssetAssetID")) Then AssetID.Text = Session("AssetAssetID")
        If Not IsNothing(Session("AssetComment")) Then Comment.Text = Session("AssetComment")
        If Not IsNothing(Session("AssetAssetName")) Then AssetName.Text = Session("AssetAssetName")
        If Not IsNothing(Session("AssetLocation")) Then Location.Text = Session("AssetLocation")

        'Assign the BackupAssetID field
        If Not IsNothing(Session("AssetBackupAssetID_Text")) And Not IsNothing(Session("AssetBackupAssetID_Text")) Then
            ' Items(0) must already exist. On an empty list this raises an error, and the handler
            ' then ends the restore. Only the text is checked for Nothing before both text and
            ' value are assigned.
            BackupAssetID.Items(0).Text = Session("AssetBackupAssetID_Text")
            BackupAssetID.Items(0).Value = Session("AssetBackupAssetID_Value")
        End If

        'Assign the Status field
        '--------------------------------
        If Not IsNothing(Session("AssetStatusText")) And Not IsNothing(Session("AssetStatusValue")) Then
            ' Only the text of the first entry is overwritten. Its Value keeps whatever the first
            ' item held, so the saved StatusValue is checked here but never assigned.
            If Status.Items.Count = 0 Then Status.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("AssetStatusText")
        End If

        'Assign the StatusReason field
        If Not IsNothing(Session("AssetStatusReasonText")) And Not IsNothing(Session("AssetStatusReasonValue")) Then
            If StatusReason.Items.Count = 0 Then StatusReason.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session("AssetStatusReasonText")
        End If

        'Assign the AssetClass field
        '--------------------------------
        If Not IsNothing(Session("AssetClassText")) And Not IsNothing(Session("AssetClassValue")) Then
            If AssetClass.Items.Count = 0 Then AssetClass.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            AssetClass.SelectedIndex = 0
            AssetClass.SelectedItem.Text = Session("AssetClassText")

            'Get the AssetTypes for the selected Class
            If Not IsNothing(AssetClass.SelectedItem) Then
                If Trim(AssetClass.SelectedItem.Text) <> "" Then
                    ocn_Restore = CreateObject("EasyAccess.biz")
                    With ocn_Restore
                        DBRestore = .EAGet("Type", "Type", "EAModule = 'Asset' AND Class = '" & Replace(AssetClass.SelectedItem.Value, "'", "''") & "'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End With

                    'Get a fields object to reduce the typing needed
                    With DBRestore
                        ' Index 0 holds the blank " " entry added below, so loaded types start at
                        ' 1. The counter moves only when an item is added, which keeps it equal to
                        ' the new item's index.
                        IX_Restore = 1
                        AssetType.Items.Clear()
                        AssetType.Items.Add(" ")
                        ' MoveFirst runs only on a non-empty recordset. An empty one leaves just
                        ' the blank entry in AssetType.
                        If Not .EOF Then
                            .MoveFirst()
                            While Not .EOF
                                If Not IsDBNull(.Fields("Type").Value) Then
                                    AssetType.Items.Add(.Fields("Type").Value)
                                    AssetType.Items(IX_Restore).Text = .Fields("Type").Value
                                    IX_Restore = IX_Restore + 1
                                End If

                                .MoveNext()
                            End While
                        End If

                        ' Closing here frees the recordset before the reference is reused. An
                        ' error before this line goes to Skip with the recordset still open.
                        .Close()
                    End With

                    ' Releases the component reference; the later lists create their own
                    ' instances.
                    ocn_Restore = Nothing
                End If
            End If
        End If

        'Assign the AssetType field
        '--------------------------------
        If Not IsNothing(Session("AssetTypeText")) And Not IsNothing(Session("AssetTypeValue")) Then
            ' This must run after the AssetType reload above; running it earlier would let the
            ' Items.Clear there discard the restored text. After a reload, index 0 is the " "
            ' entry, and that is the text replaced here.
            If AssetType.Items.Count = 0 Then AssetType.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            AssetType.SelectedIndex = 0
            AssetType.SelectedItem.Text = Session("AssetTypeText")
        End If

        'Assign the Impact field
        '--------------------------------
        If Not IsNothing(Session("AssetImpactText")) And Not IsNothing(Session("AssetImpactValue")) Then
            If Impact.Items.Count = 0 Then Impact.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session("AssetImpactText")
        End If

        'Assign the Priority field
        '--------------------------------
        If Not IsNothing(Session("AssetPriorityText")) And Not IsNothing(Session("AssetPriorityValue")) Then
            If Priority.Items.Count = 0 Then Priority.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("AssetPriorityText")
        End If

        'Assign the non-List-box data
        If Not IsNothing(Session("AssetTagNumber")) Then TagNumber.Text = Session("AssetTagNumber")
        If Not IsNothing(Session("AssetPartNumber")) Then PartNumber.Text = Session("AssetPartNumber")
        If Not IsNothing(Session("AssetModelNumber")) Then ModelNumber.Text = Session("AssetModelNumber")

        'Assign the SupplierName field
        '-------------------------------------------------------------
        If Not IsNothing(Session("AssetSupplier")) Then
            If SupplierName.Items.Count = 0 Then SupplierName.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            SupplierName.SelectedIndex = 0
            SupplierName.SelectedItem.Text = Session("AssetSupplier")
        End If

        'Assign more non-List-box data
        If Not IsNothing(Session("AssetSerialNumber")) Then SerialNumber.Text = Session("AssetSerialNumber")
        If Not IsNothing(Session("AssetVersion")) Then Version.Text = Session("AssetVersion")

        If Not IsNothing(Session("AssetMfgName")) Then
            If MfgName.Items.Count = 0 Then MfgName.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            MfgName.SelectedIndex = 0
            MfgName.SelectedItem.Text = Session("AssetMfgName")
        End If

        'Assign the SupplierName field
        '--------------------------------
        If Not IsNothing(Session("AssetSupplierName")) Then
            ' This overwrites the SupplierName text set from AssetSupplier above, so
            ' AssetSupplierName wins when both exist. It has no blank-entry guard, so an empty
            ' list gives no SelectedItem and raises an error.
            SupplierName.SelectedItem.Text = Session("AssetSupplierName")
        End If

        'Assign the Supported field
        '--------------------------------
        If Not IsNothing(Session("AssetSupportedText")) And Not IsNothing(Session("AssetSupportedValue")) Then
            If Supported.Items.Count = 0 Then Supported.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            Supported.SelectedIndex = 0
            Supported.SelectedItem.Text = Session("AssetSupportedText")
        End If

        'Assign the OwnershipType field
        '--------------------------------
        If Not IsNothing(Session("AssetOwnershipTypeText")) And Not IsNothing(Session("AssetOwnershipTypeValue")) Then
            If OwnershipType.Items.Count = 0 Then OwnershipType.Items.Add("") 'add a blank entry at the top if there aren't entries or a top (blank)
            OwnershipType.SelectedIndex = 0
            OwnershipType.SelectedItem.Text = Session("AssetOwnershipTypeText")
        End If

        If Not IsNothing(Session("AssetReceivedDate")) Then ReceivedDate.Text = Session("AssetReceivedDate")
        If Not IsNothing(Session("AssetAvailabilityDate")) Then AvailabilityDate.Text = Session("AssetAvailabilityDate")
        If Not IsNothing(Session("AssetDeployedDate")) Then DeployedDate.Text = Session("AssetDeployedDate")
        If Not IsNothing(Session("AssetReturnDate")) Then ReturnDate.Text = Session("AssetReturnDate")
        If Not IsNothing(Session("AssetAuditDate")) Then AuditDate.Text = Session("AssetAuditDate")
        If Not IsNothing(Session("AssetDisposalDate")) Then DisposalDate.Text = Session("AssetDisposalDate")

        If Not IsNothing(Session("AssetSubmitter")) Then Submitter.Text = Session("AssetSubmitter")
        If Not IsNothing(Session("AssetSubmitDate")) Then SubmitDate.Text = Session("AssetSubmitDate")
        If Not IsNothing(Session("AssetLastModifiedBy")) Then LastModifiedBy.Text = Session("AssetLastModifiedBy")
        If Not IsNothing(Session("AssetLastModifiedDate")) Then LastModifiedDate.Text = Session("AssetLastModifiedDate")
        If Not IsNothing(Session("AssetDBID")) Then DBID.Text = Session("AssetDBID")

        'Assign the Product tiers
        '--------------------------------
        If Not IsNothing(Session("AssetTier1Text")) Then
            ' Unlike the lists above, no blank item is added first. Each tier list must already
            ' hold an item, or SelectedItem is Nothing and the assignment raises an error.
            Tier1.SelectedIndex = 0
            Tier1.SelectedItem.Text = Session("AssetTier1Text")
        End If

        If Not IsNothing(Session("AssetTier2Text")) Then
            Tier2.SelectedIndex = 0
            Tier2.SelectedItem.Text = Session("AssetTier2Text")
        End If

        If Not IsNothing(Session("AssetTier3Text")) Then
            Tier3.SelectedIndex = 0
            Tier3.SelectedItem.Text = Session("AssetTier3Text")
        End If

        If Not IsNothing(Session("AssetTier4Text")) Then
            Tier4.SelectedIndex = 0
            Tier4.SelectedItem.Text = Session("AssetTier4Text")
        End If


        'Assign the Company field
        '------------------------------------------------------
        Dim DBGlobalRestore As New ADODB.Recordset

        If Not IsNothing(Session("AssetCompany")) Then
            ' Comparing against SelectedItem.Text needs at least one item in Company; an empty
            ' list raises an error here.
            If Session("AssetCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                If Not IsNothing(Session("AssetCompany")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    Company.Items.Add(New ListItem(Session("AssetCompany"), Session("AssetCompany")))
                End If
                Company.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                ' A new component instance is created for each list and released after its
                ' recordset is read.
                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    DBGlobalRestore = .EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With

                With DBGlobalRestore
                    ' The saved company was added first and the blank second, so the blank is not
                    ' at the top even though the comment below says it is.
                    If Not .EOF Then
                        While Not .EOF
                            Company.Items.Add(New ListItem(.Fields("CompanyName").Value, .Fields("CompanyID").Value))
                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With
                ocn_GlobalRestore = Nothing
            End If
        End If


        'Assign the BusinessUnit field
        '------------------------------------------------------
        If Not IsNothing(Session("AssetBusinessUnit")) Then
            ' Unlike Company, this list is also rebuilt when the saved value is blank. Then the
            ' blank saved entry is placed first and the list reloads under the current filter.
            If Not Trim(Session("AssetBusinessUnit")) = Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("AssetBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()

                If Not IsNothing(Session("AssetBusinessUnit")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    BusinessUnit.Items.Add(New ListItem(Session("AssetBusinessUnit"), Session("AssetBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                'Make the BusinessUnitFilter
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        BusinessUnitFilter = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        BusinessUnitFilter = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If

                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    DBGlobalRestore = .EAGet("BusinessUnit", "BusinessUnitName", BusinessUnitFilter, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With

                With DBGlobalRestore
                    If Not .EOF Then
                        While Not .EOF
                            'BusinessUnit may be partially filled IN from the outer scope
                            If Not IsDBNull(.Fields("BusinessUnitName").Value) Then
                                ' Business units are keyed by name rather than ID, so the next
                                ' level filters on BusinessUnitName. Null names are skipped.
                                BusinessUnit.Items.Add(New ListItem(.Fields("BusinessUnitName").Value, .Fields("BusinessUnitName").Value))
                            End If

                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With

                ocn_GlobalRestore = Nothing
            End If
        End If


        'Assign the Site field
        '------------------------------------------------------
        If Not IsNothing(Session("AssetSite")) Then
            If Not Trim(Session("AssetSite")) = Trim(AssetSite.SelectedItem.Text) Or Trim(Session("AssetSite")) = "" Then
                AssetSite.Items.Clear()

                If Not IsNothing(Session("AssetSite")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    AssetSite.Items.Add(New ListItem(Session("AssetSite"), Session("AssetSite")))
                End If
                AssetSite.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                'Make the BusinessUnitFilter
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        ' Appends rather than replaces, so the Site query can read "CompanyName =
                        ' 'North' And BusinessUnitName = 'Ops'". If Business Unit was not rebuilt,
                        ' only what earlier levels added is used.
                        If Len(BusinessUnitFilter) = 0 Then
                            BusinessUnitFilter = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            BusinessUnitFilter = BusinessUnitFilter & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    DBGlobalRestore = .EAGet("Site", "SiteName", BusinessUnitFilter, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With

                With DBGlobalRestore
                    If Not .EOF Then
                        While Not .EOF
                            'AssetSite may be partially filled IN from the outer scope
                            If Not IsDBNull(.Fields("SiteName").Value) And Not IsDBNull(.Fields("SiteName").Value) Then
                                AssetSite.Items.Add(New ListItem(.Fields("SiteName").Value, .Fields("SiteName").Value))
                            End If

                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With

                ocn_GlobalRestore = Nothing
            End If
        End If


        'Assign the Organization field
        '------------------------------------------------------
        If Not IsNothing(Session("AssetOrganization")) Then
            If Not Trim(Session("AssetOrganization")) = Trim(Organization.SelectedItem.Text) Or Trim(Session("AssetOrganization")) = "" Then
                Organization.Items.Clear()

                If Not IsNothing(Session("AssetOrganization")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    Organization.Items.Add(New ListItem(Session("AssetOrganization"), Session("AssetOrganization")))
                End If
                ' This blank entry comes second, after the saved organization.
                Organization.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                'Make the OrganizationFilter
                If Not IsNothing(AssetSite.SelectedItem) Then
                    If Trim(AssetSite.SelectedItem.Text) <> "" Then
                        If Len(BusinessUnitFilter) = 0 Then
                            BusinessUnitFilter = " SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
                        Else
                            BusinessUnitFilter = BusinessUnitFilter & " And SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    DBGlobalRestore = .EAGet("Organization", "OrganizationName", BusinessUnitFilter, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With



                With DBGlobalRestore

                    If Not .EOF Then
                        While Not .EOF
                            If Not IsDBNull(.Fields("OrganizationName").Value) Then
                                Organization.Items.Add(New ListItem(.Fields("OrganizationName").Value, .Fields("OrganizationName").Value))
                            End If

                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With

                ocn_GlobalRestore = Nothing

            End If
        End If


        'Assign the Department (engineerinf) field
        '------------------------------------------------------
        If Not IsNothing(Session("AssetDepartment")) Then
            ' Rebuilt only when the saved department differs from what is shown or is blank. If it
            ' is not rebuilt, the Assigned To filter gains no department condition.
            If Not Trim(Session("AssetDepartment")) = Trim(Department.SelectedItem.Text) Or Trim(Session("AssetDepartment")) = "" Then
                Department.Items.Clear()

                If Not IsNothing(Session("AssetDepartment")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    Department.Items.Add(New ListItem(Session("AssetDepartment"), Session("AssetDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                'Make the OrganizationFilter
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(BusinessUnitFilter) = 0 Then
                            BusinessUnitFilter = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            BusinessUnitFilter = BusinessUnitFilter & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    DBGlobalRestore = .EAGet("Department", "DepartmentName", BusinessUnitFilter, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With

                With DBGlobalRestore

                    If Not .EOF Then
                        While Not .EOF
                            If Not IsDBNull(.Fields("DepartmentName").Value) Then
                                Department.Items.Add(New ListItem(.Fields("DepartmentName").Value, .Fields("DepartmentName").Value))
                            End If

                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With
                ocn_GlobalRestore = Nothing
            End If
        End If


        'Assign the AssignedTo (engineerinf) field
        '------------------------------------------------------
        If Not IsNothing(Session("AssetAssignedTo_Text")) Then  'notice it protects against Nothing AssignedTo_text and value could be Nothing
            ' Only the saved text is used. It becomes both text and value of the first entry, so a
            ' saved AssignedTo value that differs from its text is not restored.
            If Not Trim(Session("AssetAssignedTo_Text")) = Trim(AssignedTo.SelectedItem.Text) Or Trim(Session("AssetAssignedTo_Text")) = "" Then
                AssignedTo.Items.Clear()

                If Not IsNothing(Session("AssetAssignedTo_Text")) Then
                    'Add a first place holder so that the selected pulldown wont be just giving 
                    AssignedTo.Items.Add(New ListItem(Session("AssetAssignedTo_Text"), Session("AssetAssignedTo_Text")))
                End If
                AssignedTo.Items.Add(New ListItem("", ""))  'Add: put a top blank line

                'Make the DepartmentFilter
                If Not IsNothing(Department.SelectedItem) Then
                    If Trim(Department.SelectedItem.Text) <> "" Then
                        If Len(BusinessUnitFilter) = 0 Then
                            BusinessUnitFilter = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                        Else
                            BusinessUnitFilter = BusinessUnitFilter & " And DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ocn_GlobalRestore = CreateObject("EasyAccess.biz")
                With ocn_GlobalRestore
                    ' By this point the filter may hold company, business unit, site, organization
                    ' and department conditions joined by And. Each one is added only for a level
                    ' that was rebuilt with a non-blank selection.
                    DBGlobalRestore = .EAGet("Contact", "ContactID", BusinessUnitFilter, 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End With


                With DBGlobalRestore

                    If Not .EOF Then
                        While Not .EOF
                            If Not IsDBNull(.Fields("ContactID").Value) Then
                                ' Contacts are listed by ContactID for both text and value, so the
                                ' saved entry matches a loaded row only if the saved text was a
                                ' ContactID.
                                AssignedTo.Items.Add(New ListItem(.Fields("ContactID").Value, .Fields("ContactID").Value))
                            End If

                            .MoveNext()
                        End While
                    End If

                    .Close()
                End With
                ocn_GlobalRestore = Nothing
            End If
        End If

Skip:
    End Sub
#End Region

End Class
