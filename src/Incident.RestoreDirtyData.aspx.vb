' Restores an incident form from values saved in session state under keys that begin with
' Incident, touching a control only when its key is present. Text boxes get the saved text
' directly; most drop-down lists have their first entry relabelled with the saved text, while
' State is matched by text among its existing entries. The Company, BusinessUnit, Site,
' Organization and Department lists are then rebuilt in that order from EAGet queries on a
' late-bound BizClass.NET object. One shared filter string grows as each list adds a condition
' from the text selected in the list before it. Because a rebuilt list starts with the saved
' entry, that entry becomes its selection and feeds the next list's filter, so the order of the
' sections matters.
Imports System.Web.UI.WebControls

Partial Public Class Incident
    Inherits System.Web.UI.Page


    Sub RestoreDirtyData()
        ' Errors jump to HandleErr, which just exits, only when Tracing holds the string False.
        ' For any other value, including a missing one, errors reach the caller, and whatever was
        ' restored before the error stays on the page.
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        Dim MyDR As DataRow
        Dim MyDS As DataSet
        Dim MyObj
        ' Filter text shared by the cascading sections below. It starts as Nothing, which Len
        ' reports as length 0, and each section builds on whatever the earlier ones left in it.
        Dim j As String
        If Not IsNothing(Session("IncidentContactID")) Then
            ' Selecting index 0 and renaming that entry shows the saved text without searching the
            ' list. Only Text changes, so the entry's Value stays the one from the original list.
            ' An empty list leaves SelectedItem as Nothing, and the next line then raises an
            ' error.
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("IncidentContactID")
        End If
        If Not IsNothing(Session("IncidentFirstName")) Then
            FirstName.Text = Session("IncidentFirstName")
        End If
        If Not IsNothing(Session("IncidentLastName")) Then
            LastName.Text = Session("IncidentLastName")
        End If
        If Not IsNothing(Session("IncidentPhone")) Then
            Phone.Text = Session("IncidentPhone")
        End If
        If Not IsNothing(Session("IncidentEMail")) Then
            EMail.Text = Session("IncidentEMail")
        End If
        If Not IsNothing(Session("IncidentAddress")) Then
            Address.Text = Session("IncidentAddress")
        End If
        If Not IsNothing(Session("IncidentImpact")) Then
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session("IncidentImpact")
        End If
        If Not IsNothing(Session("IncidentUrgency")) Then
            Urgency.SelectedIndex = 0
            Urgency.SelectedItem.Text = Session("IncidentUrgency")
        End If
        If Not IsNothing(Session("IncidentServiceType")) Then
            ServiceType.SelectedIndex = 0
            ServiceType.SelectedItem.Text = Session("IncidentServiceType")
        End If
        If Not IsNothing(Session("IncidentManager")) Then
            Manager.SelectedIndex = 0
            Manager.SelectedItem.Text = Session("IncidentManager")
        End If
        If Not IsNothing(Session("IncidentVendorSLA")) Then
            VendorSLA.SelectedIndex = 0
            VendorSLA.SelectedItem.Text = Session("IncidentVendorSLA")
        End If
        If Not IsNothing(Session("IncidentCity")) Then
            City.Text = Session("IncidentCity")
        End If
        If Not IsNothing(Session("IncidentState")) Then
            ' The entry with the saved text is selected, so its value matches what is shown.
            State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("IncidentState")))
        End If
        If Not IsNothing(Session("IncidentZip")) Then
            Zip.Text = Session("IncidentZip")
        End If
        If Not IsNothing(Session("IncidentVendorName")) Then
            Vendor.SelectedIndex = 0
            Vendor.SelectedItem.Text = Session("IncidentVendorName")
        End If
        If Not IsNothing(Session("IncidentVendorContact")) Then
            VendorContact.SelectedIndex = 0
            VendorContact.SelectedItem.Text = Session("IncidentVendorContact")
        End If
        If Not IsNothing(Session("IncidentTicket")) Then
            Ticket.Text = Session("IncidentTicket")
        End If
        If Not IsNothing(Session("IncidentVendorEmail")) Then
            VendorEmail.Text = Session("IncidentVendorEmail")
        End If
        If Not IsNothing(Session("IncidentVendorPhone")) Then
            VendorPhone.Text = Session("IncidentVendorPhone")
        End If
        If Not IsNothing(Session("IncidentAssignedDate")) Then
            AssignedDate.Text = Session("IncidentAssignedDate")
        End If
        If Not IsNothing(Session("IncidentCreateDate")) Then
            CreateDate.Text = Session("IncidentCreateDate")
        End If
        If Not IsNothing(Session("IncidentSubmitter")) Then
            Submitter.Text = Session("IncidentSubmitter")
        End If
        If Not IsNothing(Session("IncidentLastModifiedBy")) Then
            LastModifiedBy.Text = Session("IncidentLastModifiedBy")
        End If
        If Not IsNothing(Session("IncidentLastModifiedDate")) Then
            LastModifiedDate.Text = Session("IncidentLastModifiedDate")
        End If
        If Not IsNothing(Session("IncidentStartDate")) Then
            StartDate.Text = Session("IncidentStartDate")
        End If
        If Not IsNothing(Session("IncidentResolutionDate")) Then
            ResolutionDate.Text = Session("IncidentResolutionDate")
        End If
        If Not IsNothing(Session("IncidentSummary")) Then
            Summary.Text = Session("IncidentSummary")
        End If
        ' Runs after the IncidentVendorName block and renames the same first entry, so when both
        ' keys are set, this text is the one shown.
        If Not IsNothing(Session("IncidentVendor")) Then
            Vendor.SelectedIndex = 0
            Vendor.SelectedItem.Text = Session("IncidentVendor")
        End If
        If Not IsNothing(Session("IncidentPriority")) Then
            ' Unlike the other lists, Priority also gets the saved text as the entry's Value, so a
            ' value read later matches the text shown.
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("IncidentPriority")
            Priority.SelectedItem.Value = Session("IncidentPriority")
        End If
        If Not IsNothing(Session("IncidentStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("IncidentStatus")
        End If
        If Not IsNothing(Session("IncidentSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("IncidentSLA")
        End If
        If Not IsNothing(Session("IncidentStatusReason")) Then
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session("IncidentStatusReason")
        End If

        If Not IsNothing(Session("IncidentProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("IncidentProduct")
        End If
        If Not IsNothing(Session("IncidentVersion")) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("IncidentVersion")
        End If
        If Not IsNothing(Session("IncidentPlatform")) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("IncidentPlatform")
        End If
        If Not IsNothing(Session("IncidentDatabase")) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("IncidentDatabase")
        End If
        If Not IsNothing(Session("IncidentAssignedToGroup")) Then
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("IncidentAssignedToGroup")
        End If
        If Not IsNothing(Session("IncidentAssignedTo")) Then
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("IncidentAssignedTo")
        End If
        ' AssignedDate and ServiceType were already restored above from the same keys, so these
        ' blocks write the same values again.
        If Not IsNothing(Session("IncidentAssignedDate")) Then
            AssignedDate.Text = Session("IncidentAssignedDate")
        End If
        If Not IsNothing(Session("IncidentServiceType")) Then
            ServiceType.SelectedIndex = 0
            ServiceType.SelectedItem.Text = Session("IncidentServiceType")
        End If
        If Not IsNothing(Session("IncidentDuration")) Then
            Duration.Text = Session("IncidentDuration")
        End If
        If Not IsNothing(Session("IncidentSequence")) Then
            Sequence.Text = Session("IncidentSequence")
        End If

        ' Company heads the cascade. Its list is rebuilt only when the saved name differs from the
        ' current selection, and unlike the lists below, a blank saved name does not force a
        ' rebuild.
        If Not IsNothing(Session("IncidentCompany")) Then
            If Session("IncidentCompany") <> CompanyDropDownList.SelectedItem.Text Then
                ' After clearing, the saved name goes in first, so a DropDownList with no explicit
                ' selection shows it as selected. A blank entry follows, then every company the
                ' query returns.
                CompanyDropDownList.Items.Clear()
                If Not IsNothing(Session("IncidentCompany")) Then
                    CompanyDropDownList.Items.Add(New ListItem(Session("IncidentCompany"), Session("IncidentCompany")))
                End If
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                MyObj = CreateObject("BizClass.NET")
                ' The filter 1=1 asks for all companies, ordered by CompanyName. Login type, login
                ' ID and session ID are passed through on every EAGet call in this method, and
                ' only the first table of the returned DataSet is read.
                MyDS = MyObj.EAGet("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDR In MyDS.Tables(0).Rows
                    ' Rows from the query carry CompanyID as Value, while the restored first entry
                    ' uses the name as both Text and Value.
                    CompanyDropDownList.Items.Add(New ListItem(MyDR("CompanyName").ToString, MyDR("CompanyID").ToString))
                Next
                MyDS.Dispose()
                MyObj = Nothing
            End If
        End If
        '****************************************************************************
        If Not IsNothing(Session("IncidentBusinessUnit")) Then
            ' The list is rebuilt when the trimmed saved text differs from the current selection,
            ' or when it is blank, so the list is still repopulated with the blank entry first.
            If Trim(Session("IncidentBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) _
                Or Trim(Session("IncidentBusinessUnit")) = "" _
                Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("IncidentBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Session("IncidentBusinessUnit"), Session("IncidentBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                ' j is built from scratch here. A named company gives a CompanyName condition, and
                ' a blank one selects units whose CompanyID is 0 or null. Single quotes are
                ' doubled, so a name such as North's appears as 'North''s' inside the filter. If
                ' the company list has no selection, j keeps its earlier value.
                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                        j = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        j = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If
                MyObj = CreateObject("BizClass.NET")
                MyDS = MyObj.EAGet("BusinessUnit", "BusinessUnitName", j, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDR In MyDS.Tables(0).Rows
                    ' Rows with a null name are skipped, and each unit's name serves as both Text
                    ' and Value.
                    If Not IsDBNull(MyDR("BusinessUnitName")) Then
                        BusinessUnit.Items.Add(New ListItem(MyDR("BusinessUnitName").ToString, MyDR("BusinessUnitName").ToString))
                    End If
                Next
                MyDS.Dispose()
                MyObj = Nothing
            End If
        End If
        '****************************************************************************
        If Not IsNothing(Session("IncidentSite")) Then
            If Trim(Session("IncidentSite")) <> Trim(SiteDropDownList.SelectedItem.Text) _
                Or Trim(Session("IncidentSite")) = "" _
                Then
                SiteDropDownList.Items.Clear()
                If Not IsNothing(Session("IncidentSite")) Then
                    SiteDropDownList.Items.Add(New ListItem(Session("IncidentSite"), Session("IncidentSite")))
                End If

                SiteDropDownList.Items.Add(New ListItem("", ""))
                ' Adds the selected unit to j. If the unit section did not run, j is still empty,
                ' so the condition is built here and prefixed with the company. The leading space
                ' in the unit clause keeps the And separated; for example, company North's and
                ' unit Sales give CompanyName = 'North''s' And BusinessUnitName = 'Sales'. A blank
                ' or missing unit selection leaves j unchanged.
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        If Len(j) = 0 Then
                            j = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                                If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                                    j = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' And" & j
                                End If
                            End If
                        Else
                            j = j & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                MyObj = CreateObject("BizClass.NET")
                ' The Site query uses whatever j holds now. When no earlier step added a
                ' condition, that is an empty filter.
                MyDS = MyObj.EAGet("Site", "SiteName", j, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDR In MyDS.Tables(0).Rows
                    ' Rows with a null name are skipped, and each site name is used as both Text
                    ' and Value.
                    If Not IsDBNull(MyDR("SiteName")) And Not IsDBNull(MyDR("SiteName")) Then
                        SiteDropDownList.Items.Add(New ListItem(MyDR("SiteName").ToString, MyDR("SiteName").ToString))
                    End If
                Next
                MyDS.Dispose()
                MyObj = Nothing
            End If
        End If
        '****************************************************************************
        If Not IsNothing(Session("IncidentOrganization")) Then
            ' Uses the same rebuild rule as the unit and site lists: a differing or blank saved
            ' name clears and repopulates the list.
            If Trim(Session("IncidentOrganization")) <> Trim(Organization.SelectedItem.Text) _
                Or Trim(Session("IncidentOrganization")) = "" _
                Then
                Organization.Items.Clear()
                If Not IsNothing(Session("IncidentOrganization")) Then
                    Organization.Items.Add(New ListItem(Session("IncidentOrganization"), Session("IncidentOrganization")))
                End If

                Organization.Items.Add(New ListItem("", ""))
                ' Appends the selected site to the conditions already gathered. For example, unit
                ' Sales and site Main give CompanyName = 'North''s' And BusinessUnitName = 'Sales'
                ' And SiteName = 'Main' when all three earlier steps contributed.
                If Not IsNothing(SiteDropDownList.SelectedItem) Then
                    If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                        If Len(j) = 0 Then
                            j = " SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                        Else
                            j = j & " And SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                MyObj = CreateObject("BizClass.NET")
                ' The Organization query is narrowed by every condition gathered so far, not just
                ' the site.
                MyDS = MyObj.EAGet("Organization", "OrganizationName", j, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDR In MyDS.Tables(0).Rows
                    If Not IsDBNull(MyDR("OrganizationName")) Then
                        Organization.Items.Add(New ListItem(MyDR("OrganizationName").ToString, MyDR("OrganizationName").ToString))
                    End If
                Next
                MyDS.Dispose()
                MyObj = Nothing
            End If
        End If
        '****************************************************************************
        If Not IsNothing(Session("IncidentDepartment")) Then
            ' Department is the last list in the cascade, and its rebuild follows the same rule as
            ' the lists above it.
            If Trim(Session("IncidentDepartment")) <> Trim(Department.SelectedItem.Text) _
                Or Trim(Session("IncidentDepartment")) = "" _
                Then
                Department.Items.Clear()
                If Not IsNothing(Session("IncidentDepartment")) Then
                    Department.Items.Add(New ListItem(Session("IncidentDepartment"), Session("IncidentDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))
                ' Appends the selected organization, so the department filter can carry company,
                ' unit, site and organization conditions together. If the organization selection
                ' is blank, j passes through unchanged.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(j) = 0 Then
                            j = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            j = j & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                MyObj = CreateObject("BizClass.NET")
                MyDS = MyObj.EAGet("Department", "DepartmentName", j, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDR In MyDS.Tables(0).Rows
                    ' Rows with a null name are skipped, and each department name is used as both
                    ' Text and Value.
                    If Not IsDBNull(MyDR("DepartmentName")) Then
                        Department.Items.Add(New ListItem(MyDR("DepartmentName").ToString, MyDR("DepartmentName").ToString))
                    End If
                Next
                MyDS.Dispose()
                MyObj = Nothing
            End If
        End If
        '****************************************************************************
HandleErr:   Exit Sub
    End Sub

End Class
