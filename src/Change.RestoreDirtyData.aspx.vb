' Puts a Change form back into the state held in Session: each saved value is written into its
' text box or drop-down, and then the company, business unit, site, organization and department
' lists are refilled from a late-bound EasyAccess.biz COM object that returns ADODB recordsets.
' Simple fields are restored first, so the lookup cascade that follows reads the restored
' selections. Each lookup narrows its query with the selection in the list above it, carrying one
' growing where clause from block to block, so the blocks must keep this order. When Session
' tracing is "False", any runtime error ends the method early.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Change
    Inherits System.Web.UI.Page


#Region " Re-Store Dirty Data "
    Public Sub RestoreDirtyData()
        ' strWhereCriteria is shared by the business unit, site, organization and department
        ' blocks, each appending its filter to what the earlier block built; strCompanyText keeps
        ' the company text as it was before the restore so the rebuild check further down can
        ' compare against it.
        Dim strWhereCriteria As String, strCompanyText As String
        ' With tracing set to the string "False", any runtime error jumps to GetOutProcedure and
        ' the method returns quietly, leaving every control after the failing step as it was; with
        ' the flag missing or set to anything else, errors reach the caller.
        If Session("Tracing") = "False" Then On Error GoTo GetOutProcedure

        'Add Status
        If Not IsNothing(Session("ChangeStatus")) Then
            ' Drop-downs are restored the same way throughout: an empty list gets one blank item
            ' so that SelectedIndex 0 is valid, and that item's display text is then overwritten
            ' with the saved value.
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
            End If
            Status.SelectedIndex = 0
            ' The saved value is not looked up among the existing items; with items Draft and Open
            ' and a saved Open, item 0 now reads Open and the Draft text is gone. Only the Text
            ' changes, and an existing item keeps its Value.
            Status.SelectedItem.Text = Session("ChangeStatus")
        End If
        'Add StatusReason
        If Not IsNothing(Session("ChangeStatusReason")) Then
            If StatusReason.Items.Count < 1 Then
                StatusReason.Items.Add(" ")
            End If
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session("ChangeStatusReason")
        End If
        'Add ApprovalStatus
        If Not IsNothing(Session("ChangeApprovalStatus")) Then
            If ApprovalStatus.Items.Count < 1 Then
                ApprovalStatus.Items.Add(" ")
            End If
            ApprovalStatus.SelectedIndex = 0
            ApprovalStatus.SelectedItem.Text = Session("ChangeApprovalStatus")
        End If
        'Add ApprovalPhase
        If Not IsNothing(Session("ChangeApprovalPhase")) Then
            If ApprovalPhase.Items.Count < 1 Then
                ApprovalPhase.Items.Add(" ")
            End If
            ApprovalPhase.SelectedIndex = 0
            ApprovalPhase.SelectedItem.Text = Session("ChangeApprovalPhase")
        End If

        'Add ContactID
        If Not IsNothing(Session("ChangeContactID")) Then
            If ContactID.Items.Count < 1 Then
                ContactID.Items.Add(" ")
            End If
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("ChangeContactID")
        End If

        'Add FirstName
        If Not IsNothing(Session("ChangeFirstName")) Then
            ' Text fields take the Session value by direct assignment; a key absent from Session
            ' leaves whatever the control already shows.
            FirstName.Text = Session("ChangeFirstName")
        End If

        'Add Sequence
        If Not IsNothing(Session("ChangeSequence")) Then
            Sequence.Text = Session("ChangeSequence")
        End If

        'Add LastName
        If Not IsNothing(Session("ChangeLastName")) Then
            LastName.Text = Session("ChangeLastName")
        End If

        'Add Phone
        If Not IsNothing(Session("ChangePhone")) Then
            Phone.Text = Session("ChangePhone")
        End If

        'Add EMail
        If Not IsNothing(Session("ChangeEMail")) Then
            EMail.Text = Session("ChangeEMail")
        End If

        'Add AssetDropDownList
        If Not IsNothing(Session("ChangeAssetDropDownList")) Then
            If AssetDropDownList.Items.Count < 1 Then
                AssetDropDownList.Items.Add(" ")
            End If
            AssetDropDownList.SelectedIndex = 0
            AssetDropDownList.SelectedItem.Text = Session("ChangeAssetDropDownList")
        End If

        'Add Address
        If Not IsNothing(Session("ChangeAddress")) Then
            Address.Text = Session("ChangeAddress")
        End If

        'Add City
        If Not IsNothing(Session("ChangeCity")) Then
            City.Text = Session("ChangeCity")
        End If

        'Add State
        If Not IsNothing(Session("ChangeState")) Then
            If State.Items.Count < 1 Then
                State.Items.Add(" ")
            End If
            State.SelectedIndex = 0
            State.SelectedItem.Text = Session("ChangeState")
        End If

        'Add Zip
        If Not IsNothing(Session("ChangeZip")) Then
            Zip.Text = Session("ChangeZip")
        End If

        'Add Summary
        If Not IsNothing(Session("ChangeSummary")) Then
            Summary.Text = Session("ChangeSummary")
        End If

        'Add CompletionType
        If Not IsNothing(Session("ChangeCompletionType")) Then
            CompletionType.Text = Session("ChangeCompletionType")
        End If

        'Add Product
        If Not IsNothing(Session("ChangeProduct")) Then
            If Product.Items.Count < 1 Then
                Product.Items.Add(" ")
            End If
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("ChangeProduct")
        End If

        'Add Version
        If Not IsNothing(Session("ChangeVersion")) Then
            If Version.Items.Count < 1 Then
                Version.Items.Add(" ")
            End If
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("ChangeVersion")
        End If

        'Add Platform
        If Not IsNothing(Session("ChangePlatform")) Then
            If Platform.Items.Count < 1 Then
                Platform.Items.Add(" ")
            End If
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("ChangePlatform")
        End If

        'Add Database
        If Not IsNothing(Session("ChangeDatabase")) Then
            If Database.Items.Count < 1 Then
                Database.Items.Add(" ")
            End If
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("ChangeDatabase")
        End If

        'Add Priority
        If Not IsNothing(Session("ChangePriority")) Then
            If Priority.Items.Count < 1 Then
                Priority.Items.Add(" ")
            End If
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("ChangePriority")
        End If

        'Add Risk
        If Not IsNothing(Session("ChangeRisk")) Then
            If Risk.Items.Count < 1 Then
                Risk.Items.Add(" ")
            End If
            Risk.SelectedIndex = 0
            Risk.SelectedItem.Text = Session("ChangeRisk")
        End If

        'Add Type
        If Not IsNothing(Session("ChangeType")) Then
            If [Type].Items.Count < 1 Then
                [Type].Items.Add(" ")
            End If
            [Type].SelectedIndex = 0
            [Type].SelectedItem.Text = Session("ChangeType")
        End If

        'Add Urgency
        If Not IsNothing(Session("ChangeUrgency")) Then
            If Urgency.Items.Count < 1 Then
                Urgency.Items.Add(" ")
            End If
            Urgency.SelectedIndex = 0
            Urgency.SelectedItem.Text = Session("ChangeUrgency")
        End If

        'Add Impact
        If Not IsNothing(Session("ChangeImpact")) Then
            If Impact.Items.Count < 1 Then
                Impact.Items.Add(" ")
            End If
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session("ChangeImpact")
        End If

        'Add SLA
        If Not IsNothing(Session("ChangeSLA")) Then
            If SLA.Items.Count < 1 Then
                SLA.Items.Add(" ")
            End If
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("ChangeSLA")
        End If

        'Add CompanyDropDownList
        If Not IsNothing(Session("ChangeCompanyDropDownList")) Then
            If CompanyDropDownList.Items.Count < 1 Then
                CompanyDropDownList.Items.Add(" ")
            End If
            CompanyDropDownList.SelectedIndex = 0
            ' Captured before the overwrite on the next line, so it holds the first company's text
            ' as the list was built, which the rebuild check below compares against the saved
            ' name.
            strCompanyText = CompanyDropDownList.SelectedItem.Text
            CompanyDropDownList.SelectedItem.Text = Session("ChangeCompanyDropDownList")
        End If

        'Add AssignedToGroup
        If Not IsNothing(Session("ChangeAssignedToGroup")) Then
            If AssignedToGroup.Items.Count < 1 Then
                AssignedToGroup.Items.Add(" ")
                ' This list and AssignedTo get two blank items when empty; only the first takes
                ' the saved text and the second stays blank.
                AssignedToGroup.Items.Add(" ")
            End If
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("ChangeAssignedToGroup")
        End If

        'Add AssignedTo
        If Not IsNothing(Session("ChangeAssignedTo")) Then
            If AssignedTo.Items.Count < 1 Then
                AssignedTo.Items.Add(" ")
                AssignedTo.Items.Add(" ")
            End If
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("ChangeAssignedTo")
        End If

        'Add ChangeManager
        If Not IsNothing(Session("ChangeChangeManager")) Then
            If ChangeManager.Items.Count < 1 Then
                ChangeManager.Items.Add(" ")
            End If
            ChangeManager.SelectedIndex = 0
            ChangeManager.SelectedItem.Text = Session("ChangeChangeManager")
        End If

        'Add Implementor
        If Not IsNothing(Session("ChangeImplementor")) Then
            If Implementor.Items.Count < 1 Then
                Implementor.Items.Add(" ")
            End If
            Implementor.SelectedIndex = 0
            Implementor.SelectedItem.Text = Session("ChangeImplementor")
        End If

        'Add ImplementorGroup
        If Not IsNothing(Session("ChangeImplementorGroup")) Then
            If ImplementorGroup.Items.Count < 1 Then
                ImplementorGroup.Items.Add(" ")
            End If
            ImplementorGroup.SelectedIndex = 0
            ImplementorGroup.SelectedItem.Text = Session("ChangeImplementorGroup")
        End If

        'Add CompletionDateDate
        If Not IsNothing(Session("ChangeCompletionDateDate")) Then
            ' CompletionDate is written here from one key and again further down from
            ' ChangeCompletionDate; when both keys exist, the later write is what stays.
            CompletionDate.Text = Session("ChangeCompletionDateDate")
        End If

        'Add Duration
        If Not IsNothing(Session("ChangeDuration")) Then
            Duration.Text = Session("ChangeChangeDuration")
        End If

        'Add PlannedStartDate
        If Not IsNothing(Session("ChangePlannedStartDate")) Then
            PlannedStartDate.Text = Session("ChangePlannedStartDate")
        End If

        'Add PlannedEndDate
        If Not IsNothing(Session("ChangePlannedEndDate")) Then
            PlannedEndDate.Text = Session("ChangePlannedEndDate")
        End If

        'Add PlannedDuration
        If Not IsNothing(Session("ChangePlannedDuration")) Then
            PlannedDuration.Text = Session("ChangePlannedDuration")
        End If

        'Add ActualStartDate
        If Not IsNothing(Session("ChangeActualStartDate")) Then
            ActualStartDate.Text = Session("ChangeActualStartDate")
        End If

        'Add ActualEndDate
        If Not IsNothing(Session("ChangeActualEndDate")) Then
            ActualEndDate.Text = Session("ChangeActualEndDate")
        End If

        'Add CompletionDate
        If Not IsNothing(Session("ChangeCompletionDate")) Then
            CompletionDate.Text = Session("ChangeCompletionDate")
        End If

        'Add Duration
        If Not IsNothing(Session("ChangeDuration")) Then
            ' Runs after the earlier Duration block, so when ChangeDuration is present this value
            ' replaces whatever that block wrote.
            Duration.Text = Session("ChangeDuration")
        End If

        'Add ActualStartDate
        If Not IsNothing(Session("ChangeActualStartDate")) Then
            ActualStartDate.Text = Session("ChangeActualStartDate")
        End If

        'Add ActualDuration
        If Not IsNothing(Session("ChangeActualDuration")) Then
            ActualDuration.Text = Session("ChangeActualDuration")
        End If

        'Add CreateDate
        If Not IsNothing(Session("ChangeCreateDate")) Then
            CreateDate.Text = Session("ChangeCreateDate")
        End If

        'Add Submitter
        If Not IsNothing(Session("ChangeSubmitter")) Then
            Submitter.Text = Session("ChangeSubmitter")
        End If

        'Add LastModifiedDate
        If Not IsNothing(Session("ChangeLastModifiedDate")) Then
            LastModifiedDate.Text = Session("ChangeLastModifiedDate")
        End If

        'Add LastModifiedBy
        If Not IsNothing(Session("ChangeLastModifiedBy")) Then
            LastModifiedBy.Text = Session("ChangeLastModifiedBy")
        End If

        'Checking the Company DropDownList
        Dim EASObject As Object, EASRecordset2 As New ADODB.Recordset, EASRecordset As New ADODB.Recordset

        'CompanyDropDownList
        If Not IsNothing(Session("ChangeCompanyDropDownList")) Then
            ' The company list is rebuilt only when the saved name differs from the text that was
            ' selected before the restore above.
            If Session("ChangeCompanyDropDownList") <> strCompanyText Then 'Checking the Mark Action
                ' The saved company is added first so that, with nothing explicitly selected, the
                ' drop-down treats index 0 as the selection; the business unit query below reads
                ' that SelectedItem. This entry carries the name as both text and value, while the
                ' fetched entries carry CompanyID as their value.
                CompanyDropDownList.Items.Clear()
                If Not IsNothing(Session("ChangeCompanyDropDownList")) Then
                    CompanyDropDownList.Items.Add(New ListItem(Session("ChangeCompanyDropDownList"), Session("ChangeCompanyDropDownList")))
                End If
                ' The blank entry lets the user pick no company.
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                ' The object is created late-bound per lookup. The call passes the table, the
                ' column list, a where clause of 1=1 that matches every row, a limit argument of
                ' 99999, the sort column and the caller's login type, login ID and session ID.
                EASObject = CreateObject("EasyAccess.biz")
                EASRecordset = EASObject.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EASRecordset.EOF Then
                    Do While Not EASRecordset.EOF
                        ' Each row becomes an item showing CompanyName with CompanyID as its
                        ' value, in the order the recordset returns them.
                        CompanyDropDownList.Items.Add(New ListItem(EASRecordset.Fields("CompanyName").Value, EASRecordset.Fields("CompanyID").Value))
                        EASRecordset.MoveNext()
                    Loop
                End If
                ' The recordset is closed and the page's reference to the COM object dropped
                ' before the next lookup creates a fresh one.
                EASRecordset.Close()
                EASObject = Nothing
            End If
        End If


        'BusinessUnitName
        If Not IsNothing(Session("ChangeBusinessUnit")) Then
            ' The list is refilled when the saved unit differs from the current selection,
            ' ignoring surrounding spaces, or when the saved unit is blank. If the list has no
            ' items, SelectedItem is Nothing and reading its Text raises an error, which ends the
            ' method under the handler set above.
            If (Trim(Session("ChangeBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text)) Or (Trim(Session("ChangeBusinessUnit")) = "") Then
                ' Same layout as the company list: saved value first so it is the selection, then
                ' a blank entry, then the fetched names.
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("ChangeBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Session("ChangeBusinessUnit"), Session("ChangeBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                ' The filter comes from the company now selected, which after a rebuild is the
                ' saved company. A name such as O'Brien Ltd has its quote doubled, giving
                ' CompanyName = 'O''Brien Ltd'. A blank company matches units with CompanyID 0 or
                ' null. With no company item at all, the criterion stays Nothing.
                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                        strWhereCriteria = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else : strWhereCriteria = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If
                EASObject = CreateObject("EasyAccess.biz")
                EASRecordset = EASObject.EAGet("BusinessUnit", "BusinessUnitName", strWhereCriteria, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EASRecordset.EOF Then
                    Do While Not EASRecordset.EOF
                        ' Rows whose name is DBNull are skipped, since a ListItem cannot be built
                        ' from them.
                        If Not IsDBNull(EASRecordset.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(EASRecordset.Fields("BusinessUnitName").Value, EASRecordset.Fields("BusinessUnitName").Value))
                        End If
                        EASRecordset.MoveNext()
                    Loop
                End If
                EASRecordset.Close()
                EASObject = Nothing
            End If
        End If

        'Site
        If Not IsNothing(Session("ChangeSite")) Then
            ' Refill rule matches the business unit block: differing or blank saved site. An empty
            ' site list raises the same SelectedItem error.
            If (Trim(Session("ChangeSite")) <> Trim(SiteDropDown.SelectedItem.Text)) Or (Trim(Session("ChangeSite")) = "") Then
                SiteDropDown.Items.Clear()
                If Not IsNothing(Session("ChangeSite")) Then
                    SiteDropDown.Items.Add(New ListItem(Session("ChangeSite"), Session("ChangeSite")))
                End If
                SiteDropDown.Items.Add(New ListItem("", ""))
                ' The business unit filter is appended to the company filter left by the block
                ' above. Company Acme and unit Sales give CompanyName = 'Acme' And
                ' BusinessUnitName = 'Sales'. If the business unit block did not run, Len of the
                ' empty criterion is 0 and the unit filter stands alone.
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        If Len(strWhereCriteria) = 0 Then : strWhereCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else : strWhereCriteria = strWhereCriteria & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                EASObject = CreateObject("EasyAccess.biz")
                ' Site names are filtered by the accumulated criterion, so a change to the company
                ' or unit clauses above changes which sites appear here.
                EASRecordset = EASObject.EAGet("Site", "SiteName", strWhereCriteria, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EASRecordset.EOF Then
                    Do While Not EASRecordset.EOF
                        If Not IsDBNull(EASRecordset.Fields("SiteName").Value) _
                        And Not IsDBNull(EASRecordset.Fields("SiteName").Value) Then
                            SiteDropDown.Items.Add(New ListItem(EASRecordset.Fields("SiteName").Value, EASRecordset.Fields("SiteName").Value))
                        End If
                        EASRecordset.MoveNext()
                    Loop
                End If
                EASRecordset.Close()
                EASObject = Nothing
            End If
        End If

        'Organization
        If Not IsNothing(Session("ChangeOrganization")) Then
            ' Refilled on the same rule as the lists above, comparing the saved organization with
            ' the current selection.
            If (Trim(Session("ChangeOrganization")) <> Trim(Organization.SelectedItem.Text)) Or (Trim(Session("ChangeOrganization")) = "") Then
                Organization.Items.Clear()
                If Not IsNothing(Session("ChangeOrganization")) Then
                    Organization.Items.Add(New ListItem(Session("ChangeOrganization"), Session("ChangeOrganization")))
                End If
                Organization.Items.Add(New ListItem("", ""))

                ' SiteName is appended to whatever criterion the earlier blocks built, so this
                ' query can carry company, business unit and site filters together, but only those
                ' whose blocks actually ran.
                If Not IsNothing(SiteDropDown.SelectedItem) Then
                    If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                        If Len(strWhereCriteria) = 0 Then : strWhereCriteria = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        Else : strWhereCriteria = strWhereCriteria & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                EASObject = CreateObject("EasyAccess.biz")
                EASRecordset = EASObject.EAGet("Organization", "OrganizationName", strWhereCriteria, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EASRecordset.EOF Then
                    Do While Not EASRecordset.EOF
                        If Not IsDBNull(EASRecordset.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(EASRecordset.Fields("OrganizationName").Value, EASRecordset.Fields("OrganizationName").Value))
                        End If
                        EASRecordset.MoveNext()
                    Loop
                End If
                EASRecordset.Close()
                EASObject = Nothing
            End If
        End If


        'Department
        If Not IsNothing(Session("ChangeDepartment")) Then
            ' The last list of the cascade, refilled on the same differing-or-blank rule.
            If (Trim(Session("ChangeDepartment")) <> Trim(Department.SelectedItem.Text)) Or (Trim(Session("ChangeDepartment")) = "") Then
                Department.Items.Clear()
                If Not IsNothing(Session("ChangeDepartment")) Then
                    Department.Items.Add(New ListItem(Session("ChangeDepartment"), Session("ChangeDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))
                ' OrganizationName joins the accumulated filter. Company Acme, unit Sales, site HQ
                ' and organization Ops give CompanyName = 'Acme' And BusinessUnitName = 'Sales'
                ' And SiteName = 'HQ' And OrganizationName = 'Ops' for the department query.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(strWhereCriteria) = 0 Then : strWhereCriteria = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else : strWhereCriteria = strWhereCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                EASObject = CreateObject("EasyAccess.biz")
                EASRecordset = EASObject.EAGet("Department", "DepartmentName", strWhereCriteria, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not EASRecordset.EOF Then
                    Do While Not EASRecordset.EOF
                        If Not IsDBNull(EASRecordset.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(EASRecordset.Fields("DepartmentName").Value, EASRecordset.Fields("DepartmentName").Value))
                        End If
                        EASRecordset.MoveNext()
                    Loop
                End If
                EASRecordset.Close()
                EASObject = Nothing
            End If
        End If

' Target of the error handler set at the top; reaching it by the normal path simply ends the
' method.
GetOutProcedure:
    End Sub
#End Region

End Class
