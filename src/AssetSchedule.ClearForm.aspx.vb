' Resets the asset schedule page to an empty state and handles the first step of deleting a
' schedule. Clear_Info blanks every schedule field, selects the blank first entry of each fixed
' dropdown and disables deleting and its Yes/No confirmation. It then refills the Company,
' BusinessUnit, ScheduleSite, Organization, Department and AssignedTo lists through the
' EasyAccess.biz COM object, resets the paging, highlight and lock session keys, and redirects
' back to AssetSchedule.aspx. RemoveSchedule_Click only goes ahead when DBID holds a loaded record
' and the user has Asset Delete permission. It then turns the delete button into a confirmation
' prompt by enabling Yes and No.
Imports System.Web.UI.WebControls

Partial Class AssetSchedule
    Inherits System.Web.UI.Page

    ' Clear Form
    Private Sub Clear_Info()
        ' The error trap is armed only when Session("Tracing") is "False"; otherwise errors
        ' propagate. Any trapped error jumps to ErrorTrap at the end, which skips every remaining
        ' step, including the session resets and the redirect.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        '##### Schedule #####
        ScheduleType.Items(0).Text = ""
        ScheduleType.Items(0).Value = ""
        ScheduleType.SelectedIndex = 0
        Name.Text = ""
        Description.Text = ""
        ScheduleClass.Items(0).Text = ""
        ScheduleClass.Items(0).Value = ""
        ScheduleClass.SelectedIndex = 0
        Type.Items(0).Text = ""
        Type.Items(0).Value = ""
        Type.SelectedIndex = 0
        Frequency.Items(0).Text = ""
        Frequency.Items(0).Value = ""
        Frequency.SelectedIndex = 0
        Period.Text = ""
        Tier1.Items(0).Text = ""
        Tier1.Items(0).Value = ""
        Tier1.SelectedIndex = 0
        Tier2.Items(0).Text = ""
        Tier2.Items(0).Value = ""
        Tier2.SelectedIndex = 0
        Tier3.Items(0).Text = ""
        Tier3.Items(0).Value = ""
        Tier3.SelectedIndex = 0
        Tier4.Items(0).Text = ""
        Tier4.Items(0).Value = ""
        Tier4.SelectedIndex = 0
        ScheduledStartDate.Text = ""
        ScheduledEndDate.Text = ""
        ScheduledDuration.Text = ""
        ActualDuration.Text = ""
        ActualEndDate.Text = ""
        ActualStartDate.Text = ""
        Submitter.Text = ""
        SubmitDate.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        ' An empty DBID means no schedule is loaded, which RemoveSchedule_Click checks before
        ' allowing a delete.
        DBID.Text = ""

        ' Save Schedule
        SaveSchedule.Text = Application.Item(Session("Language") & " Save")

        ' Remove Schedule
        RemoveSchedule.Text = Application.Item(Session("Language") & " Delete")
        ' Delete stays disabled because the cleared form has no record to remove.
        RemoveSchedule.Enabled = False

        ' Yes No Buttons for Removing Schedule
        Yes.Enabled = False
        ' Yes and No stay off until RemoveSchedule_Click enables them as the delete confirmation.
        No.Enabled = False

        ' Initialize Objects    
        Dim lrsCompany As ADODB.Recordset = New ADODB.Recordset
        Dim lrsBusinessUnit As ADODB.Recordset
        Dim lrsOrganization As ADODB.Recordset
        Dim lrsDepartment As ADODB.Recordset
        Dim lrsScheduleSite As ADODB.Recordset
        Dim lrsAssignedTo As ADODB.Recordset
        Dim lobjBiz As Object

        '##### Get Company #####
        Company.Items.Clear()
        ' The blank Company entry has an empty value, while the lists below use a placeholder
        ' whose value is 0.
        Company.Items.Add(New ListItem("", ""))
        lobjBiz = CreateObject("EasyAccess.biz")
        ' The query uses a "1=1" filter, which matches every company, with a row cap of 99999 and
        ' sorting by name. It also passes the session's login type, login ID and session ID.
        lrsCompany = lobjBiz.EAGet("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not lrsCompany.EOF Then
            Do While Not lrsCompany.EOF
                Company.Items.Add(New ListItem(lrsCompany.Fields("CompanyName").Value, lrsCompany.Fields("CompanyID").Value))
                lrsCompany.MoveNext()
            Loop
        End If
        lrsCompany.Close()
        lobjBiz = Nothing

        '##### Get Business Unit  #####
        BusinessUnit.Items.Clear()
        ' Index 0 is the placeholder, so iBusinessUnitCount is the index of the item just added;
        ' the first record lands at index 1. Rows with a null name are skipped without advancing
        ' the counter, which keeps the index in step with the list.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        Dim iBusinessUnitCount As Integer = 0
        lobjBiz = CreateObject("EasyAccess.biz")
        ' Only business units with no company (CompanyID 0 or null) are listed, matching the empty
        ' Company selection.
        lrsBusinessUnit = lobjBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not lrsBusinessUnit.EOF Then
            lrsBusinessUnit.MoveFirst()
            Do While Not lrsBusinessUnit.EOF
                If Not IsDBNull(lrsBusinessUnit.Fields("BusinessUnitName").Value) Then
                    iBusinessUnitCount += 1
                    BusinessUnit.Items.Add(lrsBusinessUnit.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items.Item(iBusinessUnitCount).Text = lrsBusinessUnit.Fields("BusinessUnitName").Value
                    BusinessUnit.Items.Item(iBusinessUnitCount).Value = lrsBusinessUnit.Fields("BusinessUnitID").Value
                End If
                lrsBusinessUnit.MoveNext()
            Loop
        End If
        lrsBusinessUnit.Close()
        lobjBiz = Nothing
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        '##### Get Schedule Site  #####
        ScheduleSite.Items.Clear()
        ScheduleSite.Items.Add(" ")
        ScheduleSite.Items(0).Text = " "
        ScheduleSite.Items(0).Value = 0
        Dim iSiteCount As Integer = 0
        lobjBiz = CreateObject("EasyAccess.biz")
        ' Sites are limited to those with neither a business unit nor a company, following the
        ' same empty parent selections.
        lrsScheduleSite = lobjBiz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not lrsScheduleSite.EOF Then
            lrsScheduleSite.MoveFirst()
            Do While Not lrsScheduleSite.EOF
                If Not IsDBNull(lrsScheduleSite.Fields("SiteName").Value) Then
                    iSiteCount += 1
                    ScheduleSite.Items.Add(lrsScheduleSite.Fields("SiteName").Value)
                    ScheduleSite.Items.Item(iSiteCount).Text = lrsScheduleSite.Fields("SiteName").Value
                    ScheduleSite.Items.Item(iSiteCount).Value = lrsScheduleSite.Fields("SiteID").Value
                End If
                lrsScheduleSite.MoveNext()
            Loop
        End If
        lrsScheduleSite.Close()
        lobjBiz = Nothing
        If ScheduleSite.Items.Count < 1 Then
            ScheduleSite.Items.Add(New ListItem(" ", 0))
        End If

        '##### Get Organization #####
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        Dim iOrganizationCount As Integer = 0
        lobjBiz = CreateObject("EasyAccess.biz")
        ' Organizations are narrowed the same way, requiring no site, business unit or company.
        lrsOrganization = lobjBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not lrsOrganization.EOF Then
            lrsOrganization.MoveFirst()
            Do While Not lrsOrganization.EOF
                If Not IsDBNull(lrsOrganization.Fields("OrganizationName").Value) Then
                    iOrganizationCount += 1
                    Organization.Items.Add(lrsOrganization.Fields("OrganizationName").Value)
                    Organization.Items.Item(iOrganizationCount).Text = lrsOrganization.Fields("OrganizationName").Value
                    Organization.Items.Item(iOrganizationCount).Value = lrsOrganization.Fields("OrganizationID").Value
                End If
                lrsOrganization.MoveNext()
            Loop
        End If
        lrsOrganization.Close()
        lobjBiz = Nothing
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        '##### Get Department #####
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        Dim iDepartmentCount As Integer = 0
        lobjBiz = CreateObject("EasyAccess.biz")
        ' Departments must have no company, business unit, site or organization, the deepest level
        ' of the same cascade.
        lrsDepartment = lobjBiz.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not lrsDepartment.EOF Then
            lrsDepartment.MoveFirst()
            Do While Not lrsDepartment.EOF
                If Not IsDBNull(lrsDepartment.Fields("DepartmentName").Value) Then
                    iDepartmentCount += 1
                    Department.Items.Add(lrsDepartment.Fields("DepartmentName").Value)
                    Department.Items.Item(iDepartmentCount).Text = lrsDepartment.Fields("DepartmentName").Value
                    Department.Items.Item(iDepartmentCount).Value = lrsDepartment.Fields("DepartmentID").Value
                End If
                lrsDepartment.MoveNext()
            Loop
        End If
        lrsDepartment.Close()
        lobjBiz = Nothing
        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        '##### Get Assigned To  #####
        AssignedTo.Items.Clear()
        ' This placeholder's value equals its text " ", unlike the 0-valued placeholders above.
        AssignedTo.Items.Add(" ")
        lobjBiz = CreateObject("EasyAccess.biz")

        ' A Contact login sees only its own contact. Single quotes are doubled to keep the ID
        ' inside the SQL string literal, so O'Neil becomes O''Neil.
        If Session("LoginType") = "Contact" Then
            lrsAssignedTo = lobjBiz.getContactList("ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            lrsAssignedTo = lobjBiz.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' The recordset is sorted by ContactID before it is read, so the list appears in ID order.
        lrsAssignedTo.Sort = "ContactID Asc"
        If Not lrsAssignedTo.EOF Then lrsAssignedTo.MoveFirst()
        Do While Not lrsAssignedTo.EOF
            ' The item is built from text only, so its value is the same ContactID.
            AssignedTo.Items.Add(New ListItem(lrsAssignedTo.Fields("ContactID").Value))
            lrsAssignedTo.MoveNext()
        Loop
        lrsAssignedTo.Close()
        lobjBiz = Nothing

        Session.Remove("HighlightedAssetScheduleID")
        Session.Remove("AssetSchedulePageIndex")
        ' The page index goes back to 0 and the highlight and record lock are dropped, so the
        ' reloaded page starts at the first page with nothing selected.
        Session.Add("AssetSchedulePageIndex", 0)
        Session.Remove("RecordLockAssetScheduleID")
        ' Redirecting makes the browser request the page again instead of posting back to the
        ' current state.
        Response.Redirect("AssetSchedule.aspx")
ErrorTrap:
    End Sub

    Private Sub RemoveSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSchedule.Click
        ' Check Record Selected for remove or Not Available
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' The label receives a client-side VBScript MsgBox. Its text is a localized
            ' Application entry and its title comes from Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Schedule to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            'Check Permission    
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have Asset Delete permission."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' The button is relabelled as the confirmation question and disabled so it cannot be
            ' pressed again, while Yes and No become the only way to carry out or cancel the
            ' delete.
            RemoveSchedule.Text = Application.Item(Session("Language") & " Are you sure?")
            RemoveSchedule.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If
    End Sub

End Class
