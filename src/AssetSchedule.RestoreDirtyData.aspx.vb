' Restores the asset schedule form from values kept in session state, then rebuilds the chained
' company, business unit, site, organization and department lists. Text boxes are copied straight
' from session keys, while list controls get their selection by matching a stored value against
' their items. Below company, each list is rebuilt when its session value differs from the current
' selection or is blank; company is rebuilt only when its session value differs. A rebuilt list
' starts with the session value, then a blank item, then rows fetched through the EasyAccess.biz
' business object, filtered by the selected text of the list above it. The levels must run from
' company down to department because each filter reads the selection the previous step left
' behind, and closing checks can shrink the organization and department lists to a single blank
' item.
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.IO.StringWriter
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Expects the page's list controls to be populated already: the cascade steps read
    ''' SelectedItem.Text on Company, BusinessUnit, ScheduleSite and Organization, and an empty list
    ''' there gives Nothing, so the property access raises an error.
    ''' </summary>
    Private Sub RestoreDirtyData()
        ' The handler is installed only when Session("Tracing") equals "False"; then any runtime
        ' error jumps to the label at the end and the sub returns quietly, keeping whatever was
        ' restored before the failure. With any other tracing setting, errors go up to the caller.
        If Session("Tracing") = "False" Then On Error GoTo AssetScheduleErrorHandler

        ' Presence is tested on the ..._Text key, but the selection comes from the ..._Value key.
        ' FindByValue gives Nothing when no item has that value, IndexOf then gives -1, and
        ' setting SelectedIndex to -1 leaves the list with no explicit selection.
        If IsNothing(Session("AssetSchedule_ScheduleType_Text")) = False Then
            ScheduleType.SelectedIndex = ScheduleType.Items.IndexOf(ScheduleType.Items.FindByValue(Session("AssetSchedule_ScheduleType_Value")))
        End If

        ' A missing session key leaves the text box unchanged; a present key overwrites whatever
        ' the box held.
        If IsNothing(Session("AssetSchedule_Name")) = False Then
            Name.Text = Session("AssetSchedule_Name")
        End If

        If IsNothing(Session("AssetSchedule_Description")) = False Then
            Description.Text = Session("AssetSchedule_Description")
        End If

        If IsNothing(Session("AssetSchedule_Class_Text")) = False Then
            ScheduleClass.SelectedIndex = ScheduleClass.Items.IndexOf(ScheduleClass.Items.FindByValue(Session("AssetSchedule_ScheduleClass_Value")))
        End If

        ' Gated by the ..._Type_Text key rather than ..._ScheduleType_Text, but it reads the same
        ' ..._ScheduleType_Value key as the first step, so when both run the selection is set
        ' twice to the same item.
        If IsNothing(Session("AssetSchedule_Type_Text")) = False Then
            ScheduleType.SelectedIndex = ScheduleType.Items.IndexOf(ScheduleType.Items.FindByValue(Session("AssetSchedule_ScheduleType_Value")))
        End If

        ' Frequency, the four tiers and status all follow the same pattern: they are gated by a
        ' ..._X_Text key and select by a ..._ScheduleX_Value key, so both keys must be present for
        ' a match.
        If IsNothing(Session("AssetSchedule_Frequency_Text")) = False Then
            Frequency.SelectedIndex = Frequency.Items.IndexOf(Frequency.Items.FindByValue(Session("AssetSchedule_ScheduleFrequency_Value")))
        End If

        If IsNothing(Session("AssetSchedule_Period")) = False Then
            Period.Text = Session("AssetSchedule_Period")
        End If

        If IsNothing(Session("AssetSchedule_Tier1_Text")) = False Then
            Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(Session("AssetSchedule_ScheduleTier1_Value")))
        End If

        If IsNothing(Session("AssetSchedule_Tier2_Text")) = False Then
            Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(Session("AssetSchedule_ScheduleTier2_Value")))
        End If

        If IsNothing(Session("AssetSchedule_Tier3_Text")) = False Then
            Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(Session("AssetSchedule_ScheduleTier3_Value")))
        End If

        If IsNothing(Session("AssetSchedule_Tier4_Text")) = False Then
            Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(Session("AssetSchedule_ScheduleTier4_Value")))
        End If

        If IsNothing(Session("AssetSchedule_Status_Text")) = False Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("AssetSchedule_ScheduleStatus_Value")))
        End If

        ' Dates and durations come back as the raw text stored in session with no parsing, so they
        ' show in whatever format they were saved.
        If IsNothing(Session("AssetSchedule_ScheduleStartDate")) = False Then
            ScheduledStartDate.Text = Session("AssetSchedule_ScheduleStartDate")
        End If

        If IsNothing(Session("AssetSchedule_ScheduleEndDate")) = False Then
            ScheduledEndDate.Text = Session("AssetSchedule_ScheduleEndDate")
        End If

        If IsNothing(Session("AssetSchedule_ScheduledDuration")) = False Then
            ScheduledDuration.Text = Session("AssetSchedule_ScheduledDuration")
        End If

        If IsNothing(Session("AssetSchedule_ActualStartDate")) = False Then
            ActualStartDate.Text = Session("AssetSchedule_ActualStartDate")
        End If

        If IsNothing(Session("AssetSchedule_ActualEndDate")) = False Then
            ActualEndDate.Text = Session("AssetSchedule_ActualEndDate")
        End If

        If IsNothing(Session("AssetSchedule_ActualDuration")) = False Then
            ActualDuration.Text = Session("AssetSchedule_ActualDuration")
        End If

        ' DBID and the audit fields are restored the same way; nothing here checks them against
        ' the database.
        If IsNothing(Session("AssetSchedule_DBID")) = False Then
            DBID.Text = Session("AssetSchedule_DBID")
        End If

        If IsNothing(Session("AssetSchedule_Submitter")) = False Then
            Submitter.Text = Session("AssetSchedule_Submitter")
        End If

        If IsNothing(Session("AssetSchedule_SubmitDate")) = False Then
            SubmitDate.Text = Session("AssetSchedule_SubmitDate")
        End If

        If IsNothing(Session("AssetSchedule_LastModifiedBy")) = False Then
            LastModifiedBy.Text = Session("AssetSchedule_LastModifiedBy")
        End If

        If IsNothing(Session("AssetSchedule_LastModifiedDate")) = False Then
            LastModifiedDate.Text = Session("AssetSchedule_LastModifiedDate")
        End If

        ' For each query below, a new late-bound business object is created, and its reference is
        ' dropped afterwards. myADOR1 is replaced by the recordset each EAGet call returns.
        Dim bizObject As Object
        Dim myADOR As New ADODB.Recordset
        Dim myADOR1 As New ADODB.Recordset

        ' Company is compared exactly, with no Trim: a session value "Acme " against a selected
        ' "Acme" counts as different and forces a rebuild.
        If IsNothing(Session("AssetScheduleCompany")) = False Then
            If Session("AssetScheduleCompany") <> Company.SelectedItem.Text Then

                Company.Items.Clear()
                If IsNothing(Session("AssetScheduleCompany")) = False Then
                    ' The session name goes in as both text and value, so the first company item
                    ' carries a name, not an ID, in its Value. Later steps that test or Val that
                    ' value see the name.
                    Company.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleCompany"), Session("AssetScheduleCompany")))
                End If

                ' The blank item lets the form hold no company; the later "no company" branches
                ' key on it.
                Company.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                bizObject = CreateObject("EasyAccess.biz")

                ' The "1=1" filter matches every row, so every company is listed. The login type,
                ' login ID and session ID are passed through on each fetch.
                myADOR1 = bizObject.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If myADOR1.EOF = False Then
                    While myADOR1.EOF = False
                        ' Each row adds its name as text and its ID as value. A restored company
                        ' name can therefore appear twice: once as the first item and once from
                        ' the fetch.
                        Company.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("CompanyName").Value, myADOR1.Fields("CompanyID").Value))
                        myADOR1.MoveNext()
                    End While
                End If

                myADOR1.Close()

                bizObject = Nothing

            End If
        End If

        If IsNothing(Session("AssetScheduleBusinessUnit")) = False Then
            ' Both sides are trimmed. A blank stored value always forces a rebuild, even when the
            ' list already shows blank.
            If Trim(Session("AssetScheduleBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("AssetScheduleBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()

                If IsNothing(Session("AssetScheduleBusinessUnit")) = False Then
                    BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleBusinessUnit"), Session("AssetScheduleBusinessUnit")))
                End If

                BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                ' The filter uses the company's text rather than its value, because after a
                ' rebuild the first company item holds a name in both.
                If IsNothing(Company.SelectedItem) = False Then
                    If Trim(Company.SelectedItem.Text) <> "" Then

                        bizObject = CreateObject("EasyAccess.biz")

                        ' Single quotes are doubled to keep the name inside the SQL literal: a
                        ' company A'B becomes CompanyName = 'A''B'.
                        myADOR1 = bizObject.EAGet("BusinessUnit", "BusinessUnitName, BusinessUnitID", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If myADOR1.EOF = False Then
                            While myADOR1.EOF = False
                                ' Rows whose name or ID is null are skipped, so the list holds
                                ' only items with both parts.
                                If IsDBNull(myADOR1.Fields("BusinessUnitName").Value) = False And IsDBNull(myADOR1.Fields("BusinessUnitID").Value) = False Then
                                    BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("BusinessUnitName").Value, myADOR1.Fields("BusinessUnitID").Value))
                                End If
                                myADOR1.MoveNext()
                            End While
                        End If

                        myADOR1.Close()

                        bizObject = Nothing

                    End If
                End If

                ' A company with no value and no text adds the business units that belong to no
                ' company, meaning CompanyID is 0 or null.
                If Company.SelectedItem.Value = "" Then
                    ' The restored company item carries its name as value, so this branch runs
                    ' only when the selected company has both an empty value and empty text. These
                    ' rows are appended after any fetched by name.
                    If Trim(Company.SelectedItem.Text) = "" Then

                        bizObject = CreateObject("EasyAccess.biz")
                        myADOR1 = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If myADOR1.EOF = False Then
                            While myADOR1.EOF = False
                                If IsDBNull(myADOR1.Fields("BusinessUnitName").Value) = False And IsDBNull(myADOR1.Fields("BusinessUnitID").Value) = False Then
                                    BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("BusinessUnitName").Value, myADOR1.Fields("BusinessUnitID").Value))
                                End If
                                myADOR1.MoveNext()
                            End While
                        End If

                        myADOR1.Close()

                        bizObject = Nothing

                    End If

                End If

            End If
        End If

        If IsNothing(Session("AssetScheduleSite")) = False Then
            ' The site list follows the same rebuild rule as business unit, keyed on the trimmed
            ' session value.
            If Trim(Session("AssetScheduleSite")) <> Trim(ScheduleSite.SelectedItem.Text) Or Trim(Session("AssetScheduleSite")) = "" Then
                ScheduleSite.Items.Clear()

                If IsNothing(Session("AssetScheduleSite")) = False Then
                    ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleSite"), Session("AssetScheduleSite")))
                End If

                ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                If IsNothing(BusinessUnit.SelectedItem) = False Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then

                        bizObject = CreateObject("EasyAccess.biz")

                        ' Sites are filtered by the selected business unit's name, with quotes
                        ' doubled as for the company filter.
                        myADOR1 = bizObject.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If myADOR1.EOF = False Then
                            While myADOR1.EOF = False
                                If IsDBNull(myADOR1.Fields("SiteName").Value) = False And IsDBNull(myADOR1.Fields("SiteID").Value) = False Then
                                    ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("SiteName").Value, myADOR1.Fields("SiteID").Value))
                                End If
                                myADOR1.MoveNext()
                            End While
                        End If

                        myADOR1.Close()

                        bizObject = Nothing

                    End If
                End If

                ' When company and business unit both have text but the business unit's value is
                ' empty, the site list built above is thrown away. It is rebuilt with the session
                ' site, a blank item, and that company's sites that have no business unit.
                If IsNothing(Company.SelectedItem) = False Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        If IsNothing(BusinessUnit.SelectedItem) = False Then
                            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                                If BusinessUnit.SelectedItem.Value = "" Then

                                    ScheduleSite.Items.Clear()

                                    If IsNothing(Session("AssetScheduleSite")) = False Then
                                        ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleSite"), Session("AssetScheduleSite")))
                                    End If

                                    ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                                    bizObject = CreateObject("EasyAccess.biz")
                                    ' Val turns the company value into a number for the filter. A
                                    ' value of "42" gives CompanyID = 42, while a restored name
                                    ' such as "Acme" gives 0.
                                    myADOR1 = bizObject.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & Val(Company.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                                    If myADOR1.EOF = False Then
                                        While myADOR1.EOF = False
                                            If IsDBNull(myADOR1.Fields("SiteName").Value) = False And IsDBNull(myADOR1.Fields("SiteID").Value) = False Then
                                                ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("SiteName").Value, myADOR1.Fields("SiteID").Value))
                                            End If
                                            myADOR1.MoveNext()
                                        End While
                                    End If

                                    myADOR1.Close()

                                    bizObject = Nothing

                                End If
                            End If
                        End If
                    End If
                End If

                ' This runs in addition to the steps above. When company and business unit text
                ' are both blank, the step at 216 was skipped, so the list becomes session site,
                ' blank, then the sites tied to neither.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    myADOR1 = bizObject.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If myADOR1.EOF = False Then
                        While myADOR1.EOF = False
                            If IsDBNull(myADOR1.Fields("SiteName").Value) = False And IsDBNull(myADOR1.Fields("SiteID").Value) = False Then
                                ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("SiteName").Value, myADOR1.Fields("SiteID").Value))
                            End If
                            myADOR1.MoveNext()
                        End While
                    End If

                    myADOR1.Close()

                    bizObject = Nothing

                End If

            End If
        End If

        If IsNothing(Session("AssetScheduleOrganization")) = False Then
            ' The organization list follows the same rebuild rule, keyed on the trimmed session
            ' organization.
            If Trim(Session("AssetScheduleOrganization")) <> Trim(Organization.SelectedItem.Text) Or Trim(Session("AssetScheduleOrganization")) = "" Then

                Organization.Items.Clear()

                If IsNothing(Session("AssetScheduleOrganization")) = False Then
                    Organization.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleOrganization"), Session("AssetScheduleOrganization")))
                End If

                Organization.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                If IsNothing(ScheduleSite.SelectedItem) = False Then
                    If Trim(ScheduleSite.SelectedItem.Text) <> "" Then

                        bizObject = CreateObject("EasyAccess.biz")

                        ' Organizations are filtered by the selected site's name.
                        myADOR1 = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(ScheduleSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If myADOR1.EOF = False Then
                            While myADOR1.EOF = False
                                If IsDBNull(myADOR1.Fields("OrganizationName").Value) = False And IsDBNull(myADOR1.Fields("OrganizationID").Value) = False Then
                                    Organization.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("OrganizationName").Value, myADOR1.Fields("OrganizationID").Value))
                                End If
                                myADOR1.MoveNext()
                            End While
                        End If

                        myADOR1.Close()

                        bizObject = Nothing

                    End If
                End If

                ' When company, business unit and site are all blank, the organizations assigned
                ' to none of them are appended.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" Then

                    bizObject = CreateObject("EasyAccess.biz")
                    myADOR1 = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)


                    If myADOR1.EOF = False Then
                        While myADOR1.EOF = False
                            If IsDBNull(myADOR1.Fields("OrganizationName").Value) = False And IsDBNull(myADOR1.Fields("OrganizationID").Value) = False Then
                                Organization.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("OrganizationName").Value, myADOR1.Fields("OrganizationID").Value))
                            End If
                            myADOR1.MoveNext()
                        End While
                    End If

                    myADOR1.Close()

                    bizObject = Nothing

                End If

                ' Example: company value "Acme" (non-empty) and site value "" make the condition
                ' true, so the organization list is cut to a lone blank, dropping the restored
                ' session organization and any fetched rows. The same happens when the business
                ' unit value is empty and the site value is empty.
                If (BusinessUnit.SelectedItem.Value = "" Or Company.SelectedItem.Value <> "") And ScheduleSite.SelectedItem.Value = "" Then
                    Organization.Items.Clear()
                    Organization.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
                End If

            End If
        End If

        If IsNothing(Session("AssetScheduleDepartment")) = False Then
            ' The department list follows the same rebuild rule, keyed on the trimmed session
            ' department.
            If Trim(Session("AssetScheduleDepartment")) <> Trim(Department.SelectedItem.Text) Or Trim(Session("AssetScheduleDepartment")) = "" Then
                Department.Items.Clear()

                If IsNothing(Session("AssetScheduleDepartment")) = False Then
                    Department.Items.Add(New System.Web.UI.WebControls.ListItem(Session("AssetScheduleDepartment"), Session("AssetScheduleDepartment")))
                End If

                Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                If IsNothing(Organization.SelectedItem) = False Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then

                        bizObject = CreateObject("EasyAccess.biz")

                        ' Departments are filtered by the selected organization's name.
                        myADOR1 = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If myADOR1.EOF = False Then
                            While myADOR1.EOF = False
                                If IsDBNull(myADOR1.Fields("DepartmentName").Value) = False And IsDBNull(myADOR1.Fields("DepartmentID").Value) = False Then
                                    Department.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("DepartmentName").Value, myADOR1.Fields("DepartmentID").Value))
                                End If
                                myADOR1.MoveNext()
                            End While
                        End If

                        myADOR1.Close()

                        bizObject = Nothing

                    End If
                End If

                ' Only when all four parents are blank are the departments with no company,
                ' business unit, site or organization appended.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    myADOR1 = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If myADOR1.EOF = False Then
                        While myADOR1.EOF = False
                            If IsDBNull(myADOR1.Fields("DepartmentName").Value) = False And IsDBNull(myADOR1.Fields("DepartmentID").Value) = False Then
                                Department.Items.Add(New System.Web.UI.WebControls.ListItem(myADOR1.Fields("DepartmentName").Value, myADOR1.Fields("DepartmentID").Value))
                            End If
                            myADOR1.MoveNext()
                        End While
                    End If

                    myADOR1.Close()

                    bizObject = Nothing

                End If

                ' Example: business unit value "7" with organization value "" leaves the
                ' department list as a single blank item, whatever was restored or fetched above.
                ' The check reads the organization selection left by the step at 352.
                If (Company.SelectedItem.Value <> "" Or BusinessUnit.SelectedItem.Value <> "" Or ScheduleSite.SelectedItem.Value <> "") And Organization.SelectedItem.Value = "" Then
                    Department.Items.Clear()
                    Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
                End If
            End If
        End If

' This label is reached by falling off the end of the restore and by any error while the handler
' is active. Nothing follows it, so an error ends the sub with no message.
AssetScheduleErrorHandler:

    End Sub

End Class
