' Restores the Software page's text boxes and dropdown selections from session values and rebuilds
' the dependent dropdown lists so that each restored selection can be found again. Lists are
' filled from ADODB recordsets returned by the EAGet method of a late-bound COM object made with
' CreateObject; each query passes the session's login type, login ID and session ID. The product
' categorisation lists cascade Tier1 → Tier2 → Tier3 → Tier4, and the location lists cascade
' Company → BusinessUnit → SoftwareSite → Organization → Department. Order matters: a list's
' selection is restored before the next list is queried from it. When tracing is off, any run-time
' error ends the method silently at ErrHandler.
Imports System
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Partial Public Class Software
    Inherits System.Web.UI.Page
    Private Sub RestoreDirtyData()
        ' Only when Session("Tracing") holds exactly "False" are errors routed to ErrHandler,
        ' leaving the controls restored so far as they are; otherwise an error propagates to the
        ' caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        ' Index of the next item to fill in a tier list; each fill resets it to 1 because index 0
        ' holds the blank entry.
        Dim Count As Integer
        Dim EA As Object
        ' One recordset variable is reused for every tier query, and each query's recordset is
        ' closed after its list is filled.
        Dim objIncident As ADODB.Recordset = New ADODB.Recordset
        ' A selection is restored only when both the Text and Value session keys exist. If
        ' FindByValue finds no item, IndexOf receives Nothing and returns -1, so SelectedIndex is
        ' set to -1 and the list has no selection.
        If Not IsNothing(Session("SoftwareStatusText")) And Not IsNothing(Session("SoftwareStatusValue")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("SoftwareStatusText")))
        End If
        If Not IsNothing(Session("SoftwareStatusReasonText")) And Not IsNothing(Session("SoftwareStatusReasonValue")) Then
            StatusReason.SelectedIndex = StatusReason.Items.IndexOf(StatusReason.Items.FindByValue(Session("SoftwareStatusReasonText")))
        End If
        If Not IsNothing(Session("SoftwarePriorityText")) And Not IsNothing(Session("SoftwarePriorityValue")) Then
            Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("SoftwarePriorityValue")))
        End If
        ' Plain text fields are copied straight from session whenever their key exists; a missing
        ' key leaves the box's current text unchanged.
        If Not IsNothing(Session("SoftwareTagNumber")) Then TagNumber.Text = Session("SoftwareTagNumber")
        If Not IsNothing(Session("SoftwarePartNumber")) Then PartNumber.Text = Session("SoftwarePartNumber")
        If Not IsNothing(Session("SoftwareModelNumber")) Then ModelNumber.Text = Session("SoftwareModelNumber")
        If Not IsNothing(Session("SoftwareSerialNumber")) Then SerialNumber.Text = Session("SoftwareSerialNumber")
        If Not IsNothing(Session("SoftwareSubmitter")) Then Submitter.Text = Session("SoftwareSubmitter")
        If Not IsNothing(Session("SoftwareSubmitDate")) Then SubmitDate.Text = Session("SoftwareSubmitDate")
        If Not IsNothing(Session("SoftwareLastModifiedBy")) Then LastModifiedBy.Text = Session("SoftwareLastModifiedBy")
        If Not IsNothing(Session("SoftwareLastModifiedDate")) Then LastModifiedDate.Text = Session("SoftwareLastModifiedDate")
        If Not IsNothing(Session("SoftwareDBID")) Then DBID.Text = Session("SoftwareDBID")
        ' Tier1 must be restored first because its selected value is the Product filter for the
        ' Tier2 query below.
        If Not IsNothing(Session("SoftwareTier1Text")) And Not IsNothing(Session("SoftwareTier1Value")) Then
            Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(Session("SoftwareTier1Value")))
            If Not IsNothing(Tier1.SelectedItem) Then
                ' A blank or whitespace-only product skips the query, leaving Tier2 with whatever
                ' items it already had.
                If Trim(Tier1.SelectedItem.Text) <> "" Then
                    EA = CreateObject("EasyAccess.biz")
                    ' Asks for the Version column of Categorizations rows whose EAModule is
                    ' 'Asset', empty or null, at most 9999 rows in ascending order. Single quotes
                    ' are doubled, so a product O'Brien becomes O''Brien inside the filter.
                    objIncident = EA.EAGet("Categorizations", "Version", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Tier1.SelectedItem.Value, "'", "''") & "'", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Count = 1
                    Tier2.Items.Clear()
                    ' The leading single-space item keeps index 0 as a blank choice, which is why
                    ' Count starts at 1.
                    Tier2.Items.Add(" ")
                    If objIncident.EOF = False Then
                        objIncident.MoveFirst()
                        Do While objIncident.EOF = False
                            ' Null versions are skipped and Count is not advanced, so Count always
                            ' points at the item just added. For example, rows "1.0", null, "2.0"
                            ' give the items " ", "1.0", "2.0".
                            If Not IsDBNull(objIncident.Fields("Version").Value) Then
                                Tier2.Items.Add(objIncident.Fields("Version").Value)
                                ' Sets the text of the item added on the line above to the same
                                ' field value, using Count as its index.
                                Tier2.Items(Count).Text = objIncident.Fields("Version").Value
                                Count = Count + 1
                            End If
                            objIncident.MoveNext()
                        Loop
                    End If
                    ' The recordset is closed before the COM object reference is dropped.
                    objIncident.Close()
                    EA = Nothing
                End If
            End If
        End If
        ' Tier2's selection can only be restored after Tier2 has been rebuilt from the restored
        ' Tier1; otherwise FindByValue would search the old items.
        If Not IsNothing(Session("SoftwareTier2Text")) And Not IsNothing(Session("SoftwareTier2Value")) Then
            Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(Session("SoftwareTier2Value")))
            If Not IsNothing(Tier2.SelectedItem) Then
                If Trim(Tier2.SelectedItem.Text) <> "" Then
                    EA = CreateObject("EasyAccess.biz")
                    ' Same pattern as Tier1, but the filter also requires Version to equal the
                    ' restored Tier2 value.
                    objIncident = EA.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Tier1.SelectedItem.Value, "'", "''") & "' AND Version = '" & Replace(Tier2.SelectedItem.Value, "'", "''") & "'", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Count = 1
                    Tier3.Items.Clear()
                    Tier3.Items.Add(" ")
                    If objIncident.EOF = False Then
                        objIncident.MoveFirst()
                        Do While objIncident.EOF = False
                            If Not IsDBNull(objIncident.Fields("Platform").Value) Then
                                Tier3.Items.Add(objIncident.Fields("Platform").Value)
                                Tier3.Items(Count).Text = objIncident.Fields("Platform").Value
                                Count = Count + 1
                            End If
                            objIncident.MoveNext()
                        Loop
                    End If
                    objIncident.Close()
                    EA = Nothing
                End If
            End If
        End If
        ' Third level: its rows must match the restored Product and Version, and the Platform
        ' values fill Tier4.
        If Not IsNothing(Session("SoftwareTier3Text")) And Not IsNothing(Session("SoftwareTier3Value")) Then
            Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(Session("SoftwareTier3Value")))
            If Not IsNothing(Tier3.SelectedItem) Then
                If Trim(Tier3.SelectedItem.Text) <> "" Then
                    EA = CreateObject("EasyAccess.biz")
                    ' Filters on Product, Version and Platform together, reading the current
                    ' Tier1, Tier2 and Tier3 selections.
                    objIncident = EA.EAGet("Categorizations", "DB", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Tier1.SelectedItem.Value, "'", "''") & "' AND Version = '" & Replace(Tier2.SelectedItem.Value, "'", "''") & "'AND Platform = '" & Replace(Tier3.SelectedItem.Value, "'", "''") & "'", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Count = 1
                    Tier4.Items.Clear()
                    Tier4.Items.Add(" ")
                    If objIncident.EOF = False Then
                        objIncident.MoveFirst()
                        Do While objIncident.EOF = False
                            If Not IsDBNull(objIncident.Fields("DB").Value) Then
                                Tier4.Items.Add(objIncident.Fields("DB").Value)
                                Tier4.Items(Count).Text = objIncident.Fields("DB").Value
                                Count = Count + 1
                            End If
                            objIncident.MoveNext()
                        Loop
                    End If
                    objIncident.Close()
                    EA = Nothing
                End If
            End If
        End If
        ' Tier4 is the last level, so restoring its selection triggers no further query.
        If Not IsNothing(Session("SoftwareTier4Text")) And Not IsNothing(Session("SoftwareTier4Value")) Then
            Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(Session("SoftwareTier4Value")))
        End If
        ' AssignedTo is not rebuilt here, so its items must already be loaded for the saved value
        ' to be found.
        If Not IsNothing(Session("SoftwareAssignedTo_Text")) And Not IsNothing(Session("SoftwareAssignedTo_Value")) Then
            AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(Session("SoftwareAssignedTo_Value")))
        End If
        Dim objCI As ADODB.Recordset = New ADODB.Recordset
        ' The company list is rebuilt only when the saved company text differs from the current
        ' selection's text. The comparison reads Company.SelectedItem, so Company must have a
        ' selected item or the call fails.
        If Not IsNothing(Session("SoftwareCompany")) Then
            If Session("SoftwareCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                ' The saved company goes in first, with its name as both text and value. After
                ' Clear, a dropdown with no explicit selection reports index 0 as selected, so
                ' this entry becomes the selection that the business-unit step reads.
                If Not IsNothing(Session("SoftwareCompany")) Then Company.Items.Add(New ListItem(Session("SoftwareCompany"), Session("SoftwareCompany")))
                Company.Items.Add(New ListItem("", ""))
                EA = CreateObject("EasyAccess.biz")
                ' Loads every company ("1=1"), up to 99999 rows ordered by name, with the name as
                ' text and the CompanyID as value. A company that matches the saved entry
                ' therefore appears a second time with its ID.
                objCI = EA.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objCI.EOF = False Then
                    Do While objCI.EOF = False
                        Company.Items.Add(New ListItem(objCI.Fields("CompanyName").Value, objCI.Fields("CompanyID").Value))
                        objCI.MoveNext()
                    Loop
                End If
                objCI.Close()
                EA = Nothing
            End If
        End If
        If Not IsNothing(Session("SoftwareBusinessUnit")) Then
            ' Rebuilds when the saved unit differs from the current selection after trimming, or
            ' when the saved unit is blank, so a blank saved value always rebuilds the list.
            If Trim(Session("SoftwareBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("SoftwareBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()
                ' As with Company, the saved unit is item 0 and a blank entry follows, so the
                ' saved unit is the default selection for the later steps.
                If Not IsNothing(Session("SoftwareBusinessUnit")) Then BusinessUnit.Items.Add(New ListItem(Session("SoftwareBusinessUnit"), Session("SoftwareBusinessUnit")))
                BusinessUnit.Items.Add(New ListItem("", ""))
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        EA = CreateObject("EasyAccess.biz")
                        ' Units are matched by the trimmed company name text, not by ID, and rows
                        ' with a null name or ID are skipped.
                        objCI = EA.EAGet("BusinessUnit", "BusinessUnitName, BusinessUnitID", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objCI.EOF = False Then
                            Do While objCI.EOF = False
                                If Not IsDBNull(objCI.Fields("BusinessUnitName").Value) And Not IsDBNull(objCI.Fields("BusinessUnitID").Value) Then BusinessUnit.Items.Add(New ListItem(objCI.Fields("BusinessUnitName").Value, objCI.Fields("BusinessUnitID").Value))
                                objCI.MoveNext()
                            Loop
                        End If
                        objCI.Close()
                        EA = Nothing
                    End If
                End If
                ' Units with no company are added only when the company entry has no value and
                ' blank text.
                If Company.SelectedItem.Value = "" Then
                    ' Example: a saved company of "" makes item 0 ("", "") the selection, so both
                    ' checks pass and the units with CompanyID 0 or null are appended.
                    If Trim(Company.SelectedItem.Text) = "" Then
                        EA = CreateObject("EasyAccess.biz")
                        objCI = EA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objCI.EOF = False Then
                            Do While objCI.EOF = False
                                If Not IsDBNull(objCI.Fields("BusinessUnitName").Value) And Not IsDBNull(objCI.Fields("BusinessUnitID").Value) Then BusinessUnit.Items.Add(New ListItem(objCI.Fields("BusinessUnitName").Value, objCI.Fields("BusinessUnitID").Value))
                                objCI.MoveNext()
                            Loop
                        End If
                        objCI.Close()
                        EA = Nothing
                    End If
                End If
            End If
        End If
        If Not IsNothing(Session("SoftwareSite")) Then
            ' Same rebuild rule as BusinessUnit: the saved text differs from the current
            ' selection, or the saved text is blank.
            If Trim(Session("SoftwareSite")) <> Trim(SoftwareSite.SelectedItem.Text) Or Trim(Session("SoftwareSite")) = "" Then
                SoftwareSite.Items.Clear()
                If Not IsNothing(Session("SoftwareSite")) Then SoftwareSite.Items.Add(New ListItem(Session("SoftwareSite"), Session("SoftwareSite")))
                SoftwareSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        EA = CreateObject("EasyAccess.biz")
                        ' Sites are matched by the trimmed name of the selected business unit.
                        objCI = EA.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objCI.EOF = False Then
                            Do While objCI.EOF = False
                                If Not IsDBNull(objCI.Fields("SiteName").Value) And Not IsDBNull(objCI.Fields("SiteID").Value) Then SoftwareSite.Items.Add(New ListItem(objCI.Fields("SiteName").Value, objCI.Fields("SiteID").Value))
                                objCI.MoveNext()
                            Loop
                        End If
                        objCI.Close()
                        EA = Nothing
                    End If
                End If
                ' When a company and a business unit are both shown but the unit's value is empty,
                ' the list built above is discarded and refilled with sites tied to the company
                ' but to no business unit.
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        If Not IsNothing(BusinessUnit.SelectedItem) Then
                            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                                If BusinessUnit.SelectedItem.Value = "" Then
                                    SoftwareSite.Items.Clear()
                                    If Not IsNothing(Session("SoftwareSite")) Then SoftwareSite.Items.Add(New ListItem(Session("SoftwareSite"), Session("SoftwareSite")))
                                    SoftwareSite.Items.Add(New ListItem("", ""))
                                    EA = CreateObject("EasyAccess.biz")
                                    ' CLng needs the selected company's value to be numeric. A
                                    ' non-numeric value raises an error, which ends the method at
                                    ' ErrHandler when tracing is off.
                                    objCI = EA.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CLng(Company.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                    If objCI.EOF = False Then
                                        Do While objCI.EOF = False
                                            If Not IsDBNull(objCI.Fields("SiteName").Value) And Not IsDBNull(objCI.Fields("SiteID").Value) Then SoftwareSite.Items.Add(New ListItem(objCI.Fields("SiteName").Value, objCI.Fields("SiteID").Value))
                                            objCI.MoveNext()
                                        Loop
                                    End If
                                    objCI.Close()
                                    EA = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
                ' When neither a company nor a business unit is chosen, sites with no company and
                ' no unit are appended after the saved entry and the blank one.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    EA = CreateObject("EasyAccess.biz")
                    objCI = EA.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If objCI.EOF = False Then
                        Do While objCI.EOF = False
                            If Not IsDBNull(objCI.Fields("SiteName").Value) And Not IsDBNull(objCI.Fields("SiteID").Value) Then SoftwareSite.Items.Add(New ListItem(objCI.Fields("SiteName").Value, objCI.Fields("SiteID").Value))
                            objCI.MoveNext()
                        Loop
                    End If
                    objCI.Close()
                    EA = Nothing
                End If
            End If
        End If
        If Not IsNothing(Session("SoftwareOrganization")) Then
            ' Organization follows the same rebuild rule and keeps the saved name as item 0, the
            ' default selection.
            If Trim(Session("SoftwareOrganization")) <> Trim(Organization.SelectedItem.Text) Or Trim(Session("SoftwareOrganization")) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("SoftwareOrganization")) Then Organization.Items.Add(New ListItem(Session("SoftwareOrganization"), Session("SoftwareOrganization")))
                Organization.Items.Add(New ListItem("", ""))
                If Not IsNothing(SoftwareSite.SelectedItem) Then
                    If Trim(SoftwareSite.SelectedItem.Text) <> "" Then
                        EA = CreateObject("EasyAccess.biz")
                        ' Organizations are matched by the trimmed name of the selected site.
                        objCI = EA.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(SoftwareSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objCI.EOF = False Then
                            Do While objCI.EOF = False
                                If Not IsDBNull(objCI.Fields("OrganizationName").Value) And Not IsDBNull(objCI.Fields("OrganizationID").Value) Then Organization.Items.Add(New ListItem(objCI.Fields("OrganizationName").Value, objCI.Fields("OrganizationID").Value))
                                objCI.MoveNext()
                            Loop
                        End If
                        objCI.Close()
                        EA = Nothing
                    End If
                End If
                ' Only when company, unit and site are all blank are the organizations with none
                ' of the three appended.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SoftwareSite.SelectedItem.Text) = "" Then
                    EA = CreateObject("EasyAccess.biz")
                    objCI = EA.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If objCI.EOF = False Then
                        Do While objCI.EOF = False
                            If Not IsDBNull(objCI.Fields("OrganizationName").Value) And Not IsDBNull(objCI.Fields("OrganizationID").Value) Then Organization.Items.Add(New ListItem(objCI.Fields("OrganizationName").Value, objCI.Fields("OrganizationID").Value))
                            objCI.MoveNext()
                        Loop
                    End If
                    objCI.Close()
                    EA = Nothing
                End If
                ' If a company or unit has a value but the site has none, the list is cut down to
                ' a single blank entry, which also removes the saved organization added above.
                If (BusinessUnit.SelectedItem.Value <> "" Or Company.SelectedItem.Value <> "") And SoftwareSite.SelectedItem.Value = "" Then
                    Organization.Items.Clear()
                    Organization.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
        If Not IsNothing(Session("SoftwareDepartment")) Then
            ' Department follows the same rebuild rule, keyed on its saved text.
            If Trim(Session("SoftwareDepartment")) <> Trim(Department.SelectedItem.Text) Or Trim(Session("SoftwareDepartment")) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session("SoftwareDepartment")) Then Department.Items.Add(New ListItem(Session("SoftwareDepartment"), Session("SoftwareDepartment")))
                Department.Items.Add(New ListItem("", ""))
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        EA = CreateObject("EasyAccess.biz")
                        ' Departments are matched by the trimmed name of the selected
                        ' organization.
                        objCI = EA.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objCI.EOF = False Then
                            Do While objCI.EOF = False
                                If Not IsDBNull(objCI.Fields("DepartmentName").Value) And Not IsDBNull(objCI.Fields("DepartmentID").Value) Then Department.Items.Add(New ListItem(objCI.Fields("DepartmentName").Value, objCI.Fields("DepartmentID").Value))
                                objCI.MoveNext()
                            Loop
                        End If
                        objCI.Close()
                        EA = Nothing
                    End If
                End If
                ' Departments with no company, unit, site or organization are appended only when
                ' all four selections are blank.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SoftwareSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    EA = CreateObject("EasyAccess.biz")
                    objCI = EA.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If objCI.EOF = False Then
                        Do While objCI.EOF = False
                            If Not IsDBNull(objCI.Fields("DepartmentName").Value) And Not IsDBNull(objCI.Fields("DepartmentID").Value) Then Department.Items.Add(New ListItem(objCI.Fields("DepartmentName").Value, objCI.Fields("DepartmentID").Value))
                            objCI.MoveNext()
                        Loop
                    End If
                    objCI.Close()
                    EA = Nothing
                End If
                ' A chosen company, unit or site with no organization value leaves only a blank
                ' department entry, discarding the saved department and anything loaded above.
                If (Company.SelectedItem.Value <> "" Or BusinessUnit.SelectedItem.Value <> "" Or SoftwareSite.SelectedItem.Value <> "") And Organization.SelectedItem.Value = "" Then
                    Department.Items.Clear()
                    Department.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
' Both normal completion and a trapped error arrive here, and nothing further is done before the
' method returns.
ErrHandler:
    End Sub
End Class
