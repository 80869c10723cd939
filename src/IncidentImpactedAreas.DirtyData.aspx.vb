' Carries an incident impacted-area form's entries across requests through session state and
' rebuilds its dropdown lists from them. SaveDirtyData copies each selected list text and each
' text field into a session key named "IncidentImpactedArea" plus the field. RestoreDirtyData
' reads those same keys back. It rebuilds the Company, BusinessUnit, Site, Organization and
' Department lists in that order, because each list's query filter is built from the selection
' left by the lists before it. LoadToolTips is independent and only sets hover text.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.Mail

Partial Class IncidentImpactedAreas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets tooltips only when the session language is exactly "English"; for any other value, or
    ''' none, the tooltips defined in markup stay as they are.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session.Item("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Incidents."
            IncidentButton.ToolTip = "Click here to Create/View/Modify/Delete Incidents."
            ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Incident."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Incident."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Incident."
            Audit.ToolTip = "Click here to View the Audit history for this Incident."

            ' The remaining tooltips describe the impacted-area fields and its save, clear and
            ' delete buttons rather than the navigation buttons above.
            DBID.ToolTip = "This is the unique identifier for this Impacted Area."
            [CompanyLabel].ToolTip = "This is the Company for the Impacted Area"
            [BusinessUnitLabel].ToolTip = "This is the Business Unit for the Impacted Area"
            [SiteLabel].ToolTip = "This is the Site for the Impacted Area"
            [DepartmentLabel].ToolTip = "This is the Department for the Impacted Area."
            [OrganizationLabel].ToolTip = "This is the Organization for the Impacted Area"
            [StatusLabel].ToolTip = "This is the Status for the Impacted Area"
            Description.ToolTip = "This is the Description for the Impacted Area"
            CreateDate.ToolTip = "This is the Create Date for this Impacted Area"
            Submitter.ToolTip = "This is the login id that created this Impacted Area"
            LastModifiedBy.ToolTip = "This is the login id that last modified this Impacted Area"
            LastModifiedDate.ToolTip = "This is the date that this Impacted Area was last modified"
            SaveImpactedArea.ToolTip = "Click here to  Save this Impacted Area"
            ClearImpactedArea.ToolTip = "Click here to clear the  Impacted Area"
            DeleteImpactedArea.ToolTip = "Click here to delete the Impacted Area"
        End If

    End Sub
    ''' <summary>
    ''' A list is stored only when it has a selected item, and its display Text is stored rather
    ''' than its Value. So a company listed by CompanyID is saved by name, and RestoreDirtyData
    ''' compares and filters on names.
    ''' </summary>
    Private Sub SaveDirtyData()
        ' When session "Tracing" is "False", any runtime error jumps to the ErrorHandler label and
        ' the sub ends quietly, leaving the keys saved so far in place. With any other value,
        ' errors propagate to the caller.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Not IsNothing(Company.SelectedItem) Then
            ' Remove before Add makes each save replace the earlier value for that key instead of
            ' failing on a duplicate.
            Session.Remove("IncidentImpactedAreaCompany")
            Session.Add("IncidentImpactedAreaCompany", Company.SelectedItem.Text)
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("IncidentImpactedAreaBusinessUnit")
            Session.Add("IncidentImpactedAreaBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
            Session.Remove("IncidentImpactedAreaSite")
            Session.Add("IncidentImpactedAreaSite", ImpactedAreaSite.SelectedItem.Text)
        End If
        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("IncidentImpactedAreaDepartment")
            Session.Add("IncidentImpactedAreaDepartment", Department.SelectedItem.Text)
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("IncidentImpactedAreaOrganization")
            Session.Add("IncidentImpactedAreaOrganization", Organization.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("IncidentImpactedAreaStatus")
            Session.Add("IncidentImpactedAreaStatus", Status.SelectedItem.Text)
        End If
        ' Text fields are saved whenever Text is not Nothing, so a blank field overwrites an
        ' earlier saved value with a blank.
        If Not IsNothing(Description.Text) Then
            Session.Remove("IncidentImpactedAreaDescription")
            Session.Add("IncidentImpactedAreaDescription", Description.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("IncidentImpactedAreaCreateDate")
            Session.Add("IncidentImpactedAreaCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("IncidentImpactedAreaSubmitter")
            Session.Add("IncidentImpactedAreaSubmitter", Submitter.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("IncidentImpactedAreaLastModifiedDate")
            Session.Add("IncidentImpactedAreaLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("IncidentImpactedAreaLastModifiedBy")
            Session.Add("IncidentImpactedAreaLastModifiedBy", LastModifiedBy.Text)
        End If
        ' DBID is saved with the other fields so that RestoreDirtyData can put back which impacted
        ' area was on screen.
        If Not IsNothing(DBID.Text) Then
            Session.Remove("IncidentImpactedAreaDBID")
            Session.Add("IncidentImpactedAreaDBID", DBID.Text)
        End If

' Normal completion also falls through to this label; there is no Resume, so reaching it just ends
' the sub.
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Puts saved values back into the controls. Plain text fields are copied directly. Each
    ''' dropdown is rebuilt only when a value was saved and it differs from the current selection,
    ''' or for the lists after Company, when the saved value is blank.
    ''' </summary>
    Private Sub RestoreDirtyData()
        ' Same Tracing switch as in SaveDirtyData: with "False", the first error skips every later
        ' list and field.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' sCon starts as Nothing, and Len treats it as 0. It is shared by all the list blocks
        ' below and grows as each block that runs appends its own condition.
        Dim sCon As String
        If Not IsNothing(Session.Item("IncidentImpactedAreaStatus")) Then
            ' An empty Status list gets a blank item so index 0 exists. That first item's text is
            ' then overwritten with the saved status, instead of a matching item being searched
            ' for, and its Value is left unchanged.
            If Status.Items.Count < 1 Then Status.Items.Add(" ")
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Convert.ToString(Session("IncidentImpactedAreaStatus"))
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaSubmitter")) Then
            Submitter.Text = Convert.ToString(Session("IncidentImpactedAreaSubmitter"))
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaCreateDate")) Then
            CreateDate.Text = Convert.ToString(Session("IncidentImpactedAreaCreateDate"))
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaLastModifiedDate")) Then
            LastModifiedDate.Text = Convert.ToString(Session("IncidentImpactedAreaLastModifiedDate"))
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaLastModifiedBy")) Then
            LastModifiedBy.Text = Convert.ToString(Session("IncidentImpactedAreaLastModifiedBy"))
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaDescription")) Then
            ' Assigned without Convert.ToString and relies on late-bound conversion of the session
            ' object to String.
            Description.Text = Session.Item("IncidentImpactedAreaDescription")
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaDBID")) Then
            DBID.Text = Session.Item("IncidentImpactedAreaDBID")
        End If


        Dim DR As DataRow
        Dim DS As DataSet
        Dim o As Object
        If Not IsNothing(Session.Item("IncidentImpactedAreaCompany")) Then
            ' Company is compared untrimmed and, unlike the later lists, is not rebuilt when it
            ' already matches the saved text.
            If Session.Item("IncidentImpactedAreaCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                If Not IsNothing(Session.Item("IncidentImpactedAreaCompany")) Then
                    ' The saved name goes first, as both text and value, then a blank entry, then
                    ' every company with CompanyID as value. The first item is the default
                    ' selection, so the saved company shows as selected.
                    Company.Items.Add(New ListItem(Convert.ToString(Session("IncidentImpactedAreaCompany")), Convert.ToString(Session("IncidentImpactedAreaCompany"))))
                End If
                Company.Items.Add(New ListItem("", ""))
                o = CreateObject("BizClass.NET")
                ' The condition "1=1" is true for every row, so all companies are requested,
                ' sorted by CompanyName.
                DS = o.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each DR In DS.Tables(0).Rows
                    Company.Items.Add(New ListItem(DR("CompanyName").ToString, DR("CompanyID").ToString))
                Next
                DS.Dispose()
                o = Nothing
            End If
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaBusinessUnit")) Then
            ' Both sides are trimmed before comparing, so " Sales " and "Sales" count as equal. A
            ' blank saved value always forces a rebuild.
            If Trim(Convert.ToString(Session("IncidentImpactedAreaBusinessUnit"))) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Convert.ToString(Session("IncidentImpactedAreaBusinessUnit"))) = "" Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session.Item("IncidentImpactedAreaBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Convert.ToString(Session("IncidentImpactedAreaBusinessUnit")), Convert.ToString(Session("IncidentImpactedAreaBusinessUnit"))))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))

                ' The company condition is set here, inside the BusinessUnit block, so it exists
                ' only when this block runs. The single quotes are doubled, so a company A'B gives
                ' CompanyName = 'A''B'. A blank company selects rows with no company. If Company
                ' has no selected item, sCon stays Nothing.
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        sCon = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        sCon = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If

                o = CreateObject("BizClass.NET")
                DS = o.EAGet("BusinessUnit", "BusinessUnitName", sCon, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each DR In DS.Tables(0).Rows
                    ' Rows with a null name are skipped, so they never add empty entries next to
                    ' the deliberate blank one.
                    If Not IsDBNull(DR("BusinessUnitName")) Then
                        BusinessUnit.Items.Add(New ListItem(DR("BusinessUnitName").ToString, DR("BusinessUnitName").ToString))
                    End If
                Next
                DS.Dispose()
                o = Nothing
            End If
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaSite")) Then
            If Trim(Convert.ToString(Session("IncidentImpactedAreaSite"))) <> Trim(ImpactedAreaSite.SelectedItem.Text) Or Trim(Convert.ToString(Session("IncidentImpactedAreaSite"))) = "" Then
                ImpactedAreaSite.Items.Clear()
                If Not IsNothing(Session.Item("IncidentImpactedAreaSite")) Then
                    ImpactedAreaSite.Items.Add(New ListItem(Convert.ToString(Session("IncidentImpactedAreaSite")), Convert.ToString(Session("IncidentImpactedAreaSite"))))
                End If
                ImpactedAreaSite.Items.Add(New ListItem("", ""))

                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        ' This appends to whatever the earlier block left. With company X and unit
                        ' Y, sCon becomes "CompanyName = 'X' And BusinessUnitName = 'Y'". If the
                        ' BusinessUnit block did not run, the condition holds only the business
                        ' unit.
                        If Len(sCon) = 0 Then
                            sCon = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sCon = sCon & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ' The Site query uses the accumulated sCon, so sites are narrowed by every
                ' condition added so far, not just the business unit.
                o = CreateObject("BizClass.NET")
                DS = o.EAGet("Site", "SiteName", sCon, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each DR In DS.Tables(0).Rows
                    If Not IsDBNull(DR("SiteName")) And Not IsDBNull(DR("SiteName")) Then
                        ImpactedAreaSite.Items.Add(New ListItem(DR("SiteName").ToString, DR("SiteName").ToString))
                    End If
                Next
                DS.Dispose()
                o = Nothing
            End If
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaOrganization")) Then
            If Trim(Convert.ToString(Session("IncidentImpactedAreaOrganization"))) <> Trim(Organization.SelectedItem.Text) Or Trim(Convert.ToString(Session("IncidentImpactedAreaOrganization"))) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session.Item("IncidentImpactedAreaOrganization")) Then
                    Organization.Items.Add(New ListItem(Convert.ToString(Session("IncidentImpactedAreaOrganization")), Convert.ToString(Session("IncidentImpactedAreaOrganization"))))
                End If
                Organization.Items.Add(New ListItem("", ""))

                If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
                    If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                        ' Adds the site condition the same way. By this point sCon can hold up to
                        ' three conditions, joined with And, from company through site.
                        If Len(sCon) = 0 Then
                            sCon = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sCon = sCon & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ' sCon is Nothing only if no earlier block added a condition; the query is then
                ' skipped and the list keeps only the saved value and blank.
                If Not IsNothing(sCon) Then
                    o = CreateObject("BizClass.NET")
                    DS = o.EAGet("Organization", "OrganizationName", sCon, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    For Each DR In DS.Tables(0).Rows
                        If Not IsDBNull(DR("OrganizationName")) Then
                            Organization.Items.Add(New ListItem(DR("OrganizationName").ToString, DR("OrganizationName").ToString))
                        End If
                    Next
                    DS.Dispose()
                    o = Nothing
                End If
            End If
        End If
        If Not IsNothing(Session.Item("IncidentImpactedAreaDepartment")) Then
            ' Department is rebuilt last, even though SaveDirtyData saves it before Organization,
            ' because its filter needs the Organization selection made just above.
            If Trim(Convert.ToString(Session("IncidentImpactedAreaDepartment"))) <> Trim(Department.SelectedItem.Text) Or Trim(Convert.ToString(Session("IncidentImpactedAreaDepartment"))) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session.Item("IncidentImpactedAreaDepartment")) Then
                    Department.Items.Add(New ListItem(Convert.ToString(Session("IncidentImpactedAreaDepartment")), Convert.ToString(Session("IncidentImpactedAreaDepartment"))))
                End If
                Department.Items.Add(New ListItem("", ""))

                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        ' Adds the organization condition, giving the fullest filter used in this
                        ' sub. Unlike the Organization query, the Department query below still
                        ' runs when sCon is Nothing.
                        If Len(sCon) = 0 Then
                            sCon = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            sCon = sCon & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                ' Each lookup creates a new BizClass.NET object and releases the reference
                ' afterward. None of these instances are shared between list blocks.
                o = CreateObject("BizClass.NET")
                DS = o.EAGet("Department", "DepartmentName", sCon, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each DR In DS.Tables(0).Rows
                    If Not IsDBNull(DR("DepartmentName")) Then
                        Department.Items.Add(New ListItem(DR("DepartmentName").ToString, DR("DepartmentName").ToString))
                    End If
                Next
                DS.Dispose()
                o = Nothing
            End If
        End If
' The end label for the Tracing error jump, and also where the sub finishes normally; any lists
' not yet rebuilt keep their earlier items.
ErrorHandler:
    End Sub
End Class
