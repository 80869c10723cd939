' Restores a requisition form's field values from session entries and rebuilds the cascading
' company, business unit, site, organization and department lists through the EasyAccess.biz
' component. Text boxes take the saved text directly. Most dropdowns instead get the saved text
' written over the label of their first item. Each cascading list is rebuilt only when the saved
' text differs from what is shown. Its query filter builds up in TheWhere from the list above it,
' so the blocks must run in their present order. Errors are trapped only when Session("Tracing")
' is "False"; otherwise they propagate to the caller.
Imports System.Security
Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Object
Imports System.web
Imports Microsoft.VisualBasic

Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports FreeTextBoxControls
Imports ADODB
Imports System.Math
Imports Microsoft.Reporting.WebForms

Partial Class Requisition
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' TheWhere starts as Nothing and is shared by all four lookup queries, so each rebuilt list's
    ''' filter includes every condition added by the rebuilt lists above it.
    ''' </summary>
    Sub RestoreDirtyData()
        Dim TheWhere As String
        ' Any other Tracing value, including a missing one, leaves error trapping off. A failure
        ' then surfaces to the caller instead of silently ending the restore.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A missing session key leaves the control as it is, so only values saved earlier
        ' overwrite what the page currently shows.
        If Not IsNothing(Session("RequisitionContactID")) Then
            ' Selecting index 0 and then setting its Text relabels the first list item rather than
            ' finding a matching one. The item's Value is unchanged, so the posted value is still
            ' the first item's original value. The list needs at least one item: on an empty list
            ' SelectedItem is Nothing and the assignment raises an error. With trapping on, that
            ' error skips every later restore.
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("RequisitionContactID")
        End If
        If Not IsNothing(Session("RequisitionFirstName")) Then
            FirstName.Text = Session("RequisitionFirstName")
        End If
        If Not IsNothing(Session("RequisitionLastName")) Then
            LastName.Text = Session("RequisitionLastName")
        End If
        If Not IsNothing(Session("RequisitionPhone")) Then
            Phone.Text = Session("RequisitionPhone")
        End If
        If Not IsNothing(Session("RequisitionEMail")) Then
            EMail.Text = Session("RequisitionEMail")
        End If
        If Not IsNothing(Session("RequisitionAddress")) Then
            Address.Text = Session("RequisitionAddress")
        End If
        If Not IsNothing(Session("RequisitionImpact")) Then
            ' Impact, Urgency and the dropdowns further down use the same relabel-first-item
            ' pattern, with the same non-empty-list precondition.
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session("RequisitionImpact")
        End If
        If Not IsNothing(Session("RequisitionUrgency")) Then
            Urgency.SelectedIndex = 0
            Urgency.SelectedItem.Text = Session("RequisitionUrgency")
        End If
        If Not IsNothing(Session("RequisitionCity")) Then
            City.Text = Session("RequisitionCity")
        End If
        If Not IsNothing(Session("RequisitionState")) Then
            ' The entry with the saved text is selected, so its value matches what is shown.
            State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("RequisitionState")))
        End If
        If Not IsNothing(Session("RequisitionZip")) Then
            Zip.Text = Session("RequisitionZip")
        End If
        If Not IsNothing(Session("RequisitionVendorName")) Then
            VendorName.Text = Session("RequisitionVendorName")
        End If
        If Not IsNothing(Session("RequisitionVendorContact")) Then
            VendorContact.Text = Session("RequisitionVendorContact")
        End If
        If Not IsNothing(Session("RequisitionTicket")) Then
            Ticket.Text = Session("RequisitionTicket")
        End If
        If Not IsNothing(Session("RequisitionVendorEmail")) Then
            VendorEmail.Text = Session("RequisitionVendorEmail")
        End If
        If Not IsNothing(Session("RequisitionVendorPhone")) Then
            VendorPhone.Text = Session("RequisitionVendorPhone")
        End If
        If Not IsNothing(Session("RequisitionAssignedDate")) Then
            AssignedDate.Text = Session("RequisitionAssignedDate")
        End If
        If Not IsNothing(Session("RequisitionCreateDate")) Then
            CreateDate.Text = Session("RequisitionCreateDate")
        End If
        If Not IsNothing(Session("RequisitionCompletionDate")) Then
            CompletionDate.Text = Session("RequisitionCompletionDate")
        End If

        If Not IsNothing(Session("RequisitionSubmitter")) Then
            Submitter.Text = Session("RequisitionSubmitter")
        End If
        If Not IsNothing(Session("RequisitionLastModifiedBy")) Then
            LastModifiedBy.Text = Session("RequisitionLastModifiedBy")
        End If
        If Not IsNothing(Session("RequisitionLastModifiedDate")) Then
            LastModifiedDate.Text = Session("RequisitionLastModifiedDate")
        End If
        ' Summary is a plain text assignment. The session entry is written back as-is, with no
        ' trimming or conversion beyond the implicit string cast.
        If Not IsNothing(Session("RequisitionSummary")) Then
            Summary.Text = Session("RequisitionSummary")
        End If
        ' Priority through AssignedTo all relabel item 0 of their list. A control whose first item
        ' is a placeholder will show the saved text on that placeholder entry.
        If Not IsNothing(Session("RequisitionPriority")) Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("RequisitionPriority")
        End If
        If Not IsNothing(Session("RequisitionStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("RequisitionStatus")
        End If
        If Not IsNothing(Session("RequisitionSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("RequisitionSLA")
        End If
        If Not IsNothing(Session("RequisitionStatusReason")) Then
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session("RequisitionStatusReason")
        End If
        If Not IsNothing(Session("RequisitionApprovalStatus")) Then
            ApprovalStatus.SelectedIndex = 0
            ApprovalStatus.SelectedItem.Text = Session("RequisitionApprovalStatus")
        End If
        If Not IsNothing(Session("RequisitionProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("RequisitionProduct")
        End If
        If Not IsNothing(Session("RequisitionVersion")) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("RequisitionVersion")
        End If
        If Not IsNothing(Session("RequisitionPlatform")) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("RequisitionPlatform")
        End If
        If Not IsNothing(Session("RequisitionDatabase")) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("RequisitionDatabase")
        End If
        If Not IsNothing(Session("RequisitionAssignedToGroup")) Then
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("RequisitionAssignedToGroup")
        End If
        If Not IsNothing(Session("RequisitionAssignedTo")) Then
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("RequisitionAssignedTo")
        End If
        If Not IsNothing(Session("RequisitionAssignedDate")) Then
            AssignedDate.Text = Session("RequisitionAssignedDate")
        End If
        If Not IsNothing(Session("RequisitionDuration")) Then
            Duration.Text = Session("RequisitionDuration")
        End If
        If Not IsNothing(Session("RequisitionSequence")) Then
            Sequence.Text = Session("RequisitionSequence")
        End If

        Dim viewObj As Object
        ' viewRs is created here, before any lookup runs, so the cleanup after ErrorHandler always
        ' has an object to test.
        Dim rs As New ADODB.Recordset
        Dim viewRs As New ADODB.Recordset
        If Not IsNothing(Session("RequisitionCompany")) Then


            ' The company list is rebuilt only when the saved name differs from the currently
            ' selected text. If the list has no items, SelectedItem is Nothing and this comparison
            ' raises an error.
            If Session("RequisitionCompany") <> CompanyDropDownList.SelectedItem.Text Then
                ' The saved name is added first, so it becomes the selected item, followed by a
                ' blank entry and then every company. For a saved "Alpha" the list begins
                ' ("Alpha","Alpha"), ("",""). Items from the database carry CompanyID as their
                ' value, while the first item carries the name.
                CompanyDropDownList.Items.Clear()
                If Not IsNothing(Session("RequisitionCompany")) Then
                    CompanyDropDownList.Items.Add(New ListItem(Session("RequisitionCompany"), Session("RequisitionCompany")))
                End If
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                viewObj = CreateObject("EasyAccess.biz")
                ' The filter text 1=1 is true for every row, so all companies are requested,
                ' ordered by CompanyName.
                viewRs = viewObj.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' An empty result skips the loop entirely. The recordset is still closed below.
                If viewRs.EOF <> True Then
                    Do Until viewRs.EOF
                        CompanyDropDownList.Items.Add(New ListItem(CType(viewRs.Fields("CompanyName").Value, String), CType(viewRs.Fields("CompanyID").Value, String)))
                        viewRs.MoveNext()
                    Loop
                End If
                ' The recordset is closed after each lookup because the same viewRs variable is
                ' reused by the next block.
                viewRs.Close()
                viewObj = Nothing
            End If
        End If
        If Not IsNothing(Session("RequisitionBusinessUnit")) Then

            ' Both sides are trimmed before comparing, so " Sales " and "Sales" count as equal and
            ' no rebuild happens. A blank saved value always forces a rebuild, even when the shown
            ' item is blank too.
            If ((Trim(Session("RequisitionBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text)) Or (Trim(Session("RequisitionBusinessUnit")) = "")) Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("RequisitionBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Session("RequisitionBusinessUnit"), Session("RequisitionBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))

                ' The filter comes from whatever company is now selected, which is the saved
                ' company when the block above rebuilt the list.
                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                        ' Single quotes are doubled for the SQL literal. A company named O'Neil
                        ' gives CompanyName = 'O''Neil'.
                        TheWhere = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ' A blank company selection restricts business units to those with
                        ' CompanyID 0 or no company at all.
                        TheWhere = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If

                viewObj = CreateObject("EasyAccess.biz")
                viewRs = viewObj.EAGet("BusinessUnit", "BusinessUnitName", TheWhere, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If viewRs.EOF <> True Then
                    Do Until viewRs.EOF
                        ' Rows whose BusinessUnitName is null are skipped, so no empty-text items
                        ' are added besides the explicit blank entry.
                        If Not IsDBNull(viewRs.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(CType(viewRs.Fields("BusinessUnitName").Value, String), CType(viewRs.Fields("BusinessUnitName").Value, String)))
                        End If
                        viewRs.MoveNext()
                    Loop
                End If
                viewRs.Close()
                viewObj = Nothing
            End If
        End If
        If Not IsNothing(Session("RequisitionSite")) Then

            If ((Trim(Session("RequisitionSite")) <> Trim(SiteDropDownList.SelectedItem.Text)) Or (Trim(Session("RequisitionSite")) = "")) Then
                SiteDropDownList.Items.Clear()
                If Not IsNothing(Session("RequisitionSite")) Then
                    SiteDropDownList.Items.Add(New ListItem(Session("RequisitionSite"), Session("RequisitionSite")))
                End If
                SiteDropDownList.Items.Add(New ListItem("", ""))


                ' The business unit condition is appended to any company condition already in
                ' TheWhere. With company "Alpha" and unit "Sales" the filter becomes CompanyName =
                ' 'Alpha' And BusinessUnitName = 'Sales'.
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        ' Len returns 0 for Nothing as well as for an empty string. When the
                        ' business unit block did not run, the site filter therefore starts fresh
                        ' rather than with a leading And.
                        If Len(TheWhere) = 0 Then
                            TheWhere = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            TheWhere = TheWhere & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                viewObj = CreateObject("EasyAccess.biz")
                ' With no business unit selected and no earlier filter, TheWhere is still Nothing
                ' when it is passed here.
                viewRs = viewObj.EAGet("Site", "SiteName", TheWhere, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If viewRs.EOF <> True Then
                    Do Until viewRs.EOF
                        If Not IsDBNull(viewRs.Fields("SiteName").Value) And Not IsDBNull(viewRs.Fields("SiteName").Value) Then
                            SiteDropDownList.Items.Add(New ListItem(CType(viewRs.Fields("SiteName").Value, String), CType(viewRs.Fields("SiteName").Value, String)))
                        End If
                        viewRs.MoveNext()
                    Loop
                End If
                viewRs.Close()
                viewObj = Nothing
            End If
        End If
        If Not IsNothing(Session("RequisitionOrganization")) Then

            ' Same trimmed-compare and blank-forces-rebuild rule as the business unit and site
            ' blocks.
            If ((Trim(Session("RequisitionOrganization")) <> Trim(Organization.SelectedItem.Text)) Or (Trim(Session("RequisitionOrganization")) = "")) Then
                Organization.Items.Clear()
                If Not IsNothing(Session("RequisitionOrganization")) Then
                    Organization.Items.Add(New ListItem(Session("RequisitionOrganization"), Session("RequisitionOrganization")))
                End If
                Organization.Items.Add(New ListItem("", ""))

                ' The site condition extends the chain. Continuing the example, it gives
                ' CompanyName = 'Alpha' And BusinessUnitName = 'Sales' And SiteName = 'North'.
                If Not IsNothing(SiteDropDownList.SelectedItem) Then
                    If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                        If Len(TheWhere) = 0 Then
                            TheWhere = " SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                        Else
                            TheWhere = TheWhere & " And SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                viewObj = CreateObject("EasyAccess.biz")
                ' Only the OrganizationName column is requested, and each item uses that name as
                ' both its text and its value.
                viewRs = viewObj.EAGet("Organization", "OrganizationName", TheWhere, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If viewRs.EOF <> True Then
                    Do Until viewRs.EOF
                        If Not IsDBNull(viewRs.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(CType(viewRs.Fields("OrganizationName").Value, String), CType(viewRs.Fields("OrganizationName").Value, String)))
                        End If
                        viewRs.MoveNext()
                    Loop
                End If
                viewRs.Close()
                viewObj = Nothing
            End If
        End If

        If Not IsNothing(Session("RequisitionDepartment")) Then

            ' The department list follows the same rebuild rule. Its saved value is seeded first,
            ' so it stays selected after the refill.
            If ((Trim(Session("RequisitionDepartment")) <> Trim(Department.SelectedItem.Text)) Or (Trim(Session("RequisitionDepartment")) = "")) Then
                Department.Items.Clear()
                If Not IsNothing(Session("RequisitionDepartment")) Then
                    Department.Items.Add(New ListItem(Session("RequisitionDepartment"), Session("RequisitionDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))


                ' The organization name is the last condition added. The department query can
                ' therefore carry up to four conditions when every list above was rebuilt.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(TheWhere) = 0 Then
                            TheWhere = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            TheWhere = TheWhere & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                viewObj = CreateObject("EasyAccess.biz")
                ' Results are ordered by DepartmentName, and null names are skipped in the loop
                ' below.
                viewRs = viewObj.EAGet("Department", "DepartmentName", TheWhere, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If viewRs.EOF <> True Then
                    Do Until viewRs.EOF
                        If Not IsDBNull(viewRs.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(CType(viewRs.Fields("DepartmentName").Value, String), CType(viewRs.Fields("DepartmentName").Value, String)))
                        End If
                        viewRs.MoveNext()
                    Loop
                End If
                viewRs.Close()
                viewObj = Nothing
            End If
        End If

' Reached both after normal completion and from an error. Only an open recordset is closed here,
' so a trapped error ends the method without any message.
ErrorHandler:
        ' Each lookup block already closes its recordset on success, and closing an ADO recordset
        ' that is not open raises an error. The state check keeps the normal path from failing
        ' here.
        If Not IsNothing(viewRs) Then
            If viewRs.State = ADODB.ObjectStateEnum.adStateOpen Then viewRs.Close()
        End If
        ' Clearing the reference releases the component object if an error left one assigned
        ' partway through a lookup.
        viewObj = Nothing
    End Sub


End Class
