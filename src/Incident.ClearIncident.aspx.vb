' Resets the incident page to a blank form and reloads its lookup lists from the late-bound
' "BizClass.NET" component. It first releases any record lock this login holds on the previously
' loaded incident. It then blanks text boxes and dropdowns, removes the incident-related session
' keys and disables the buttons and tabs. Most lists are refilled through EAGet. Session values
' LoginType, LoginID and Language drive the query filters and the label lookups in Application.
' Lists are cleared before they are refilled, and UnLockIncident, ClearDirtyData and
' SetDefaultValues run only after every list has been rebuilt.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text.RegularExpressions
Imports System.Drawing
Partial Public Class Incident
    Inherits System.Web.UI.Page


    Function ClearIncident()

        ' Error handling is enabled only when Session("Tracing") equals "False": any runtime error
        ' then jumps to Errorhandler at the end and returns with the form partly reset. Otherwise
        ' errors propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo Errorhandler

        Dim Row As DataRow
        Dim CreateDataSet As DataSet
        ' Despite its name, this counter is the index of the last item added to the business unit,
        ' site, organization and department lists. It never holds an incident ID.
        Dim CurrentIncidentID As Integer
        ' Receives the EADelete result, which is never examined afterwards.
        Dim MyReturnValue As Object

        'Unlock the record if there is one
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            Dim MyValue As Integer
            Dim Text As String
            Text = ""
            ' The session value is stored as an Integer, so it is concatenated into the filter as
            ' a bare number.
            MyValue = Session("RecordLockIncidentID")
            ' LoginID has its quotes doubled before being placed in quotes, so a login ab'c
            ' becomes 'ab''c'. The filter matches only the lock owned by this login for this
            ' incident number.
            Text = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Incident' and EAModuleID = " & MyValue
            Dim [myClass] As Object
            [myClass] = CreateObject("BizClass.NET")
            ' Deletes the matching RecordLock rows, passing the caller's login type, login ID and
            ' session ID as the component requires.
            MyReturnValue = [myClass].EADelete("RecordLock", Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            [myClass] = Nothing
        End If

        FirstName.Text = ""
        LastName.Text = ""
        Address.Text = ""
        City.Text = ""
        Phone.Text = ""
        EMail.Text = ""
        Zip.Text = ""
        ' Makes sure an item exists before index 0 is overwritten. Any item already at index 0 is
        ' turned into the blank choice rather than a blank being inserted before it.
        If State.Items.Count < 1 Then
            State.Items.Add("")
        End If
        State.Items(0).Text = ""
        State.Items(0).Value = ""
        State.SelectedIndex = 0
        CreateDate.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        VendorPhone.Text = ""
        VendorEmail.Text = ""
        ' On an empty list this is skipped; otherwise the first entry is selected and its text
        ' blanked.
        If VendorContact.Items.Count > 0 Then
            VendorContact.SelectedIndex = 0
            VendorContact.SelectedItem.Text = ""
        End If
        Ticket.Text = ""
        ' Emptying Impact here makes the Count < 1 check near the end true, so its values are
        ' always reloaded from the database.
        Impact.Items.Clear()

        ' Captions are looked up in Application under the language name, a space and the English
        ' text; Language "French" reads the key "French Delete Incident".
        DeleteIncident.Text = Application(Session("Language") & " Delete Incident")
        DeleteIncident.Enabled = False
        YesButton.Enabled = False
        NoButton.Enabled = False
        ' Urgency, ServiceType and VendorSLA are emptied for the same reason as Impact: their
        ' reload blocks below run only on empty lists.
        Urgency.Items.Clear()
        ServiceType.Items.Clear()
        StatusReason.Items.Clear()
        VendorSLA.Items.Clear()

        'Clear the CompanyDropDownList
        If CompanyDropDownList.Items.Count > 0 Then
            CompanyDropDownList.Items(0).Text = ""
            CompanyDropDownList.SelectedIndex = 0
        End If

        'Clear the BusinessUnit
        If BusinessUnit.Items.Count > 0 Then
            BusinessUnit.Items(0).Text = ""
            BusinessUnit.SelectedIndex = 0
        End If

        'Clear the SiteDropDownList
        If SiteDropDownList.Items.Count > 0 Then
            SiteDropDownList.Items(0).Text = ""
            SiteDropDownList.SelectedIndex = 0
        End If

        'Clear the Organization
        If Organization.Items.Count > 0 Then
            Organization.Items(0).Text = ""
            Organization.SelectedIndex = 0
        End If

        'Clear the Department
        If Department.Items.Count > 0 Then
            Department.Items(0).Text = ""
            Department.SelectedIndex = 0
        End If


        StartDate.Text = ""

        'Clear the Vendor
        If Vendor.Items.Count > 0 Then
            Vendor.SelectedIndex = 0
            Vendor.SelectedItem.Text = ""
        End If

        'Clear the Asset
        AssetDropDownList.Items.Clear()
        ' The asset list is left with a single space entry and is not reloaded by this function.
        AssetDropDownList.Items.Add(" ")

        Summary.Text = ""
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
        End If
        Priority.Items(0).Text = ""
        Priority.Items(0).Value = ""
        Priority.SelectedIndex = 0
        If Status.Items.Count < 1 Then
            Status.Items.Add("")
        End If
        Status.Items(0).Text = " "
        Status.Items(0).Value = " "
        Status.SelectedIndex = 0
        If SLA.Items.Count > 0 Then
            SLA.Items(0).Text = " "
            SLA.SelectedIndex = 0
        End If

        ' Product gets a placeholder first item here, but the list is cleared and rebuilt further
        ' down.
        If Product.Items.Count < 1 Then
            Product.Items.Add("")
        End If
        Product.Items(0).Text = " "
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        ServiceType.Items.Clear()

        Submitter.Text = ""
        AssignedDate.Text = ""
        ResolutionDate.Text = ""
        Duration.Text = ""
        Sequence.Text = ""

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add("")
        End If
        AssignedTo.Items(0).Text = " "
        AssignedTo.SelectedIndex = 0

        If AssignedToGroup.Items.Count < 1 Then
            AssignedToGroup.Items.Add("")
        End If
        AssignedToGroup.Items(0).Text = " "
        AssignedToGroup.SelectedIndex = 0

        If Manager.Items.Count < 1 Then
            Manager.Items.Add("")
        End If
        Manager.Items(0).Text = " "
        Manager.SelectedIndex = 0

        IncidentID.Text = ""
        IncidentLabel.Text = Application(Session("Language") & " Incident")
        ' These removals forget the previously loaded incident's lock, ID and links to problems
        ' and changes. Code that reads these keys then finds nothing.
        Session.Remove("RecordLockIncidentID")
        Session.Remove("RecordLockIncidentIDTryAndGetLock")
        Session.Remove("Priority1Redirect")
        Session.Remove("OpenIncidentRedirect")
        Session.Remove("CurrentIncidentID")
        Session.Remove("IncidentProblemID")
        Session.Remove("IncidentChangeID")

        ' Impacted-area selection and paging state belong to the old incident and are dropped with
        ' it.
        Session.Remove("HighlightedIncidentImpactedArea")
        Session.Remove("IncidentImpactedAreaPageIndex")

        ' Worklog selection, lock and entry values are removed so none carry over to the blank
        ' form.
        Session.Remove("HighlightedWorklog")
        Session.Remove("RecordLockWorklogID")
        Session.Remove("HighlightedWorklogDate")
        Session.Remove("HighlightedWorklogDuration")
        Session.Remove("HighlightedWorklogEntry")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

        ' The status key is removed under exactly this spelling.
        Session.Remove("OrigialIncidentStatus")

        ' The save caption is restored and every action that needs a loaded incident is turned
        ' off.
        SaveIncident.Text = Application(Session("Language") & " Save Incident")
        DeleteIncident.Enabled = False
        CreateProblem.Enabled = False
        CreateChange.Enabled = False
        RelateToProblem.Enabled = False
        PrintIncident.Enabled = False
        CreateKB.Enabled = False
        CreateKB.Text = Application(Session("Language") & " Create Knowledge")
        YesButton.Enabled = False
        NoButton.Enabled = False
        ServiceTypeLabel.Font.Bold = False
        AssignedDateLabel.Font.Bold = False

        'CompanyDropDownList business rules
        CompanyDropDownList.Items.Clear()
        ' Only Agent and LDAP-Agent logins get the full company list. Every other login type gets
        ' only the blank entry.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            CompanyDropDownList.Items.Add(" ")
            Dim [myClass] As Object
            [myClass] = CreateObject("BizClass.NET")
            ' The EAGet arguments are the table, column list, filter, maximum row count, sort
            ' order and the caller's credentials. The filter "1=1" matches every company.
            CreateDataSet = [myClass].EAGet("Company", "*", "1=1", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            [myClass] = Nothing
            For Each Row In CreateDataSet.Tables(0).Rows
                CompanyDropDownList.Items.Add(Row("CompanyName").ToString)
            Next
            CreateDataSet.Dispose()
        Else
            CompanyDropDownList.Items.Add(" ")
        End If

        'BusinessUnit business rules
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        ' The blank entry carries value 0, the same value the hierarchy filters below treat as "no
        ' parent".
        BusinessUnit.Items(0).Value = 0
        Dim myClass6 As Object
        myClass6 = CreateObject("BizClass.NET")
        ' With no company chosen, only business units not tied to any company are listed
        ' (CompanyID 0 or null).
        CreateDataSet = myClass6.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass6 = Nothing
        If CreateDataSet.Tables(0).Rows.Count > 0 Then
            For Each Row In CreateDataSet.Tables(0).Rows
                If Not IsDBNull(Row("BusinessUnitName")) Then
                    ' The counter advances only for rows that are actually added. With the blank
                    ' at index 0, the first named row lands at 1 and the next at 2, so
                    ' Items(counter) is always the entry just added. Rows with a null name are
                    ' skipped without shifting the index.
                    CurrentIncidentID = CurrentIncidentID + 1
                    BusinessUnit.Items.Add(Row("BusinessUnitName").ToString)
                    BusinessUnit.Items(CurrentIncidentID).Text = Row("BusinessUnitName").ToString
                    BusinessUnit.Items(CurrentIncidentID).Value = Row("BusinessUnitID").ToString
                End If
            Next
        End If
        CreateDataSet.Dispose()
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'SiteDropDownList business rules
        SiteDropDownList.Items.Clear()
        SiteDropDownList.Items.Add(" ")
        SiteDropDownList.Items(0).Text = " "
        SiteDropDownList.Items(0).Value = 0
        ' The counter is reset to 0 because the blank occupies index 0 again. Without the reset,
        ' Items(counter) would point past the end of the new list and throw.
        CurrentIncidentID = 0
        Dim myClass5 As Object
        myClass5 = CreateObject("BizClass.NET")
        ' Only sites tied to neither a business unit nor a company are offered, matching the empty
        ' selections above.
        CreateDataSet = myClass5.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass5 = Nothing
        If CreateDataSet.Tables(0).Rows.Count > 0 Then
            For Each Row In CreateDataSet.Tables(0).Rows
                If Not IsDBNull(Row("SiteName")) Then
                    CurrentIncidentID = CurrentIncidentID + 1
                    SiteDropDownList.Items.Add(Row("SiteName").ToString)
                    SiteDropDownList.Items(CurrentIncidentID).Text = Row("SiteName").ToString
                    SiteDropDownList.Items(CurrentIncidentID).Value = Row("SiteID").ToString
                End If
            Next
        End If
        CreateDataSet.Dispose()
        If SiteDropDownList.Items.Count < 1 Then
            SiteDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Organization business rules
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        ' The reset is needed for the same reason as for sites before the organization entries are
        ' indexed.
        CurrentIncidentID = 0
        Dim myClass4 As Object
        myClass4 = CreateObject("BizClass.NET")
        ' Organizations are limited to those with no site, business unit or company, so the list
        ' matches a form with nothing selected higher up.
        CreateDataSet = myClass4.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass4 = Nothing
        If CreateDataSet.Tables(0).Rows.Count > 0 Then
            For Each Row In CreateDataSet.Tables(0).Rows
                If Not IsDBNull(Row("OrganizationName")) Then
                    CurrentIncidentID = CurrentIncidentID + 1
                    Organization.Items.Add(Row("OrganizationName").ToString)
                    Organization.Items(CurrentIncidentID).Text = Row("OrganizationName").ToString
                    Organization.Items(CurrentIncidentID).Value = Row("OrganizationID").ToString
                End If
            Next
        End If
        CreateDataSet.Dispose()
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Department business rules
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        ' The counter restarts once more before the department items are indexed.
        CurrentIncidentID = 0
        Dim myClass1 As Object
        myClass1 = CreateObject("BizClass.NET")
        ' Only departments linked to none of the four parent levels are listed.
        CreateDataSet = myClass1.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass1 = Nothing

        If CreateDataSet.Tables(0).Rows.Count > 0 Then
            For Each Row In CreateDataSet.Tables(0).Rows
                If Not IsDBNull(Row("DepartmentName")) Then
                    CurrentIncidentID = CurrentIncidentID + 1
                    Department.Items.Add(Row("DepartmentName").ToString())
                    Department.Items(CurrentIncidentID).Text = Row("DepartmentName").ToString()
                    Department.Items(CurrentIncidentID).Value = Row("DepartmentID").ToString()
                End If
            Next
        End If
        CreateDataSet.Dispose()
        If Department.Items.Count < 1 Then
            Department.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Contact dropdownlist
        ContactID.Items.Clear()
        ' The blank first entry lets the form start with no contact chosen.
        ContactID.Items.Add(" ")
        Dim myClass32 As Object
        myClass32 = CreateObject("BizClass.NET")

        ' Contact and LDAP-Contact logins see only their own ContactID, quote-doubled inside the
        ' filter. All other logins see every contact.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            CreateDataSet = myClass32.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            CreateDataSet = myClass32.EAGet("Contact", "ContactID", "1=1", 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        myClass32 = Nothing
        For Each Row In CreateDataSet.Tables(0).Rows
            ' Null IDs are skipped so no empty entry appears after the blank.
            If Not IsDBNull(Row("ContactID")) Then
                ContactID.Items.Add(New System.Web.UI.WebControls.ListItem(Row("ContactID").ToString))
            End If
        Next
        CreateDataSet.Dispose()

        'Product multiple industry dropdown box
        Product.Items.Clear()
        Product.Items.Add(" ")
        Dim myClass2 As Object
        myClass2 = CreateObject("BizClass.NET")
        ' Lists Incident-module or module-less categorizations whose Company is empty or equals
        ' the name of a group this login belongs to through GroupMembers. The trailing "Group by
        ' Product" sits inside the filter text so each product appears only once.
        CreateDataSet = myClass2.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule Is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass2 = Nothing
        For Each Row In CreateDataSet.Tables(0).Rows
            Product.Items.Add(Row("Product").ToString)
        Next
        CreateDataSet.Dispose()

        'Version multiple industry dropdown box
        Version.Items.Clear()
        ' Version, Platform and Database are left with only a blank entry; this function does not
        ' fill them.
        Version.Items.Add(" ")

        'Platform multiple industry dropdown box
        Platform.Items.Clear()
        Platform.Items.Add(" ")

        'Database multiple industry dropdown box
        Database.Items.Clear()
        Database.Items.Add(" ")

        'SLA multiple industry dropdown box
        SLA.Items.Clear()
        SLA.Items.Add(" ")
        Dim myClass14 As Object
        myClass14 = CreateObject("BizClass.NET")
        ' Only enabled SLAs defined for the Incident module are offered.
        CreateDataSet = myClass14.EAGet("SLA", "SLAName", "EAModule = 'Incident' and Enabled = 'TRUE'", 9999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass14 = Nothing
        For Each Row In CreateDataSet.Tables(0).Rows
            SLA.Items.Add(Row("SLAName").ToString)
        Next
        CreateDataSet.Dispose()

        'AssignedGroup
        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")

        Dim myClass11 As Object
        myClass11 = CreateObject("BizClass.NET")
        ' Inactive groups and the group named Contacts are excluded.
        CreateDataSet = myClass11.EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass11 = Nothing
        For Each Row In CreateDataSet.Tables(0).Rows
            AssignedToGroup.Items.Add(Row("GroupName").ToString)
        Next
        CreateDataSet.Dispose()

        ' A second blank is appended after the groups, so the list both starts and ends with a
        ' blank entry.
        AssignedToGroup.Items.Add(" ")
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        Dim myClass10 As Object
        myClass10 = CreateObject("BizClass.NET")
        ' Agents whose status is Absent cannot be chosen as assignees.
        CreateDataSet = myClass10.EAGet("Agents", "AgentID", "AgentStatus <> 'Absent'", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        myClass10 = Nothing
        For Each Row In CreateDataSet.Tables(0).Rows
            AssignedTo.Items.Add(Row("AgentID").ToString)
        Next
        CreateDataSet.Dispose()

        ' VendorSLA was emptied earlier, so this block runs on every call. It lists enabled SLAs
        ' from every module, unlike the Incident-only SLA list.
        If VendorSLA.Items.Count < 1 Then
            VendorSLA.Items.Add(" ")
            Dim myClass13 As Object
            myClass13 = CreateObject("BizClass.NET")
            CreateDataSet = myClass13.EAGet("SLA", "SLAName", "Enabled = 'TRUE'", 9999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myClass13 = Nothing
            For Each Row In CreateDataSet.Tables(0).Rows
                VendorSLA.Items.Add(Row("SLAName").ToString)
            Next
            CreateDataSet.Dispose()
        End If

        'Service Request multiple industry dropdown
        If ServiceType.Items.Count < 1 Then
            ServiceType.Items.Add(" ")
            Dim myClass30 As Object
            myClass30 = CreateObject("BizClass.NET")
            CreateDataSet = myClass30.EAGet("ServiceType", "*", "EAModule='Incident'", 99999, "ServiceType Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myClass30 = Nothing
            For Each Row In CreateDataSet.Tables(0).Rows
                ServiceType.Items.Add(Row("ServiceType").ToString())
            Next
            CreateDataSet.Dispose()
        End If

        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            Dim myClass16 As Object
            myClass16 = CreateObject("BizClass.NET")
            CreateDataSet = myClass16.EAGet("Impact", "*", "EAModule='Incident'", 99999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myClass16 = Nothing
            For Each Row In CreateDataSet.Tables(0).Rows
                Impact.Items.Add(Row("Impact").ToString())
            Next
            CreateDataSet.Dispose()
        End If

        If Urgency.Items.Count < 1 Then
            Urgency.Items.Add(" ")
            Dim myClass17 As Object
            myClass17 = CreateObject("BizClass.NET")
            CreateDataSet = myClass17.EAGet("Urgency", "*", "EAModule='Incident'", 99999, "Urgency Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myClass17 = Nothing
            For Each Row In CreateDataSet.Tables(0).Rows
                Urgency.Items.Add(Row("Urgency").ToString())
            Next
            CreateDataSet.Dispose()
        End If

        ' These three calls run after every list has been rebuilt, so they act on the freshly
        ' loaded items.
        UnLockIncident()
        ClearDirtyData()
        SetDefaultValues()

        ' The secondary tabs are disabled and their highlighting is reset to black, non-bold text.
        Worklogs.Enabled = False
        Worklogs.ForeColor = Color.Black
        Worklogs.Font.Bold = False
        Attach.ForeColor = Color.Black
        Attach.Font.Bold = False
        Attach.Enabled = False
        Attributes.Enabled = False
        Attributes.ForeColor = Color.Black
        Attributes.Font.Bold = False
        Approvals.Enabled = False
        Approvals.ForeColor = Color.Black
        Approvals.Font.Bold = False
        Me.IncidentAssociations.Enabled = False
        Resolution.Enabled = False
        Me.Audit.Enabled = False
        ImpactedAreas.Enabled = False
        ' Button and tab captions are re-read in the session's language in case they were changed
        ' while an incident was loaded.
        CreateProblem.Text = Application(Session("Language") & " Create Problem")
        CreateChange.Text = Application(Session("Language") & " Create Change")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Attach.Text = Application(Session("Language") & " Attachments")
        Approvals.Text = Application(Session("Language") & " Approvals")
        Attributes.Text = Application(Session("Language") & " Service Request Fields")

        Session.Remove("IncidentContactSearchCriteria")
        ' The saved contact search is reset to "1=1", a filter that matches every contact.
        Session.Add("IncidentContactSearchCriteria", "1=1")
' Normal execution also reaches this label; nothing follows it, so both paths simply end the
' function.
Errorhandler:

    End Function


End Class
