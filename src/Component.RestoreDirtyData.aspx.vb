' Restores a component entry form from values kept in session state, so that fields typed before a
' back-button or dirty-data round trip appear again. Text boxes are refilled directly, and each
' dropdown gets a saved text and value pair written into its item at index 0. Five linked lists
' are then rebuilt in a fixed order: company, business unit, site, organization and department.
' Each list is queried through a late-bound business object, using a filter taken from the
' selection of the list rebuilt just before it. Every query opens an ADODB recordset that is
' closed once its rows are copied, and one shared exit label closes any recordset still left open.
Imports System.Web.UI.WebControls

Partial Public Class c
    Inherits System.Web.UI.Page

    'Function to restore the component added information when used the back button/dirty data
    Private Sub RestoreDirtyData()
        ' The handler is armed only when the session's Tracing value equals the string "False".
        ' With any other value, or with no value, a failure raises out of this method to its
        ' caller instead of jumping to the exit label.
        If Session("Tracing") = "False" Then On Error GoTo TryCatch

        'Restore any other fields
        If Not IsNothing(Session("Component_ComponentID")) Then
            ComponentID.Text = CStr(Session("Component_ComponentID"))
        End If
        If Not IsNothing(Session("Component_Comment")) Then
            Comment.Text = CStr(Session("Component_Comment"))
        End If
        If Not IsNothing(Session("Component_SerialNumber")) Then
            SerialNumber.Text = CStr(Session("Component_SerialNumber"))
        End If
        If Not IsNothing(Session("Component_Model")) Then
            Model.Text = CStr(Session("Component_Model"))
        End If
        If Not IsNothing(Session("Component_MfgID")) Then
            TagNumber.Text = CStr(Session("Component_TagNumber"))
        End If
        If Not IsNothing(Session("Component_ReceivedDate")) Then
            ReceivedDate.Text = CStr(Session("Component_ReceivedDate"))
        End If
        If Not IsNothing(Session("Component_AvailabilityDate")) Then
            AvailabilityDate.Text = CStr(Session("Component_AvailabilityDate"))
        End If
        If Not IsNothing(Session("Component_DeployedDate")) Then
            DeployedDate.Text = CStr(Session("Component_DeployedDate"))
        End If
        If Not IsNothing(Session("Component_ReturnDate")) Then
            ReturnDate.Text = CStr(Session("Component_ReturnDate"))
        End If
        If Not IsNothing(Session("Component_DisposalDate")) Then
            DisposalDate.Text = CStr(Session("Component_DisposalDate"))
        End If
        If Not IsNothing(Session("Component_AuditDate")) Then
            AuditDate.Text = CStr(Session("Component_AuditDate"))
        End If
        If Not IsNothing(Session("Component_ComponentName")) Then
            ComponentName.Text = CStr(Session("Component_ComponentName"))
        End If
        If Not IsNothing(Session("Component_Location")) Then
            Location.Text = CStr(Session("Component_Location"))
        End If
        If Not IsNothing(Session("Component_PartNumber")) Then
            PartNumber.Text = CStr(Session("Component_PartNumber"))
        End If
        If Not IsNothing(Session("Component_Version")) Then
            Version.Text = CStr(Session("Component_Version"))
        End If
        If Not IsNothing(Session("Component_MfgName")) Then
            ' Only the display text changes here, not the value. When the selected item is the
            ' first one, both lines rewrite the same item. Otherwise both the first item and the
            ' current selection take the saved name.
            MfgName.SelectedItem.Text = CStr(Session("Component_MfgName"))
            MfgName.Items(0).Text = CStr(Session("Component_MfgName"))
        End If
        If Not IsNothing(Session("Component_Supplier")) Then
            SupplierName.SelectedItem.Text = CStr(Session("Component_Supplier"))
            SupplierName.Items(0).Text = CStr(Session("Component_Supplier"))
        End If
        ' A dropdown is restored only when both its text key and its value key are present; with
        ' just one of them, the first item stays as it was. Writing into index 0 needs the list to
        ' already hold at least one item.
        If Not IsNothing(Session("Component_Tier1_Text")) And Not IsNothing(Session("Component_Tier1_Value")) Then
            Tier1.Items(0).Text = CStr(Session("Component_Tier1_Text"))
            Tier1.Items(0).Value = CStr(Session("Component_Tier1_Value"))
        End If
        If Not IsNothing(Session("Component_Tier2_Text")) And Not IsNothing(Session("Component_Tier2_Value")) Then
            Tier2.Items(0).Text = CStr(Session("Component_Tier2_Text"))
            Tier2.Items(0).Value = CStr(Session("Component_Tier2_Value"))
        End If
        If Not IsNothing(Session("Component_Tier3_Text")) And Not IsNothing(Session("Component_Tier3_Value")) Then
            Tier3.Items(0).Text = CStr(Session("Component_Tier3_Text"))
            Tier3.Items(0).Value = CStr(Session("Component_Tier3_Value"))
        End If
        If Not IsNothing(Session("Component_Tier4_Text")) And Not IsNothing(Session("Component_Tier4_Value")) Then
            Tier4.Items(0).Text = CStr(Session("Component_Tier4_Text"))
            Tier4.Items(0).Value = CStr(Session("Component_Tier4_Value"))
        End If
        If Not IsNothing(Session("Component_Company_Text")) And Not IsNothing(Session("Component_Company_Value")) Then
            Me.Company.Items(0).Text = CStr(Session("Component_Company_Text"))
            Me.Company.Items(0).Value = CStr(Session("Component_Company_Value"))
        End If
        If Not IsNothing(Session("Component_BusinessUnit_Text")) And Not IsNothing(Session("Component_BusinessUnit_Value")) Then
            Me.BusinessUnit.Items(0).Text = CStr(Session("Component_BusinessUnit_Text"))
            Me.BusinessUnit.Items(0).Value = CStr(Session("Component_BusinessUnit_Value"))
        End If
        If Not IsNothing(Session("Component_ComponentSite_Text")) And Not IsNothing(Session("Component_ComponentSite_Value")) Then
            ComponentSite.Items(0).Text = CStr(Session("Component_ComponentSite_Text"))
            ComponentSite.Items(0).Value = CStr(Session("Component_ComponentSite_Value"))
        End If
        If Not IsNothing(Session("Component_Organization_Text")) And Not IsNothing(Session("Component_Organization_Value")) Then
            Organization.Items(0).Text = CStr(Session("Component_Organization_Text"))
            Organization.Items(0).Value = CStr(Session("Component_Organization_Value"))
        End If
        If Not IsNothing(Session("Component_Department_Text")) And Not IsNothing(Session("Component_Department_Value")) Then
            Me.Department.Items(0).Text = CStr(Session("Component_Department_Text"))
            Me.Department.Items(0).Value = CStr(Session("Component_Department_Value"))
        End If
        If Not IsNothing(Session("Component_AssignedTo_Text")) And Not IsNothing(Session("Component_AssignedTo_Value")) Then
            AssignedTo.Items(0).Text = CStr(Session("Component_AssignedTo_Text"))
            AssignedTo.Items(0).Value = CStr(Session("Component_AssignedTo_Value"))
        End If
        If Not IsNothing(Session("Component_AssetID_Text")) And Not IsNothing(Session("Component_AssetID_Value")) Then
            AssetID.Items(0).Text = CStr(Session("Component_AssetID_Text"))
            AssetID.Items(0).Value = CStr(Session("Component_AssetID_Value"))
        End If
        If Not IsNothing(Session("Component_Priority_Text")) And Not IsNothing(Session("Component_Priority_Value")) Then
            Priority.Items(0).Text = CStr(Session("Component_Priority_Text"))
            Priority.Items(0).Value = CStr(Session("Component_Priority_Value"))
        End If
        If Not IsNothing(Session("Component_Impact_Text")) And Not IsNothing(Session("Component_Impact_Value")) Then
            Impact.Items(0).Text = CStr(Session("Component_Impact_Text"))
            Impact.Items(0).Value = CStr(Session("Component_Impact_Value"))
        End If
        If Not IsNothing(Session("Component_Status_Text")) And Not IsNothing(Session("Component_Status_Value")) Then
            Status.Items(0).Text = CStr(Session("Component_Status_Text"))
            Status.Items(0).Value = CStr(Session("Component_Status_Value"))
        End If
        If Not IsNothing(Session("Component_StatusReason_Text")) And Not IsNothing(Session("Component_StatusReason_Value")) Then
            StatusReason.Items(0).Text = CStr(Session("Component_StatusReason_Text"))
            StatusReason.Items(0).Value = CStr(Session("Component_StatusReason_Value"))
        End If
        If Not IsNothing(Session("Component_Supported_Text")) And Not IsNothing(Session("Component_Supported_Value")) Then
            Supported.Items(0).Text = CStr(Session("Component_Supported_Text"))
            Supported.Items(0).Value = CStr(Session("Component_Supported_Value"))
        End If
        If Not IsNothing(Session("Component_OwnershipType_Text")) And Not IsNothing(Session("Component_OwnershipType_Value")) Then
            OwnershipType.Items(0).Text = CStr(Session("Component_OwnershipType_Text"))
            OwnershipType.Items(0).Value = CStr(Session("Component_OwnershipType_Value"))
        End If
        ' This runs after the earlier TagNumber assignment, so when a saved tag number exists it
        ' is the value left in the box.
        If Not IsNothing(Session("Component_TagNumber")) Then
            TagNumber.Text = CStr(Session("Component_TagNumber"))
        End If
        If Not IsNothing(Session("Component_ComponentClass_Text")) And Not IsNothing(Session("Component_ComponentClass_Value")) Then
            ComponentClass.Items(0).Text = CStr(Session("Component_ComponentClass_Text"))
            ComponentClass.Items(0).Value = CStr(Session("Component_ComponentClass_Value"))
        End If
        If Not IsNothing(Session("Component_Type_Text")) And Not IsNothing(Session("Component_Type_Value")) Then
            ' The brackets are needed because Type is a Visual Basic keyword and the control
            ' shares that name.
            [Type].Items(0).Text = CStr(Session("Component_Type_Text"))
            [Type].Items(0).Value = CStr(Session("Component_Type_Value"))
        End If
        If Not IsNothing(Session("Component_Submitter")) Then
            Submitter.Text = CStr(Session("Component_Submitter"))
        End If
        If Not IsNothing(Session("Component_SubmitDate")) Then
            SubmitDate.Text = CStr(Session("Component_SubmitDate"))
        End If
        If Not IsNothing(Session("Component_LastModifiedBy")) Then
            LastModifiedBy.Text = CStr(Session("Component_LastModifiedBy"))
        End If
        If Not IsNothing(Session("Component_LastModifiedDate")) Then
            LastModifiedDate.Text = CStr(Session("Component_LastModifiedDate"))
        End If
        If Not IsNothing(Session("Component_DBID")) Then
            DBID.Text = CStr(Session("Component_DBID"))
        End If

        'Change the Company name listbox

        'If the company was changed.  Change listbox contents
        Dim rs As New ADODB.Recordset
        ' One late-bound object variable is reused by every query below. Each block creates a
        ' fresh instance and drops it afterwards, and the exit label clears the variable once
        ' more.
        Dim bizObject = Nothing

        ' The company list is rebuilt only when a saved company exists and differs from the text
        ' of the current selection. The comparison is exact and untrimmed: saved "North" against
        ' selected "North" leaves the list alone, while "North " against "North" rebuilds it.
        If Not IsNothing(Session("ComponentCompany")) Then
            If Session("ComponentCompany") <> Me.Company.SelectedItem.Text Then
                Me.Company.Items.Clear()
                If Not IsNothing(Session("ComponentCompany")) Then
                    ' The saved company becomes both the text and the value of index 0, so that
                    ' item carries a name as its value. The query rows added after it carry IDs as
                    ' their values.
                    Me.Company.Items.Add(New ListItem(CStr(Session("ComponentCompany")), CStr(Session("ComponentCompany"))))
                End If
                ' The blank entry has empty text and an empty value, which is the state the later
                ' blocks test for as no company chosen.
                Me.Company.Items.Add(New ListItem("", ""))
                bizObject = CreateObject("EasyAccess.biz")
                ' The call passes the table, the column list, the filter "1=1" (which matches
                ' every row), a fixed limit and the name column. It then adds the login type,
                ' login ID and session ID taken from session state, the same trailing arguments
                ' every query in this method uses.
                rs = bizObject.EAget( _
                    "Company", _
                    "CompanyName, CompanyID", _
                    "1=1", _
                    99999, _
                    "CompanyName", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
                ' Each company row becomes one item, with the name as its text and the ID as its
                ' value. Unlike the later lists, this loop makes no DBNull test.
                If Not rs.EOF Then
                    Do While Not rs.EOF
                        Me.Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                        rs.MoveNext()
                    Loop
                End If
                ' The recordset is closed before the variable is reused, so the exit label only
                ' has to close one that a failure left open partway through a loop.
                rs.Close()
                bizObject = Nothing
            End If
        End If

        'Change the BusinessUnitlistbox

        If Not IsNothing(Session("ComponentBusinessUnit")) Then
            ' Both sides are trimmed before they are compared, and a saved value that is blank
            ' after trimming forces a rebuild even when it matches. For example, saved " " against
            ' a blank selection still rebuilds, while saved " East" against "East" does not.
            ' Because Or does not short-circuit, both tests are always evaluated.
            If Trim(CStr(Session("ComponentBusinessUnit"))) <> Trim(Me.BusinessUnit.SelectedItem.Text) Or Trim(CStr(Session("ComponentBusinessUnit"))) = "" Then
                Me.BusinessUnit.Items.Clear()
                If Not IsNothing(Session("ComponentBusinessUnit")) Then
                    Me.BusinessUnit.Items.Add(New ListItem(CStr(Session("ComponentBusinessUnit")), CStr(Session("ComponentBusinessUnit"))))
                End If
                Me.BusinessUnit.Items.Add(New ListItem("", ""))
                ' Business units are looked up by the text of the company selection, not by its
                ' ID, so the company list must be settled before this block runs. A blank company
                ' name skips this query and leaves only the saved entry and the blank one.
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If Trim(Me.Company.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        ' Single quotes in the name are doubled before the name is placed inside
                        ' the quoted filter. For example, Bay's End becomes CompanyName = 'Bay''s
                        ' End'.
                        rs = bizObject.EAGet( _
                            "BusinessUnit", _
                            "BusinessUnitName, BusinessUnitID", _
                            "CompanyName = '" & Replace(Trim(Me.Company.SelectedItem.Text), "'", "''") & "'", _
                            99999, _
                            "BusinessUnitName", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                ' Rows with a null name or a null ID are skipped, so every added
                                ' item has both a text and a value.
                                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) And Not IsDBNull(rs.Fields("BusinessUnitID").Value) Then
                                    Me.BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnitName").Value, rs.Fields("BusinessUnitID").Value))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        bizObject = Nothing
                    End If
                End If
                ' A company with no value and blank text lists the business units that belong to no
                ' company, where CompanyID is 0 or null. These rows are appended after any
                ' name-based rows.
                If Me.Company.SelectedItem.Value = "" AndAlso Trim(Me.Company.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    rs = bizObject.EAGet( _
                        "BusinessUnit", _
                        "BusinessUnitID, BusinessUnitName", _
                        "CompanyID = 0 or CompanyID Is Null", _
                        99999, _
                        "BusinessUnitName", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("BusinessUnitName").Value) And Not IsDBNull(rs.Fields("BusinessUnitID").Value) Then
                                Me.BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnitName").Value, rs.Fields("BusinessUnitID").Value))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    bizObject = Nothing
                End If
            End If
        End If

        'Change the ComponentSite listbox

        If Not IsNothing(Session("ComponentSite")) Then
            ' The site list uses the same trimmed comparison as the business unit list. Its first
            ' query filters by the selected text of the business unit list rebuilt just above.
            If Trim(CStr(Session("ComponentSite"))) <> Trim(ComponentSite.SelectedItem.Text) Or Trim(CStr(Session("ComponentSite"))) = "" Then
                ComponentSite.Items.Clear()
                If Not IsNothing(Session("ComponentSite")) Then
                    ComponentSite.Items.Add(New ListItem(CStr(Session("ComponentSite")), CStr(Session("ComponentSite"))))
                End If
                ComponentSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.BusinessUnit.SelectedItem) Then
                    If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        rs = bizObject.EAGet( _
                            "Site", _
                            "SiteID, SiteName", _
                            "BusinessUnitName = '" & Replace(Trim(Me.BusinessUnit.SelectedItem.Text), "'", "''") & "'", _
                            99999, _
                            "SiteName", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                    ComponentSite.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        bizObject = Nothing
                    End If
                End If
                ' This branch replaces whatever the name-based site query added. When the company
                ' has text and the business unit has text but an empty value, the list is cleared
                ' and reseeded with the saved site and the blank entry. It is then filled only
                ' with sites of that company that have no business unit.
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If Trim(Me.Company.SelectedItem.Text) <> "" AndAlso Not IsNothing(Me.BusinessUnit.SelectedItem) Then
                        If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" AndAlso Me.BusinessUnit.SelectedItem.Value = "" Then
                            ComponentSite.Items.Clear()
                            If Not IsNothing(Session("ComponentSite")) Then
                                ComponentSite.Items.Add(New ListItem(CStr(Session("ComponentSite")), CStr(Session("ComponentSite"))))
                            End If
                            ComponentSite.Items.Add(New ListItem("", ""))
                            bizObject = CreateObject("EasyAccess.biz")
                            ' The company value goes through CLng and is written into the filter
                            ' as a number. A value of "42" gives (CompanyID = 42) and
                            ' (BusinessUnitID = 0 or BusinessUnitID Is Null). A value that CLng
                            ' cannot convert raises an error, which goes to the exit label when
                            ' the handler is armed.
                            rs = bizObject.EAGet( _
                                "Site", _
                                "SiteID, SiteName", _
                                "(CompanyID = " & CLng(Me.Company.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", _
                                99999, _
                                "SiteName", _
                                Session("LoginType"), _
                                Session("LoginID"), _
                                Session.SessionID)
                            If Not rs.EOF Then
                                Do While Not rs.EOF
                                    If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                        ComponentSite.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
                                    End If
                                    rs.MoveNext()
                                Loop
                            End If
                            rs.Close()
                            bizObject = Nothing
                        End If
                    End If
                End If
                ' When both the company text and the business unit text are blank, the name-based
                ' query above was skipped. The list then ends up as the saved site, the blank
                ' entry and the sites tied to no company and no business unit. Both selections are
                ' read here without a null check.
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    rs = bizObject.EAGet( _
                        "Site", _
                        "SiteID, SiteName", _
                        "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", _
                        99999, _
                        "SiteName", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                ComponentSite.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    bizObject = Nothing
                End If
            End If
        End If

        'Change the Organizationlistbox

        If Not IsNothing(Session("ComponentOrganization")) Then
            ' The organization list uses the same trimmed comparison as the lists above. Its query
            ' filters by the selected text of the site list, so it depends on the site block
            ' having run first.
            If Trim(CStr(Session("ComponentOrganization"))) <> Trim(Organization.SelectedItem.Text) Or Trim(CStr(Session("ComponentOrganization"))) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("ComponentOrganization")) Then
                    Organization.Items.Add(New ListItem(CStr(Session("ComponentOrganization")), CStr(Session("ComponentOrganization"))))
                End If
                Organization.Items.Add(New ListItem("", ""))
                ' Without a site selection, or with a blank site name, the name-based organization
                ' query is skipped entirely.
                If Not IsNothing(ComponentSite.SelectedItem) Then
                    If Trim(ComponentSite.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        rs = bizObject.EAGet( _
                            "Organization", _
                            "OrganizationID, OrganizationName", _
                            "SiteName = '" & Replace(Trim(ComponentSite.SelectedItem.Text), "'", "''") & "'", _
                            99999, _
                            "OrganizationName", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("OrganizationName").Value) And Not IsDBNull(rs.Fields("OrganizationID").Value) Then
                                    Organization.Items.Add(New ListItem(rs.Fields("OrganizationName").Value, rs.Fields("OrganizationID").Value))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        bizObject = Nothing
                    End If
                End If
                ' With the company, business unit and site texts all blank, organizations
                ' belonging to none of them are appended after the saved entry and the blank
                ' entry.
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(ComponentSite.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    rs = bizObject.EAGet( _
                        "Organization", _
                        "OrganizationID, OrganizationName", _
                        "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", _
                        99999, _
                        "OrganizationName", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("OrganizationName").Value) And Not IsDBNull(rs.Fields("OrganizationID").Value) Then
                                Organization.Items.Add(New ListItem(rs.Fields("OrganizationName").Value, rs.Fields("OrganizationID").Value))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    bizObject = Nothing
                End If
                ' Discards every organization row added above and leaves only the blank entry
                ' whenever the site has no value and either the business unit or the company has
                ' one.
                If (Me.BusinessUnit.SelectedItem.Value <> "" Or Me.Company.SelectedItem.Value <> "") And ComponentSite.SelectedItem.Value = "" Then
                    Organization.Items.Clear()
                    Organization.Items.Add(New ListItem("", ""))
                End If
            End If
        End If

        'Change the Departmentlistbox

        If Not IsNothing(Session("ComponentDepartment")) Then
            ' The department list repeats the same pattern one level down, keyed on the selected
            ' text of the organization list. It must run last because it reads the selections of
            ' all four lists rebuilt before it.
            If Trim(CStr(Session("ComponentDepartment"))) <> Trim(Me.Department.SelectedItem.Text) Or Trim(CStr(Session("ComponentDepartment"))) = "" Then
                Me.Department.Items.Clear()
                If Not IsNothing(Session("ComponentDepartment")) Then
                    Me.Department.Items.Add(New ListItem(CStr(Session("ComponentDepartment")), CStr(Session("ComponentDepartment"))))
                End If
                Me.Department.Items.Add(New ListItem("", ""))
                ' Without an organization selection, or with a blank organization name, no
                ' department query by name is made.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        rs = bizObject.EAGet( _
                            "Department", _
                            "DepartmentID, DepartmentName", _
                            "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", _
                            99999, _
                            "DepartmentName", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("DepartmentName").Value) And Not IsDBNull(rs.Fields("DepartmentID").Value) Then
                                    Me.Department.Items.Add(New ListItem(rs.Fields("DepartmentName").Value, rs.Fields("DepartmentID").Value))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        bizObject = Nothing
                    End If
                End If
                ' Departments assigned to no company, business unit, site or organization are
                ' appended only when all four selections have blank text.
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(ComponentSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    rs = bizObject.EAGet( _
                        "Department", _
                        "DepartmentID, DepartmentName", _
                        "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", _
                        99999, _
                        "DepartmentName", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("DepartmentName").Value) And Not IsDBNull(rs.Fields("DepartmentID").Value) Then
                                Me.Department.Items.Add(New ListItem(rs.Fields("DepartmentName").Value, rs.Fields("DepartmentID").Value))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    bizObject = Nothing
                End If
                ' If any of the company, business unit or site selections has a value but the
                ' organization has none, all department rows are dropped. Only the blank entry
                ' remains, and the saved department entry added above is discarded as well.
                If (Me.Company.SelectedItem.Value <> "" Or Me.BusinessUnit.SelectedItem.Value <> "" Or ComponentSite.SelectedItem.Value <> "") And Organization.SelectedItem.Value = "" Then
                    Me.Department.Items.Clear()
                    Me.Department.Items.Add(New ListItem("", ""))
                End If
            End If
        End If

' The error handler and normal completion both end here. An open recordset is closed, and
' nothing else is undone or logged.
TryCatch:
        ' Control reaches this label both after the last block and from the error handler. The
        ' state test closes a recordset only when a failure left it open, because every normal
        ' path has already closed its own. The IsNothing test covers a failure in the restore
        ' section, which runs before the recordset variable is created.
        If Not IsNothing(rs) AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        ' This releases any remaining business object reference on every path that reaches the
        ' label.
        bizObject = Nothing

    End Sub

End Class
