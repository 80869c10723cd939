' Resets the software schedule page to an empty form and starts the two-step delete confirmation.
' Clear_Info blanks the text boxes and the first entry of the fixed dropdowns. It rebuilds the
' Company, BusinessUnit, ScheduleSite, Organization, Department and AssignedTo lists from the
' EasyAccess.biz object, passing the session's login type, login ID and session ID on each call.
' It then drops the highlighted schedule and returns the grid to page 0. RemoveSchedule_Click
' relies on DBID being empty when no schedule is selected, and Clear_Info puts the buttons back
' after a confirmation.
Imports System.Diagnostics.FileVersionInfo
Imports System.Web.UI.WebControls

Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

    '#########################################################################################################################
    '# ASPX Name             :   SoftwareSchedule.aspx
    '# ASPX State            :   Dev
    '# Created               :   04/23/08
    '#########################################################################################################################

    '#########################################################################################################################
    '# Declaration of all global ASP objects
    '#########################################################################################################################

    Private Sub Clear_Info()
        ' When session Tracing is "False", any runtime error jumps to sapError and the rest of the
        ' reset is skipped without a message, so later lists may stay half-built. Otherwise the
        ' error propagates.
        If Session("Tracing") = "False" Then On Error GoTo sapError
        '  Clear software schedule Information

        ScheduleType.Items(0).Text = ""
        ' Only entry 0 is overwritten and selected, and the other entries stay in place. Each of
        ' these lists must already hold at least one item, or Items(0) raises an error.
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
        ' An empty DBID is what RemoveSchedule_Click reads as "no schedule selected".
        DBID.Text = ""
        RemoveSchedule.Enabled = False
        ' Captions come from Application state under the session Language followed by " Delete"
        ' (with Language "EN" the key is "EN Delete"). Resetting the caption undoes the "Are you
        ' sure?" prompt.
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        SaveSchedule.Text = Application(Session("Language") & " Save")
        RemoveSchedule.Enabled = False
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        Dim rs As New ADODB.Recordset
        Dim objBizTemplate As Object

        '  *****************************************************************
        '  Load Company Dropdown with all Companies


        Company.Items.Clear()

        ' The blank first entry, with an empty value, means no company is preselected after the
        ' reset.
        Company.Items.Add(New ListItem("", ""))

        objBizTemplate = CreateObject("EasyAccess.biz")
        ' The filter "1=1" matches every company, and the rows come back ordered by CompanyName.
        ' Each row becomes an item with the name as text and the ID as value.
        rs = objBizTemplate.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Do While Not rs.EOF
            Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
            rs.MoveNext()
        Loop
        rs.Close()
        objBizTemplate = Nothing

        '  *****************************************************************

        '  Load BusinessUnit Dropdown with all Business Units 
        '  with No Company specified
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        ' The placeholder gets value 0, the same value the queries below treat as "no parent".
        BusinessUnit.Items(0).Value = 0
        Dim nBusinessUnitCount As Integer = 0
        objBizTemplate = CreateObject("EasyAccess.biz")
        ' No company is selected after the reset, so only units whose CompanyID is 0 or null are
        ' listed.
        rs = objBizTemplate.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do Until rs.EOF
                ' Rows with a null name are skipped. The counter holds the index of the item just
                ' added and starts at 1 because the placeholder sits at 0. For example, with rows
                ' A, null, B the items are placeholder(0), A(1), B(2).
                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                    nBusinessUnitCount = nBusinessUnitCount + 1
                    BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(nBusinessUnitCount).Text = rs.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(nBusinessUnitCount).Value = rs.Fields("BusinessUnitID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objBizTemplate = Nothing
        ' Loads one Item in BusinessUnits if the query result is empty
        If BusinessUnit.Items.Count < 1 Then BusinessUnit.Items.Add(New ListItem(" ", 0))

        '  *****************************************************************

        '  Load ScheduleSite Dropdown with Sites associated with no business 
        '  unit and no company
        ScheduleSite.Items.Clear()
        ScheduleSite.Items.Add(" ")
        ScheduleSite.Items(0).Text = " "
        ScheduleSite.Items(0).Value = 0

        Dim nSiteCount As Integer = 0
        objBizTemplate = CreateObject("EasyAccess.biz")
        ' Sites are limited to those tied to neither a business unit nor a company, matching the
        ' empty selections above.
        rs = objBizTemplate.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do Until rs.EOF
                ' Same indexing as the business unit loop: null names are skipped and nSiteCount
                ' tracks the new item's position after the placeholder.
                If Not IsDBNull(rs.Fields("SiteName").Value) Then
                    nSiteCount = nSiteCount + 1
                    ScheduleSite.Items.Add(rs.Fields("SiteName").Value)
                    ScheduleSite.Items(nSiteCount).Text = rs.Fields("SiteName").Value
                    ScheduleSite.Items(nSiteCount).Value = rs.Fields("SiteID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objBizTemplate = Nothing
        ' Loads one Item in Sites if the query result is empty
        If ScheduleSite.Items.Count < 1 Then ScheduleSite.Items.Add(New ListItem(" ", 0))

        '  *****************************************************************

        '  Load Organizations Dropdown with Organizations assoicated with no
        '  Site, no Business Unit and no Company
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        Dim norgCount As Integer = 0
        objBizTemplate = CreateObject("EasyAccess.biz")
        ' Organizations must have no site, business unit or company, which follows the hierarchy
        ' down one more level.
        rs = objBizTemplate.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do Until rs.EOF
                ' norgCount starts at 0 so the first added organization lands at index 1, after
                ' the placeholder.
                If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                    norgCount = norgCount + 1
                    Organization.Items.Add(rs.Fields("OrganizationName").Value)
                    Organization.Items(norgCount).Text = rs.Fields("OrganizationName").Value
                    Organization.Items(norgCount).Value = rs.Fields("OrganizationID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objBizTemplate = Nothing
        ' Loads one Item in Organization if the query result is empty
        If Organization.Items.Count < 1 Then Organization.Items.Add(New ListItem(" ", 0))

        '  *****************************************************************

        '  Load Departments Dropdown with Departments assoicated with no Site,no
        '  Business Unit, no Company nor Organization
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        Dim ndeptCount As Integer = 0

        objBizTemplate = CreateObject("EasyAccess.biz")
        ' Departments are filtered on all four parent levels being 0 or null, so only unattached
        ' departments appear.
        rs = objBizTemplate.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do Until rs.EOF
                ' Rows without a name are left out, and ndeptCount keeps Items(ndeptCount)
                ' pointing at the department just added.
                If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                    ndeptCount = ndeptCount + 1
                    Department.Items.Add(rs.Fields("DepartmentName").Value)
                    Department.Items(ndeptCount).Text = rs.Fields("DepartmentName").Value
                    Department.Items(ndeptCount).Value = rs.Fields("DepartmentID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objBizTemplate = Nothing
        ' Loads one Item in Department if the query result is empty
        If Department.Items.Count < 1 Then Department.Items.Add(New ListItem(" ", 0))

        '  *****************************************************************

        AssignedTo.Items.Clear()
        ' The blank first entry lets AssignedTo show no contact by default.
        AssignedTo.Items.Add(" ")

        objBizTemplate = CreateObject("EasyAccess.biz")
        '  If logged as contact	then only load contact into AssignedTo list
        If Session("LoginType") = "Contact" Then
            ' A Contact login sees only itself. Single quotes in the login ID are doubled so it
            ' stays one SQL string literal; for example, ab'c becomes 'ab''c'.
            rs = objBizTemplate.getContactList("ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' Any other login type gets every contact, since "1=1" matches all rows.
            rs = objBizTemplate.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' The sort is applied to the returned recordset, so contacts are listed by ContactID
        ' whatever order the call returned them in.
        rs.Sort = "ContactID Asc"
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            ' A ListItem built from text alone uses that text as its value, so both are the
            ' ContactID.
            AssignedTo.Items.Add(New ListItem(rs.Fields("ContactID").Value))
            rs.MoveNext()
        Loop
        rs.Close()
        objBizTemplate = Nothing

        '  Reset the static variable, HighlightedSoftwareScheduleID
        Session.Remove("HighlightedSoftwareScheduleID")

        '  Reset the page index static variable
        Session.Remove("SoftwareSchedulePageIndex")
        ' The index is stored in session and on the grid, so the next bind shows the first page.
        Session.Add("SoftwareSchedulePageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
sapError:
    End Sub

    Private Sub RemoveSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSchedule.Click
        '  This procedure sets up the deletion of the selected software schedule.  The user must 
        '  confirm the deletion.

        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' The message is emitted as client-side VBScript that shows a MsgBox when the page
            ' renders. The text and title come from Application and Session.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Schedule to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' This is step one of the confirmation. The delete button shows the prompt and is locked
        ' while Yes and No are enabled, and Clear_Info restores the caption and disables Yes and
        ' No.
        RemoveSchedule.Text = Application(Session("Language") & " Are you sure?")
        RemoveSchedule.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

End Class
