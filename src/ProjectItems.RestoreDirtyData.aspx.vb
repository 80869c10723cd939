' Restores the ProjectItems form's field values from session entries and rebuilds the cascading
' Company, BusinessUnit, Site, Organization and Department dropdowns. Text boxes are copied
' straight from session, while the simple dropdowns get their first item's text overwritten with
' the saved value. Each cascading list is rebuilt only when its saved value differs from the
' current selection (or, below Company, is blank). A rebuilt list starts with the saved value,
' then a blank entry, then rows fetched through a late-bound EasyAccess.biz object and filtered by
' the parent list's selection. The levels must run in this order, because each one reads the
' SelectedItem of the levels restored before it.
Imports System.data.sqlclient
Imports System.web.UI
Imports System.web.UI.WebControls
Imports Biz.DataLayer
Imports System.Web.mail
Partial Class ProjectItems
    Inherits System.Web.UI.Page
    Public Sub RestoreDirtyData()
        ' Dropdown restores write the saved text onto item 0 instead of selecting a matching item,
        ' so item 0 keeps its own value. An empty list first gets a single " " item, so that
        ' SelectedIndex = 0 and SelectedItem are valid. A missing session key leaves the control
        ' as it was.
        If Not IsNothing(Session("ProjectItemsPhase")) Then
            If Phase.Items.Count < 1 Then
                Phase.Items.Add(" ")
            End If
            Phase.SelectedIndex = 0
            Phase.SelectedItem.Text = Session("ProjectItemsPhase")
        End If
        ' Plain text fields are copied as they are. Any key that is absent from session leaves its
        ' control's current text untouched.
        If Not IsNothing(Session("ProjectItemsName")) Then
            Name.Text = Session("ProjectItemsName")
        End If
        If Not IsNothing(Session("ProjectItemsSequence")) Then
            Sequence.Text = Session("ProjectItemsSequence")
        End If
        If Not IsNothing(Session("ProjectItemsDescription")) Then
            Description.Text = Session("ProjectItemsDescription")
        End If
        If Not IsNothing(Session("ProjectItemsStatus")) Then
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
            End If
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("ProjectItemsStatus")
        End If
        If Not IsNothing(Session("ProjectItemsType")) Then
            If ItemType.Items.Count < 1 Then
                ItemType.Items.Add(" ")
            End If
            ItemType.SelectedIndex = 0
            ItemType.SelectedItem.Text = Session("ProjectItemsType")
        End If
        If Not IsNothing(Session("ProjectItemsPriority")) Then
            If Priority.Items.Count < 1 Then
                Priority.Items.Add(" ")
            End If
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("ProjectItemsPriority")
        End If
        If Not IsNothing(Session("ProjectItemsProjectedCost")) Then
            ProjectedCost.Text = Session("ProjectItemsProjectedCost")
        End If
        If Not IsNothing(Session("ProjectItemsCurrentCost")) Then
            CurrentCost.Text = Session("ProjectItemsCurrentCost")
        End If
        If Not IsNothing(Session("ProjectItemsActualCost")) Then
            ActualCost.Text = Session("ProjectItemsActualCost")
        End If
        If Not IsNothing(Session("ProjectItemsPercentageCompleted")) Then
            PercentageCompleted.Text = Session("ProjectItemsPercentageCompleted")
        End If
        If Not IsNothing(Session("ProjectItemsProposedStart")) Then
            ProposedStart.Text = Session("ProjectItemsProposedStart")
        End If
        If Not IsNothing(Session("ProjectItemsActualStart")) Then
            ActualStart.Text = Session("ProjectItemsActualStart")
        End If
        If Not IsNothing(Session("ProjectItemsProposedEnd")) Then
            ProposedEnd.Text = Session("ProjectItemsProposedEnd")
        End If
        If Not IsNothing(Session("ProjectItemsActualEnd")) Then
            ActualEnd.Text = Session("ProjectItemsActualEnd")
        End If
        If Not IsNothing(Session("ProjectItemsDeadline")) Then
            Deadline.Text = Session("ProjectItemsDeadline")
        End If
        If Not IsNothing(Session("ProjectItemsAuditDate")) Then
            AuditDate.Text = Session("ProjectItemsAuditDate")
        End If
        If Not IsNothing(Session("ProjectItemsAssignedTo")) Then
            If AssignedTo.Items.Count < 1 Then
                AssignedTo.Items.Add(" ")
            End If
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("ProjectItemsAssignedTo")
        End If
        If Not IsNothing(Session("ProjectItemsTier1")) Then
            Tier1.Text = Session("ProjectItemsTier1")
        End If
        If Not IsNothing(Session("ProjectItemsTier2")) Then
            Tier2.Text = Session("ProjectItemsTier2")
        End If
        If Not IsNothing(Session("ProjectItemsTier3")) Then
            Tier3.Text = Session("ProjectItemsTier3")
        End If
        If Not IsNothing(Session("ProjectItemsTier4")) Then
            Tier4.Text = Session("ProjectItemsTier4")
        End If
        If Not IsNothing(Session("ProjectItemsSelectResource")) Then
            If SelectResource.Items.Count < 1 Then
                SelectResource.Items.Add(" ")
            End If
            SelectResource.SelectedIndex = 0
            SelectResource.SelectedItem.Text = Session("ProjectItemsSelectResource")
        End If

        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        ' Late-bound object. Each lookup below creates a fresh instance and sets it to Nothing
        ' once its recordset is closed.
        Dim objBiz
        If Not IsNothing(Session("ProjectItemsCompany")) Then
            ' Company is rebuilt only when the saved text differs from the current selection, and
            ' this comparison is not trimmed. Company must already hold at least one item, or
            ' SelectedItem is Nothing and reading .Text fails.
            If Session("ProjectItemsCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                If Not IsNothing(Session("ProjectItemsCompany")) Then
                    ' The saved name becomes item 0, with the name as both text and value. With no
                    ' explicit selection, item 0 is what SelectedItem returns afterwards, so the
                    ' lower levels see the saved company as their parent.
                    Company.Items.Add(New ListItem(Session("ProjectItemsCompany"), Session("ProjectItemsCompany")))
                End If
                Company.Items.Add(New ListItem("", ""))
                objBiz = CreateObject("EasyAccess.biz")
                ' Passes the table, column list, filter, row cap and sort column, followed by the
                ' caller's login type, login ID and session ID. The filter "1=1" matches every
                ' row, so the list holds every company, up to 99999, ordered by name, with
                ' CompanyID as each item's value.
                rs2 = objBiz.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs2.EOF Then
                    Do While Not rs2.EOF
                        Company.Items.Add(New ListItem(rs2.Fields("CompanyName").Value, rs2.Fields("CompanyID").Value))
                        rs2.MoveNext()
                    Loop
                End If
                rs2.Close()
                objBiz = Nothing
            End If
        End If
        
        If Not IsNothing(Session("ProjectItemsBusinessUnit")) Then
            ' Unlike Company, a blank saved value also forces a rebuild. That way the list is
            ' refilled from whatever company is now selected, even when nothing was saved.
            If Trim(Session("ProjectItemsBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("ProjectItemsBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("ProjectItemsBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Session("ProjectItemsBusinessUnit"), Session("ProjectItemsBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        objBiz = CreateObject("EasyAccess.biz")
                        ' Business units are matched by company name text rather than ID. Single
                        ' quotes are doubled for the SQL literal, so O'Brien becomes CompanyName =
                        ' 'O''Brien'.
                        rs2 = objBiz.EAGet("BusinessUnit", "BusinessUnitName, BusinessUnitID", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                ' Rows with a null name or a null ID are skipped, because a
                                ' ListItem needs both. Both operands of And are always evaluated
                                ' here, which is harmless since neither can throw.
                                If (Not IsDBNull((rs2.Fields("BusinessUnitName").Value))) And (Not IsDBNull((rs2.Fields("BusinessUnitID").Value))) Then
                                    BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitID").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        objBiz = Nothing
                    End If
                End If
                
                ' This runs only when the selected company has no value and blank text, as the
                ' blank entry added above has.
                If Company.SelectedItem.Value = "" Then
                    If Trim(Company.SelectedItem.Text) = "" Then
                        objBiz = CreateObject("EasyAccess.biz")
                        ' This lists business units that belong to no company, where CompanyID is
                        ' 0 or null. It cannot run in the same pass as the name-filtered query
                        ' above, because that one needs non-blank company text and this one needs
                        ' blank text.
                        rs2 = objBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If (Not IsDBNull((rs2.Fields("BusinessUnitName").Value))) And (Not IsDBNull((rs2.Fields("BusinessUnitID").Value))) Then
                                    BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitID").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        objBiz = Nothing
                    End If
                End If
            End If
        End If
        
        If Not IsNothing(Session("ProjectItemsSite")) Then
            ' Same rebuild rule as BusinessUnit: rebuild when the trimmed saved text differs from
            ' the selection or the saved text is blank.
            If Trim(Session("ProjectItemsSite")) <> Trim(SiteDropDown.SelectedItem.Text) Or Trim(Session("ProjectItemsSite")) = "" Then
                SiteDropDown.Items.Clear()
                If Not IsNothing(Session("ProjectItemsSite")) Then
                    SiteDropDown.Items.Add(New ListItem(Session("ProjectItemsSite"), Session("ProjectItemsSite")))
                End If
                SiteDropDown.Items.Add(New ListItem("", ""))
                
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        objBiz = CreateObject("EasyAccess.biz")
                        ' Sites are matched by the selected business unit's name, with quotes
                        ' doubled as above.
                        rs2 = objBiz.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If (Not IsDBNull((rs2.Fields("SiteName").Value))) And (Not IsDBNull((rs2.Fields("SiteID").Value))) Then
                                    SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        objBiz = Nothing
                    End If
                End If
                
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        If Not IsNothing(BusinessUnit.SelectedItem) Then
                            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                                ' This applies when a business unit shows text but carries a blank
                                ' value. In that case the list is reset, this time seeded from
                                ' Session("ProjectSite") rather than the ProjectItems key, and
                                ' filled with the company's sites that have no business unit.
                                If BusinessUnit.SelectedItem.Value = "" Then
                                    SiteDropDown.Items.Clear()
                                    If Not IsNothing(Session("ProjectSite")) Then
                                        SiteDropDown.Items.Add(New ListItem(Session("ProjectSite"), Session("ProjectSite")))
                                    End If
                                    SiteDropDown.Items.Add(New ListItem("", ""))
                                    
                                    objBiz = CreateObject("EasyAccess.biz")
                                    ' Val turns the company's value into a number, so "12" gives
                                    ' 12 and non-numeric text gives 0.
                                    rs2 = objBiz.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & Val(Company.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                    If Not rs2.EOF Then
                                        Do While Not rs2.EOF
                                            If (Not IsDBNull((rs2.Fields("SiteName").Value))) And (Not IsDBNull((rs2.Fields("SiteID").Value))) Then
                                                SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                                            End If
                                            rs2.MoveNext()
                                        Loop
                                    End If
                                    rs2.Close()
                                    objBiz = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
                
                ' With both parent texts blank, this adds sites attached to neither a company nor
                ' a business unit. Both Company and BusinessUnit must have a SelectedItem here,
                ' because neither is checked for Nothing.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    objBiz = CreateObject("EasyAccess.biz")
                    rs2 = objBiz.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs2.EOF Then
                        Do While Not rs2.EOF
                            If (Not IsDBNull((rs2.Fields("SiteName").Value))) And (Not IsDBNull((rs2.Fields("SiteID").Value))) Then
                                SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                            End If
                            rs2.MoveNext()
                        Loop
                    End If
                    rs2.Close()
                    objBiz = Nothing
                End If
            End If
        End If
        
        If Not IsNothing(Session("ProjectItemsOrganization")) Then
            ' Organization follows the same rebuild rule as the levels above it.
            If Trim(Session("ProjectItemsOrganization")) <> Trim(Organization.SelectedItem.Text) Or Trim(Session("ProjectItemsOrganization")) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("ProjectItemsOrganization")) Then
                    Organization.Items.Add(New ListItem(Session("ProjectItemsOrganization"), Session("ProjectItemsOrganization")))
                End If
                Organization.Items.Add(New ListItem("", ""))
                
                If Not IsNothing(SiteDropDown.SelectedItem) Then
                    If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                        objBiz = CreateObject("EasyAccess.biz")
                        ' Organizations are matched by the selected site's name text.
                        rs2 = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(SiteDropDown.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If (Not IsDBNull((rs2.Fields("OrganizationName").Value))) And (Not IsDBNull((rs2.Fields("OrganizationID").Value))) Then
                                    Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationID").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        objBiz = Nothing
                    End If
                End If
                
                ' The unattached-organization query runs only when Company, BusinessUnit and
                ' SiteDropDown all show blank text.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then
                    objBiz = CreateObject("EasyAccess.biz")
                    rs2 = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs2.EOF Then
                        Do While Not rs2.EOF
                            If (Not IsDBNull((rs2.Fields("OrganizationName").Value))) And (Not IsDBNull((rs2.Fields("OrganizationID").Value))) Then
                                Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationID").Value))
                            End If
                            rs2.MoveNext()
                        Loop
                    End If
                    rs2.Close()
                    objBiz = Nothing
                End If
                
                ' Cuts the list to the blank entry, dropping the restored organization, when Company
                ' or BusinessUnit has a value but SiteDropDown has none. All operands are evaluated,
                ' so every SelectedItem here must exist.
                If (BusinessUnit.SelectedItem.Value <> "" Or Company.SelectedItem.Value <> "") And SiteDropDown.SelectedItem.Value = "" Then
                    Organization.Items.Clear()
                    Organization.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
        
        If Not IsNothing(Session("ProjectItemsDepartment")) Then
            ' Department is the last level and uses the same rebuild rule.
            If Trim(Session("ProjectItemsDepartment")) <> Trim(Department.SelectedItem.Text) Or Trim(Session("ProjectItemsDepartment")) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session("ProjectItemsDepartment")) Then
                    Department.Items.Add(New ListItem(Session("ProjectItemsDepartment"), Session("ProjectItemsDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))

                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        objBiz = CreateObject("EasyAccess.biz")
                        ' Departments are matched by the selected organization's name text.
                        rs2 = objBiz.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If (Not IsDBNull((rs2.Fields("DepartmentName").Value))) And (Not IsDBNull((rs2.Fields("DepartmentID").Value))) Then
                                    Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentID").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        objBiz = Nothing
                    End If
                End If
                
                ' Only when all four parent texts are blank does this add departments with no
                ' company, business unit, site or organization.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    objBiz = CreateObject("EasyAccess.biz")
                    rs2 = objBiz.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs2.EOF Then
                        Do While Not rs2.EOF
                            If (Not IsDBNull((rs2.Fields("DepartmentName").Value))) And (Not IsDBNull((rs2.Fields("DepartmentID").Value))) Then
                                Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentID").Value))
                            End If
                            rs2.MoveNext()
                        Loop
                    End If
                    rs2.Close()
                    objBiz = Nothing
                End If
                
                ' If any higher level has a value but Organization does not, the list shrinks to a
                ' single blank item and the restored department is lost. For example, Company
                ' value "5" with Organization value "" leaves only the blank entry. All four
                ' SelectedItems must exist, because every operand is evaluated.
                If (Company.SelectedItem.Value <> "" Or BusinessUnit.SelectedItem.Value <> "" Or SiteDropDown.SelectedItem.Value <> "") And Organization.SelectedItem.Value = "" Then
                    Department.Items.Clear()
                    Department.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
        
    End Sub
End Class
