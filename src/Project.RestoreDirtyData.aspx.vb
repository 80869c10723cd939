' Restores the project form from values saved in session state, so that a page shown again keeps
' what the user had entered. Plain fields are copied back into text boxes, and list fields are
' selected by matching the saved value. The Company, BusinessUnit, Site, Organization and
' Department lists are then rebuilt in that order through EasyAccess.biz EAget calls. Each one's
' filter grows from the item selected in the list above it, carried in one shared sql string, so
' the blocks must run in this order.
Imports System.Drawing.Color
Imports System.data
Imports System.data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Partial Class Project
    Inherits System.Web.UI.Page

    Private Sub RestoreDirtyData()
        ' Only when Tracing holds exactly the string "False" does a runtime error jump to L0,
        ' leaving every field after the failing one unrestored; with any other value the error
        ' reaches the caller.
        If Session.Item("Tracing") = "False" Then On Error GoTo L0
        If Not IsNothing(Session.Item("ProjectDBID")) Then DBID.Text = Session.Item("ProjectDBID")
        If Not IsNothing(Session.Item("ProjectName")) Then Name.Text = Session.Item("ProjectName")
        ' When the saved value is not in the list, FindByValue gives Nothing and IndexOf yields
        ' -1, so no saved entry is selected. The same holds for every list restored this way
        ' below.
        If Not IsNothing(Session.Item("ProjectStatus")) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session.Item("ProjectStatus")))
        If Not IsNothing(Session.Item("ProjectPriority")) Then Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session.Item("ProjectPriority")))
        If Not IsNothing(Session.Item("ProjectLocation")) Then Location.Text = Session.Item("ProjectLocation")
        If Not IsNothing(Session.Item("ProjectImpact")) Then Impact.SelectedIndex = Impact.Items.IndexOf(Impact.Items.FindByValue(Session.Item("ProjectImpact")))
        If Not IsNothing(Session.Item("ProjectSLA")) Then
            ' An empty SLA list first gets a blank entry so that a blank choice sits at index 0.
            ' For example, an empty list with saved "Gold" ends as "", "Gold", with index 1
            ' selected.
            If SLA.Items.Count < 1 Then
                SLA.Items.Add("")
            End If
            ' The stored SLA is appended when it is not already in the list and then selected, so
            ' it shows even when it is not one of the loaded values.
            If SLA.Items.FindByValue(Session.Item("ProjectSLA")) Is Nothing Then SLA.Items.Add(Session.Item("ProjectSLA"))
            ' After the add above, FindByValue always finds the saved value, so this index is
            ' never -1.
            SLA.SelectedIndex = SLA.Items.IndexOf(SLA.Items.FindByValue(Session.Item("ProjectSLA")))
        End If
        If Not IsNothing(Session.Item("ProjectType")) Then ProjectType.SelectedIndex = ProjectType.Items.IndexOf(ProjectType.Items.FindByValue(Session.Item("ProjectType")))
        If Not IsNothing(Session.Item("ProjectComment")) Then Comment.Text = Session.Item("ProjectComment")
        If Not IsNothing(Session.Item("ProjectOwner")) Then Owner.SelectedIndex = Owner.Items.IndexOf(Owner.Items.FindByValue(Session.Item("ProjectOwner")))
        If Not IsNothing(Session.Item("ProjectManager")) Then Manager.SelectedIndex = Manager.Items.IndexOf(Manager.Items.FindByValue(Session.Item("ProjectManager")))
        If Not IsNothing(Session.Item("ProjectSteeringCommitteeList")) Then SteeringCommitteeList.SelectedIndex = SteeringCommitteeList.Items.IndexOf(SteeringCommitteeList.Items.FindByValue(Session.Item("ProjectSteeringCommitteeList")))
        If Not IsNothing(Session.Item("ProjectProjectPlayerList")) Then ProjectPlayerList.SelectedIndex = ProjectPlayerList.Items.IndexOf(ProjectPlayerList.Items.FindByValue(Session.Item("ProjectProjectPlayerList")))
        If Not IsNothing(Session.Item("ProjectCommittee")) Then Committee.Text = Session.Item("ProjectCommittee")
        If Not IsNothing(Session.Item("ProjectProjectPlayer")) Then ProjectPlayer.Text = Session.Item("ProjectProjectPlayer")
        If Not IsNothing(Session.Item("ProjectProposedStart")) Then ProposedStart.Text = Session.Item("ProjectProposedStart")
        If Not IsNothing(Session.Item("ProjectActualStart")) Then ActualStart.Text = Session.Item("ProjectActualStart")
        If Not IsNothing(Session.Item("ProjectProposedEnd")) Then ProposedEnd.Text = Session.Item("ProjectProposedEnd")
        If Not IsNothing(Session.Item("ProjectActualEnd")) Then ActualEnd.Text = Session.Item("ProjectActualEnd")
        If Not IsNothing(Session.Item("ProjectDeadline")) Then Deadline.Text = Session.Item("ProjectDeadline")
        If Not IsNothing(Session.Item("ProjectAuditDate")) Then AuditDate.Text = Session.Item("ProjectAuditDate")
        If Not IsNothing(Session.Item("ProjectAssignedTo")) Then AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(Session.Item("ProjectAssignedTo")))
        If Not IsNothing(Session.Item("ProjectTier1")) Then Tier1.Text = Session.Item("ProjectTier1")
        If Not IsNothing(Session.Item("ProjectTier2")) Then Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(Session.Item("ProjectTier2")))
        If Not IsNothing(Session.Item("ProjectTier3")) Then Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(Session.Item("ProjectTier3")))
        If Not IsNothing(Session.Item("ProjectTier4")) Then Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(Session.Item("ProjectTier4")))

        ' cmbrs and obj are reused by each lookup block below, and every block closes the
        ' recordset and drops the object before the next one.
        Dim rs, cmbrs As ADODB.Recordset
        Dim obj As Object
        Dim sql As String
        rs = New ADODB.Recordset
        cmbrs = New ADODB.Recordset
        ' sql starts empty and is only ever extended by the later blocks. For example, if the
        ' BusinessUnit block is skipped, the Site query filters by business unit alone, with no
        ' company condition.
        sql = ""

        ' The company list is rebuilt only when the saved company differs from the text now
        ' selected. Company.SelectedItem must exist here, or reading its Text raises an error.
        If Not IsNothing(Session.Item("ProjectCompany")) AndAlso (Session.Item("ProjectCompany") <> Company.SelectedItem.Text) Then
            Company.Items.Clear()
            ' The saved company goes in first, with its name as both text and value, so it heads
            ' the list ahead of the blank entry and the loaded rows. The same name can therefore
            ' appear again further down, with its CompanyID as the value.
            If Not IsNothing(Session.Item("ProjectCompany")) Then Company.Items.Add(New ListItem(Session.Item("ProjectCompany"), Session.Item("ProjectCompany")))
            Company.Items.Add(New ListItem("", ""))

            obj = CreateObject("EasyAccess.biz")
            ' Each lookup in this method passes its arguments in this order: table, columns, a
            ' filter (here 1=1, which matches every row), 99999, the sort column, then login type,
            ' login ID and session ID.
            cmbrs = obj.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not cmbrs.EOF Then
                Do Until cmbrs.EOF
                    ' Only company entries use an ID as their value. Every other rebuilt list uses
                    ' the name as both text and value.
                    Company.Items.Add(New ListItem(cmbrs.Fields.Item("CompanyName").Value, cmbrs.Fields.Item("CompanyID").Value))
                    cmbrs.MoveNext()
                Loop
            End If
            cmbrs.Close()
            obj = Nothing
        End If

        If Not IsNothing(Session.Item("ProjectBusinessUnit")) Then
            ' Not applies only to the first comparison, so the list is rebuilt when the saved and
            ' selected texts differ after trimming, or when the saved text is blank. Saved "Sales"
            ' with "Sales" selected is left alone, while a saved "" always triggers a rebuild.
            If Not (Trim(Session.Item("ProjectBusinessUnit")) = Trim(BusinessUnit.SelectedItem.Text)) Or (Trim(Session.Item("ProjectBusinessUnit")) = "") Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session.Item("ProjectBusinessUnit")) Then BusinessUnit.Items.Add(New ListItem(Session.Item("ProjectBusinessUnit"), Session.Item("ProjectBusinessUnit")))
                BusinessUnit.Items.Add(New ListItem("", ""))

                ' The filter follows whatever Company item is selected at this point. Single
                ' quotes are doubled, so O'Neil becomes 'O''Neil'. A blank company instead selects
                ' rows whose CompanyID is 0 or null.
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        sql = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        sql = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If
                obj = CreateObject("EasyAccess.biz")
                cmbrs = obj.EAGet("BusinessUnit", "BusinessUnitName", sql, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not cmbrs.EOF Then
                    Do Until cmbrs.EOF
                        ' Rows with a null name are skipped so that no empty-text items are added
                        ' besides the deliberate blank entry.
                        If Not IsDBNull(cmbrs.Fields.Item("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(cmbrs.Fields.Item("BusinessUnitName").Value, cmbrs.Fields.Item("BusinessUnitName").Value))
                        cmbrs.MoveNext()
                    Loop
                End If
                cmbrs.Close()
                obj = Nothing
            End If
        End If

        If Not IsNothing(Session.Item("ProjectSite")) Then
            If Not (Trim(Session.Item("ProjectSite")) = Trim(SiteDropDown.SelectedItem.Text)) Or (Trim(Session.Item("ProjectSite")) = "") Then
                SiteDropDown.Items.Clear()
                If Not IsNothing(Session.Item("ProjectSite")) Then SiteDropDown.Items.Add(New ListItem(Session.Item("ProjectSite"), Session.Item("ProjectSite")))
                SiteDropDown.Items.Add(New ListItem("", ""))

                ' The business unit condition is joined with And to whatever the earlier block
                ' left in sql. For example, CompanyName = 'Acme' becomes CompanyName = 'Acme' And
                ' BusinessUnitName = 'Sales'. A blank business unit adds nothing.
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        If Len(sql) = 0 Then
                            sql = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sql = sql & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                obj = CreateObject("EasyAccess.biz")
                cmbrs = obj.EAGet("Site", "SiteName", sql, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not cmbrs.EOF Then
                    Do Until cmbrs.EOF
                        ' Rows with a null site name are skipped; both tests check the same field.
                        If Not IsDBNull(cmbrs.Fields.Item("SiteName").Value) And Not IsDBNull(cmbrs.Fields.Item("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(cmbrs.Fields.Item("SiteName").Value, cmbrs.Fields.Item("SiteName").Value))
                        cmbrs.MoveNext()
                    Loop
                End If
                cmbrs.Close()
                obj = Nothing
            End If
        End If

        If Not IsNothing(Session.Item("ProjectOrganization")) Then
            If Not (Trim(Session.Item("ProjectOrganization")) = Trim(Organization.SelectedItem.Text)) Or (Trim(Session.Item("ProjectOrganization")) = "") Then
                Organization.Items.Clear()
                If Not IsNothing(Session.Item("ProjectOrganization")) Then Organization.Items.Add(New ListItem(Session.Item("ProjectOrganization"), Session.Item("ProjectOrganization")))

                Organization.Items.Add(New ListItem("", ""))

                ' Same pattern for the selected site, so the Organization query can carry the
                ' company, business unit and site conditions together, for example CompanyName =
                ' 'Acme' And BusinessUnitName = 'Sales' And SiteName = 'North'.
                If Not IsNothing(SiteDropDown.SelectedItem) Then
                    If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                        If Len(sql) = 0 Then
                            sql = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sql = sql & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                obj = CreateObject("EasyAccess.biz")
                cmbrs = obj.EAGet("Organization", "OrganizationName", sql, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not cmbrs.EOF Then
                    Do Until cmbrs.EOF
                        If Not IsDBNull(cmbrs.Fields.Item("OrganizationName").Value) Then Organization.Items.Add(New ListItem(cmbrs.Fields.Item("OrganizationName").Value, cmbrs.Fields.Item("OrganizationName").Value))
                        cmbrs.MoveNext()
                    Loop
                End If
                cmbrs.Close()
                obj = Nothing
            End If
        End If

        If Not IsNothing(Session.Item("ProjectDepartment")) Then
            If Not (Trim(Session.Item("ProjectDepartment")) = Trim(Department.SelectedItem.Text)) Or (Trim(Session.Item("ProjectDepartment")) = "") Then
                Department.Items.Clear()
                If Not IsNothing(Session.Item("ProjectDepartment")) Then Department.Items.Add(New ListItem(Session.Item("ProjectDepartment"), Session.Item("ProjectDepartment")))

                Department.Items.Add(New ListItem("", ""))

                ' The Department filter can hold up to four joined conditions. Any level whose
                ' block was skipped, or whose selection was blank, contributes nothing.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(sql) = 0 Then
                            sql = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sql = sql & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                obj = CreateObject("EasyAccess.biz")
                cmbrs = obj.EAGet("Department", "DepartmentName", sql, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not cmbrs.EOF Then
                    Do Until cmbrs.EOF
                        If Not IsDBNull(cmbrs.Fields.Item("DepartmentName").Value) Then Department.Items.Add(New ListItem(cmbrs.Fields.Item("DepartmentName").Value, cmbrs.Fields.Item("DepartmentName").Value))
                        cmbrs.MoveNext()
                    Loop
                End If
                cmbrs.Close()
                obj = Nothing
            End If
        End If
' Reached at the normal end and by the error jump set at the top, so a failure in any lookup
' leaves the lists after it as they were.
L0:
    End Sub

End Class
