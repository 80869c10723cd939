' Rebuilds the schedule form after a return from a child window by pushing values held in session
' back into its text boxes and drop-down lists. Plain fields are copied back first. Then the five
' location lists, from company down to department, are each rebuilt when the stored choice differs
' from what the list shows; below company, a blank stored choice also triggers a rebuild. These
' rebuilds must run top-down, because each child list is queried by the text or value now selected
' in its parent list, which an earlier block may just have replaced. List rows come from the
' late-bound EAget call of an EasyAccess.biz object as an ADODB recordset read to EOF, and once
' the handler is set, a runtime error is logged, saved in session and turned into a redirect to
' the shared error page.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Biz.SharedFunctions
Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A selection can only be restored if the list already holds an item with the stored value, so
    ''' the drop-down lists must be filled before this runs; the rebuild blocks below handle only
    ''' the location lists.
    ''' </summary>
    Private Sub RestoreDirtyData()
        '
        'Check for tracing
        '
        If Session("Tracing") = "False" Then On Error GoTo HandleError
        'Restore all dirty data from session variables in case of a return from a child window
        '
        If Not IsNothing(Session("SoftwareSchedule_ScheduleType_Text")) Then ScheduleType.SelectedIndex = ScheduleType.Items.IndexOf(ScheduleType.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleType_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Name")) Then Name.Text = CStr(Session("SoftwareSchedule_Name"))
        If Not IsNothing(Session("SoftwareSchedule_Description")) Then Description.Text = CStr(Session("SoftwareSchedule_Description"))
        If Not IsNothing(Session("SoftwareSchedule_Class_Text")) Then ScheduleClass.SelectedIndex = ScheduleClass.Items.IndexOf(ScheduleClass.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleClass_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Type_Text")) Then ScheduleType.SelectedIndex = ScheduleType.Items.IndexOf(ScheduleType.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleType_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Frequency_Text")) Then Frequency.SelectedIndex = Frequency.Items.IndexOf(Frequency.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleFrequency_Value"))))
        If Not IsNothing(Session("SoftwareSchedulePeriod")) Then Period.Text = CStr(Session("SoftwareSchedule_Period"))
        If Not IsNothing(Session("SoftwareSchedule_Tier1_Text")) Then Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleTier1_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Tier2_Text")) Then Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleTier2_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Tier3_Text")) Then Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleTier3_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Tier4_Text")) Then Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleTier4_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Company_Text")) Then Company.SelectedIndex = Company.Items.IndexOf(Company.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleCompany_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_BusinessUnit_Text")) Then BusinessUnit.SelectedIndex = BusinessUnit.Items.IndexOf(BusinessUnit.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleBusinessUnit_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_ScheduleSite_Text")) Then ScheduleSite.SelectedIndex = ScheduleSite.Items.IndexOf(ScheduleSite.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleScheduleSite_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Organization_Text")) Then Organization.SelectedIndex = Organization.Items.IndexOf(Organization.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleOrganization_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Department_Text")) Then Department.SelectedIndex = Department.Items.IndexOf(Department.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleDepartment_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_AssignedTo_Text")) Then AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleAssignedTo_Value"))))
        If Not IsNothing(Session("SoftwareSchedule_Status_Text")) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(CStr(Session("SoftwareSchedule_ScheduleStatus_Value"))))
        ' Dates and durations go back as the exact strings held in session, with no parsing or
        ' reformatting, so a text box shows whatever was typed before the child window opened.
        If Not IsNothing(Session("SoftwareSchedule_ScheduleStartDate")) Then ScheduledStartDate.Text = CStr(Session("SoftwareSchedule_ScheduleStartDate"))
        If Not IsNothing(Session("SoftwareSchedule_ScheduleEndDate")) Then ScheduledEndDate.Text = CStr(Session("SoftwareSchedule_ScheduleEndDate"))
        If Not IsNothing(Session("SoftwareSchedule_ScheduleDuration")) Then ScheduledDuration.Text = CStr(Session("SoftwareSchedule_Duration"))
        If Not IsNothing(Session("SoftwareSchedule_ActualStartDate")) Then ActualStartDate.Text = CStr(Session("SoftwareSchedule_ActualStartDate"))
        If Not IsNothing(Session("SoftwareSchedule_ActualEndDate")) Then ActualEndDate.Text = CStr(Session("SoftwareSchedule_ActualEndDate"))
        If Not IsNothing(Session("SoftwareSchedule_ActualDuration")) Then ActualDuration.Text = CStr(Session("SoftwareSchedule_ActualDuration"))
        ' DBID and the submitter and modification fields are restored like any other text; nothing
        ' here checks them against the database.
        If Not IsNothing(Session("SoftwareSchedule_DBID")) Then DBID.Text = CStr(Session("SoftwareSchedule_DBID"))
        If Not IsNothing(Session("SoftwareSchedule_Submitter")) Then Submitter.Text = CStr(Session("SoftwareSchedule_Submitter"))
        If Not IsNothing(Session("SoftwareSchedule_SubmitDate")) Then SubmitDate.Text = CStr(Session("SoftwareSchedule_SubmitDate"))
        If Not IsNothing(Session("SoftwareSchedule_LastModifiedBy")) Then LastModifiedBy.Text = CStr(Session("SoftwareSchedule_LastModifiedBy"))
        If Not IsNothing(Session("SoftwareSchedule_LastModifiedDate")) Then LastModifiedDate.Text = CStr(Session("SoftwareSchedule_LastModifiedDate"))
        ' obj is late-bound, so the EAget and EAGet spellings below resolve to the same method at
        ' run time, since Visual Basic late binding ignores case.
        Dim obj As Object
        Dim rsTemp As New ADODB.Recordset
        Dim rs As New ADODB.Recordset
        '
        'If the dirty data is a company not currently in the list, then build out the list again starting with the dirty company
        '
        If Not IsNothing(Session("SoftwareScheduleCompany")) Then
            ' Unlike the lower levels, this test does not trim, and it does not rebuild when the
            ' stored company is blank.
            If Session("SoftwareScheduleCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                If Not IsNothing(Session("SoftwareScheduleCompany")) Then
                    ' The restored company goes in at index 0 with its name as both text and
                    ' value. Code that reads this item's value therefore gets a name, not a
                    ' numeric ID.
                    Company.Items.Add(New ListItem(CStr(Session("SoftwareScheduleCompany")), CStr(Session("SoftwareScheduleCompany"))))
                End If
                ' The blank entry always follows the restored item, so the list always offers an
                ' empty choice.
                Company.Items.Add(New ListItem("", ""))
                obj = CreateObject("EasyAccess.biz")
                ' The filter "1=1" matches every row, so all companies are loaded, ordered by
                ' name. The login type, login ID and session ID are passed with every EAget call
                ' in this method.
                rs = obj.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    Do While Not rs.EOF
                        ' Rows from the database carry the CompanyID as their value. The same
                        ' company can therefore appear twice: once at the top keyed by name and
                        ' once further down keyed by ID.
                        Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                        rs.MoveNext()
                    Loop
                End If
                ' Each recordset is closed as soon as its rows are copied, before rs is reused by
                ' the next block.
                rs.Close()
                obj = Nothing

            End If
        End If
        '
        'If the dirty data is a business unit not currently in the list, then build out the list again starting with the dirty business unit
        '
        If Not IsNothing(Session("SoftwareScheduleBusinessUnit")) Then
            ' Both sides are trimmed. A stored " Sales " against a selected "Sales" compares equal
            ' and keeps the list. A stored value of "" or "   " always forces a rebuild, whatever
            ' is selected.
            If Trim(CStr(Session("SoftwareScheduleBusinessUnit"))) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(CStr(Session("SoftwareScheduleBusinessUnit"))) = "" Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("SoftwareScheduleBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(CStr(Session("SoftwareScheduleBusinessUnit")), CStr(Session("SoftwareScheduleBusinessUnit"))))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        obj = CreateObject("EasyAccess.biz")
                        ' Units are matched by company name text, not ID. Single quotes are
                        ' doubled for the filter, so Smith's Co becomes CompanyName = 'Smith''s
                        ' Co'.
                        rs = obj.EAGet("BusinessUnit", "BusinessUnitName, BusinessUnitID", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                ' Rows with a null name or ID are skipped, so every added item has
                                ' non-null text and value for CStr.
                                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) And Not IsDBNull(rs.Fields("BusinessUnitID").Value) Then
                                    BusinessUnit.Items.Add(New ListItem(CStr(rs.Fields("BusinessUnitName").Value), CStr(rs.Fields("BusinessUnitID").Value)))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        obj = Nothing
                    End If
                End If
                ' This branch loads units that belong to no company (ID 0 or null). It runs only
                ' for a company item whose value and text are blank, as the blank entry added
                ' above has.
                If Company.SelectedItem.Value = "" Then
                    If Trim(Company.SelectedItem.Text) = "" Then
                        obj = CreateObject("EasyAccess.biz")
                        rs = obj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) And Not IsDBNull(rs.Fields("BusinessUnitID").Value) Then
                                    BusinessUnit.Items.Add(New ListItem(CStr(rs.Fields("BusinessUnitName").Value), CStr(rs.Fields("BusinessUnitID").Value)))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        obj = Nothing
                    End If
                End If
            End If
        End If
        '
        'If the dirty data is a site not currently in the list, then build out the list again starting with the dirty site
        '
        If Not IsNothing(Session("SoftwareScheduleSite")) Then
            ' Same rebuild rule as the business unit: a trimmed mismatch with the current
            ' selection, or a blank stored site.
            If Trim(CStr(Session("SoftwareScheduleSite"))) <> Trim(ScheduleSite.SelectedItem.Text) Or Trim(CStr(Session("SoftwareScheduleSite"))) = "" Then
                ScheduleSite.Items.Clear()
                If Not IsNothing(Session("SoftwareScheduleSite")) Then
                    ScheduleSite.Items.Add(New ListItem(CStr(Session("SoftwareScheduleSite")), CStr(Session("SoftwareScheduleSite"))))
                End If
                ScheduleSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        obj = CreateObject("EasyAccess.biz")
                        ' Sites are looked up by the selected business unit's name text, so this
                        ' block depends on the unit list just rebuilt above.
                        rs = obj.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                    ScheduleSite.Items.Add(New ListItem(CStr(rs.Fields("SiteName").Value), CStr(rs.Fields("SiteID").Value)))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        obj = Nothing
                    End If
                End If
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        If Not IsNothing(BusinessUnit.SelectedItem) Then
                            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                                ' A unit item with a value of "" but non-blank text causes the
                                ' list to be rebuilt from scratch. This drops the sites loaded by
                                ' name above and loads only sites tied to the company that have no
                                ' unit.
                                If BusinessUnit.SelectedItem.Value = "" Then
                                    ScheduleSite.Items.Clear()
                                    If Not IsNothing(Session("SoftwareScheduleSite")) Then
                                        ScheduleSite.Items.Add(New ListItem(CStr(Session("SoftwareScheduleSite")), CStr(Session("SoftwareScheduleSite"))))
                                    End If
                                    ScheduleSite.Items.Add(New ListItem("", ""))
                                    obj = CreateObject("EasyAccess.biz")
                                    ' Val turns the company item's value into a number. An ID
                                    ' value "12" gives CompanyID = 12, while a name value from the
                                    ' restored item, such as "Acme", gives 0.
                                    rs = obj.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & Val(Company.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                    If Not rs.EOF Then
                                        Do While Not rs.EOF
                                            If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                                ScheduleSite.Items.Add(New ListItem(CStr(rs.Fields("SiteName").Value), CStr(rs.Fields("SiteID").Value)))
                                            End If
                                            rs.MoveNext()
                                        Loop
                                    End If
                                    rs.Close()
                                    obj = Nothing
                                End If

                            End If
                        End If
                    End If
                End If
                ' With both company and unit blank, the name query above was skipped. The list
                ' then holds the stored site, the blank entry and the sites tied to no company and
                ' no unit, appended in that order.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    obj = CreateObject("EasyAccess.biz")
                    rs = obj.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                ScheduleSite.Items.Add(New ListItem(CStr(rs.Fields("SiteName").Value), CStr(rs.Fields("SiteID").Value)))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    obj = Nothing
                End If
            End If
        End If
        '
        'If the dirty data is an organization not currently in the list, then build out the list again starting with the dirty organization
        '
        If Not IsNothing(Session("SoftwareScheduleOrganization")) Then
            ' Same rebuild rule as the levels above, now keyed on the stored organization.
            If Trim(CStr(Session("SoftwareScheduleOrganization"))) <> Trim(Organization.SelectedItem.Text) Or Trim(CStr(Session("SoftwareScheduleOrganization"))) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("SoftwareScheduleOrganization")) Then
                    Organization.Items.Add(New ListItem(CStr(Session("SoftwareScheduleOrganization")), CStr(Session("SoftwareScheduleOrganization"))))
                End If
                Organization.Items.Add(New ListItem("", ""))
                If Not IsNothing(ScheduleSite.SelectedItem) Then
                    If Trim(ScheduleSite.SelectedItem.Text) <> "" Then
                        obj = CreateObject("EasyAccess.biz")
                        ' Organizations are looked up by the selected site's name text, with
                        ' quotes doubled in the same way as above.
                        rs = obj.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(ScheduleSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("OrganizationName").Value) And Not IsDBNull(rs.Fields("OrganizationID").Value) Then
                                    Organization.Items.Add(New ListItem(CStr(rs.Fields("OrganizationName").Value), CStr(rs.Fields("OrganizationID").Value)))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        obj = Nothing
                    End If
                End If
                ' Only when all three parent lists show blank text are organizations with no
                ' company, unit or site added. For example, a blank company with a chosen site
                ' skips this query.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" Then
                    obj = CreateObject("EasyAccess.biz")
                    rs = obj.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("OrganizationName").Value) And Not IsDBNull(rs.Fields("OrganizationID").Value) Then
                                Organization.Items.Add(New ListItem(CStr(rs.Fields("OrganizationName").Value), CStr(rs.Fields("OrganizationID").Value)))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    obj = Nothing
                End If
                ' With a company or unit value but no site value, the list is cut back to the
                ' blank entry alone. This also drops the restored organization, so no organization
                ' can be chosen without a site in these cases.
                If (BusinessUnit.SelectedItem.Value <> "" Or Company.SelectedItem.Value <> "") And ScheduleSite.SelectedItem.Value = "" Then
                    Organization.Items.Clear()
                    Organization.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
        '
        'If the dirty data is a department not currently in the list, then build out the list again starting with the dirty department
        '
        If Not IsNothing(Session("SoftwareScheduleDepartment")) Then
            ' Same rebuild rule, now keyed on the stored department.
            If Trim(CStr(Session("SoftwareScheduleDepartment"))) <> Trim(Department.SelectedItem.Text) Or Trim(CStr(Session("SoftwareScheduleDepartment"))) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session("SoftwareScheduleDepartment")) Then
                    Department.Items.Add(New ListItem(CStr(Session("SoftwareScheduleDepartment")), CStr(Session("SoftwareScheduleDepartment"))))
                End If
                Department.Items.Add(New ListItem("", ""))
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        obj = CreateObject("EasyAccess.biz")
                        ' Departments are looked up by the selected organization's name text, so
                        ' they follow whatever the organization block left selected.
                        rs = obj.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rs.EOF Then
                            Do While Not rs.EOF
                                If Not IsDBNull(rs.Fields("DepartmentName").Value) And Not IsDBNull(rs.Fields("DepartmentID").Value) Then
                                    Department.Items.Add(New ListItem(CStr(rs.Fields("DepartmentName").Value), CStr(rs.Fields("DepartmentID").Value)))
                                End If
                                rs.MoveNext()
                            Loop
                        End If
                        rs.Close()
                        obj = Nothing
                    End If
                End If
                ' All four parent texts must be blank before departments tied to no company, unit,
                ' site or organization are added.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    obj = CreateObject("EasyAccess.biz")
                    rs = obj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rs.EOF Then
                        Do While Not rs.EOF
                            If Not IsDBNull(rs.Fields("DepartmentName").Value) And Not IsDBNull(rs.Fields("DepartmentID").Value) Then
                                Department.Items.Add(New ListItem(CStr(rs.Fields("DepartmentName").Value), CStr(rs.Fields("DepartmentID").Value)))
                            End If
                            rs.MoveNext()
                        Loop
                    End If
                    rs.Close()
                    obj = Nothing
                End If
                ' This follows the organization rule one level down. Any company, unit or site
                ' value with a blank organization value cuts the list back to the single blank
                ' entry, which also removes the restored department.
                If (Company.SelectedItem.Value <> "" Or BusinessUnit.SelectedItem.Value <> "" Or ScheduleSite.SelectedItem.Value <> "") And Organization.SelectedItem.Value = "" Then
                    Department.Items.Clear()
                    Department.Items.Add(New ListItem("", ""))
                End If
            End If
        End If
        ' On success, control jumps past the handler straight to the shared cleanup.
        GoTo Cleanup
HandleError:
        ' InStr returns 0 when ".asp" is absent. Only then is the script path appended, directly
        ' with no separator, so a source already naming a page (".aspx" contains ".asp") is left
        ' as is.
        If InStr(Err.Source, ".asp") = 0 Then
            Err.Source = Err.Source & Request.ServerVariables("SCRIPT_NAME")
        End If
        Dim ErrClass As New biz.ErrorClass
        ' The error is logged with this page and method name along with Err's number, source and
        ' description, before anything is stored or redirected.
        ErrClass.WriteError("SoftwareSchedule_aspx", "RestoreDirtyData", Err.Number, Err.Source, Err.Description)
        ' Each field is URL-encoded before joining, so a "|" inside the source, description or
        ' referrer becomes %7c and cannot break the pipe-separated layout. The layout is source,
        ' description, an empty field, the action name, the referrer, then two empty fields.
        Session("MyError") = Server.UrlEncode(Err.Source) & "|" & Server.UrlEncode(Err.Description) & "||" & Server.UrlEncode("Response.Redirect") & "|" & Server.UrlEncode(Request.ServerVariables("HTTP_REFERER")) & "||"
        ' The redirect is skipped when the referrer is already the error page. In that case
        ' control falls through to Cleanup and the method returns normally.
        If InStr(Request.ServerVariables("HTTP_REFERER"), "ErrorPage.aspx") = 0 Then
            Response.Redirect("../../Shared/ErrorPage.aspx")
        End If
Cleanup:
        ' Runs on both the success path and the non-redirected error path, releasing the shared
        ' recordset reference.
        rs = Nothing
    End Sub

End Class
