' Builds the Incident detail page on each request. It screens out contact logins, timed-out
' sessions and users without read permission, then fills the lookup dropdowns, usually only when
' they are empty or on a first load. It manages record locks through two session keys.
' RecordLockIncidentIDTryAndGetLock holds the incident being requested, and RecordLockIncidentID
' holds the one this user has checked out. On a first load with a pending ID, it takes or reports
' the lock, reads the incident row and writes each stored value into item 0 of its dropdown. It
' then rebuilds two cascades, Product to Database and Company to Department, and shows counts of
' related records. Each data call creates a late-bound BizClass.NET object and passes the caller's
' login type, login ID and session ID.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class Incident
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs on first loads and on postbacks alike. Most list fills are guarded by an empty-list
    ''' test or by IsPostBack, so on postbacks the items come back from view state. Only the
    ''' unguarded steps run again: the delete-permission check, copying the lock key, quick-ticket
    ''' handling, contact insertion and the admin toggle.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Put user code to initialize the page here
        Dim objBC As Object
        Dim blnFound As Boolean
        Dim strOwner As String
        Dim objIncidentDS, objCompanyDS, objApprovalDS As DataSet
        Dim objProductDS, objVersionDS, objContactDS, objAssetDS, objCompaniesDS As DataSet
        Dim objAgentsDS, objAgentGroupDS, objMembersDS, objServiceTypeDS, objImpactDS, objUrgencyDS As DataSet
        Dim objStatesDS, objStatusDS, objPriorityDS, objDatabaseDS, objPlatformDS, objSiteDS, objOrganizationDS As DataSet
        Dim objBusinessUnitDS, objDepartmentDS, objAttributeDS, objWorklogDS As DataSet
        Dim objAttDS, objAssociationsDS As DataSet
        Dim objStateDR, objStatusDR, objPriorityDR, objProductDR, objVersionDR As DataRow
        Dim objPlatformDR, objDatabaseDR, objContactDR, objAssetDR, objCompanyDR, objBusinessUnitDR As DataRow
        Dim objSiteDR, objOrganizationDR, objDepartmentDR As DataRow
        Dim objServiceTypeDR, objImpactDR, objUrgencyDR, objIncidentDR As DataRow
        Dim intRows As Integer
        Dim intCount As Integer
        Dim strResult As String
        Dim objCategorization As Object
        Dim objAgentDR, objAgentGroupDR As DataRow
        ' Typed Object so it can stay Nothing when no incident is pending and otherwise hold
        ' whatever was stored in session. The later comparisons with -1 and 0 are late-bound, and
        ' in them Nothing compares as zero, so an absent ID matches neither test.
        Dim RecordLockIncidentID As Object
        Dim strLockOwner As String
        Dim strNewString As String
        Dim strProduct As String
        Dim strCurrentProduct As String
        Dim strOldProduct As String
        ' With tracing set to "False", any runtime error from here on jumps to PROC_ERR, which
        ' resumes at PROC_EXIT and ends the load with no message and with later steps skipped.
        ' With any other setting no handler is installed, so errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        ' Contact logins never see this page. They are sent to their console before any session,
        ' lock or data work is done.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' The label carries client-side script blocks, and its text is kept across postbacks, so
        ' it is emptied before any branch below decides whether to show a new message.
        ErrorMessage.Text = ""
        ' Keeps the browser at the same scroll offset after a postback, which matters because the
        ' dropdown cascades post back mid-page.
        Page.MaintainScrollPositionOnPostBack = True
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 leaves the session culture alone. Any other value changes how
            ' dates and numbers are formatted for the rest of this response.
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If
        'Incident too many logs open fix 
        If Request.QueryString("IncidentID") <> "" Then
            ' Only a numeric IncidentID triggers the switch. A non-numeric value is ignored and
            ' the page carries on with whatever incident the session already holds.
            If IsNumeric(Request.QueryString("IncidentID")) Then
                ClearIncident() ' - so existing incident is first unlocked.
                ' We use a different session variable to temp store the IncidentID for the record lock process
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                ' The requested ID is parked under the try-and-get key, not RecordLockIncidentID.
                ' This lets the lock code further down tell the incident being asked for apart
                ' from the one still held, and release the latter.
                Session.Add("RecordLockIncidentIDTryAndGetLock", Request.QueryString("IncidentID"))
                ' Redirecting to the bare page drops the query string. The lock-and-load path then
                ' runs on a fresh first load, and a refresh does not repeat the switch.
                Response.Redirect("Incident.aspx")
            End If
        End If

        ' Comes after the IncidentID redirect, so a timed-out session that arrives with an ID is
        ' bounced to Incident.aspx first and caught here on the following request.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' This is the page's own CheckPermissions with three arguments. The delete check further
        ' down calls the business object's overload, which also takes login type, login ID and
        ' session ID.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If
        If Not IsPostBack Then
            ' Application("Item") works as a translation table keyed by language name, a space,
            ' and the English phrase. For example, language "English" looks up "English Incident".
            ' Every caption set in this method follows the same key form.
            IncidentLabel.Text = Application("Item")(Session("Language") & " Incident")
        End If
        If Session("ContactViaLDAP") = "Enabled" Then
            ContactInfoViaLDAP.Visible = True
        End If
        If Not IsPostBack Then
            ' Tooltips and translation are applied only on a first load, because control text set
            ' here is carried forward in view state on postbacks.
            LoadToolTip()
        End If

        If Session("Language") <> "English" And IsPostBack = False Then
            Translate()
        End If

        'Set States dropdown and load it
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' EAGet arguments are table, column list, WHERE text, maximum rows, ORDER BY, then
            ' caller identity. A WHERE of "1=1" returns every row up to the 9999 limit.
            objStatesDS = objBC.EAGet("States", "State, ShortName", "1=1", 9999, "State Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objStateDR In objStatesDS.Tables(0).Rows
                ' Text pairs the short name with the full name while the value keeps only the
                ' short name. A row with ShortName "TX" and State "Texas" shows "TX - Texas" with
                ' value "TX".
                State.Items.Add(New ListItem(objStateDR("ShortName").ToString & " - " & objStateDR("State").ToString, objStateDR("ShortName").ToString))
            Next
            objStatesDS.Dispose()
        End If


        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' Only statuses tagged for the Incident module are offered. The same module filter is
            ' applied to priority, SLA, service type, impact, urgency and the categorization
            ' queries.
            objStatusDS = objBC.EAGet("Status", "Status", "EAModule = 'Incident'", 9999, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objStatusDR In objStatusDS.Tables(0).Rows
                Status.Items.Add(New ListItem(objStatusDR("Status").ToString))
            Next
            objStatusDS.Dispose()
        End If

        If StatusReason.Items.Count < 1 Then
            ' StatusReason has no lookup table here. It holds just the placeholder, which later
            ' receives the stored reason text.
            StatusReason.Items.Add("")
        End If

        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            objPriorityDS = objBC.EAGet("Priority", "PriorityID, PriorityValue", "EAModule = 'Incident'", 9999, "PriorityID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objPriorityDR In objPriorityDS.Tables(0).Rows
                ' Same pattern as State: PriorityID 2 with PriorityValue "High" shows "2 - High"
                ' and carries value "2".
                Priority.Items.Add(New ListItem(objPriorityDR("PriorityID").ToString & " - " & objPriorityDR("PriorityValue").ToString, objPriorityDR("PriorityID").ToString))
            Next
            objPriorityDS.Dispose()
        End If


        'Set Categorizations dropdowns and load Product dropdown
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")

            ' Offers products whose module is Incident or unset, and whose Company is blank or
            ' names a group the current login belongs to through GroupMembers. Group by Product
            ' collapses duplicates to one row per product.
            objProductDS = objBC.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objProductDR In objProductDS.Tables(0).Rows
                Product.Items.Add(objProductDR("Product").ToString)
            Next
            objProductDS.Dispose()
        End If

        ' These three lists get a blank only when empty, so at least one item exists on every request. The
        ' cascade below reads SelectedItem on them, and that would be Nothing on an empty list.
        If Version.Items.Count < 1 Then
            Version.Items.Add(" ")
        End If
        If Platform.Items.Count < 1 Then
            Platform.Items.Add(" ")
        End If
        If Database.Items.Count < 1 Then
            Database.Items.Add(" ")
        End If


        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' SLA and VendorSLA run identical queries and are filled independently, so each list
            ' has its own placeholder for the stored value.
            objStatusDS = objBC.EAGet("SLA", "SLAName", "EAModule='Incident' and Enabled = 'TRUE'", 9999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objStatusDR In objStatusDS.Tables(0).Rows
                SLA.Items.Add(objStatusDR("SLAName").ToString)
            Next
            objStatusDS.Dispose()
        End If

        If VendorSLA.Items.Count < 1 Then
            VendorSLA.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            objStatusDS = objBC.EAGet("SLA", "SLAName", "EAModule='Incident' and Enabled = 'TRUE'", 9999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objStatusDR In objStatusDS.Tables(0).Rows
                VendorSLA.Items.Add(objStatusDR("SLAName").ToString)
            Next
            objStatusDS.Dispose()
        End If

        If Vendor.Items.Count < 1 Then
            Vendor.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' Vendors are company rows whose Category is 'Vendor'. Only the name is kept, so text
            ' and value are the same.
            objStatusDS = objBC.EAGet("Company", "CompanyName", "Category = 'Vendor'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objStatusDR In objStatusDS.Tables(0).Rows
                Vendor.Items.Add(objStatusDR("CompanyName").ToString)
            Next
            objStatusDS.Dispose()
        End If

        If VendorContact.Items.Count = 0 Then
            VendorContact.Items.Add("")
        End If

        If CompanyDropDownList.Items.Count < 1 Then
            ' On this first fill each company item's value is its CompanyID. When an incident
            ' loads, the list is rebuilt with the company name as the value, so code reading
            ' SelectedItem.Value sees an ID in one case and a name in the other.
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            objBC = CreateObject("BizClass.NET")
            objCompaniesDS = objBC.EAGet("Company", "CompanyName, CompanyID", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objCompanyDR In objCompaniesDS.Tables(0).Rows
                CompanyDropDownList.Items.Add(New ListItem(objCompanyDR("CompanyName").ToString, objCompanyDR("CompanyID").ToString))
            Next
            objCompaniesDS.Dispose()
        End If

        'Populate the BusinessUnit dropdown if it is empty
        'Note tht there may already be values in the list from the dirty data capture
        If Page.IsPostBack = False Then
            ' Unlike the empty-checked lists above, this list is cleared and rebuilt on every
            ' first load. The placeholder gets value 0, which is stored as the string "0".
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            intCount = 0
            'Load company-level Business Units
            objBC = CreateObject("BizClass.NET")
            ' Only business units not tied to a company, meaning CompanyID 0 or null, are loaded
            ' before an incident or company is chosen.
            objBusinessUnitDS = objBC.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objBusinessUnitDR In objBusinessUnitDS.Tables(0).Rows
                ' intCount tracks the index of the item just added. Index 0 is the placeholder, so
                ' the n-th row lands at index n and its text and ID value can be set by position.
                intCount = intCount + 1
                BusinessUnit.Items.Add(objBusinessUnitDR("BusinessUnitName").ToString)
                BusinessUnit.Items(intCount).Text = objBusinessUnitDR("BusinessUnitName").ToString
                BusinessUnit.Items(intCount).Value = objBusinessUnitDR("BusinessUnitID").ToString
            Next
            objBusinessUnitDS.Dispose()
        End If
        ' On a postback whose list came back empty, a single blank with value 0 is added so later
        ' SelectedItem reads do not return Nothing.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Populate the Site dropdown if it is empty
        'Note tht there may already be values in the list from the dirty data capture
        If Page.IsPostBack = False Then
            SiteDropDownList.Items.Clear()
            SiteDropDownList.Items.Add(" ")
            SiteDropDownList.Items(0).Text = " "
            SiteDropDownList.Items(0).Value = 0
            intCount = 0
            'Load company-level Sites

            objBC = CreateObject("BizClass.NET")
            ' Sites start filtered to those with neither a business unit nor a company, which is
            ' the top of the unfiltered cascade.
            objSiteDS = objBC.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objSiteDR In objSiteDS.Tables(0).Rows
                ' A row with a null name is skipped without advancing intCount, so the counter
                ' still points at the last item actually added.
                If IsDBNull(objSiteDR("SiteName")) Then
                Else
                    intCount = intCount + 1
                    SiteDropDownList.Items.Add(objSiteDR("SiteName").ToString)
                    SiteDropDownList.Items(intCount).Text = objSiteDR("SiteName").ToString
                    SiteDropDownList.Items(intCount).Value = objSiteDR("SiteID").ToString
                End If
            Next
            objSiteDS.Dispose()
            objBC = Nothing
        End If
        If SiteDropDownList.Items.Count < 1 Then
            SiteDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Populate the Organization dropdown if it is empty
        'Note that there may already be values in the list from the dirty data capture
        If Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            intCount = 0
            'Load company-level Organizations
            objBC = CreateObject("BizClass.NET")
            ' Organizations start limited to rows with no site, business unit or company, which
            ' mirrors the site filter one level down.
            objOrganizationDS = objBC.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objOrganizationDR In objOrganizationDS.Tables(0).Rows
                If IsDBNull(objOrganizationDR("OrganizationName")) Then
                Else
                    intCount = intCount + 1
                    Organization.Items.Add(objOrganizationDR("OrganizationName").ToString)
                    Organization.Items(intCount).Text = objOrganizationDR("OrganizationName").ToString
                    Organization.Items(intCount).Value = objOrganizationDR("OrganizationID").ToString
                End If
            Next
            objOrganizationDS.Dispose()
            objBC = Nothing
        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Populate the Department dropdown if it is empty
        'Note tht there may already be values in the list from the dirty data capture
        If Page.IsPostBack = False Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            intCount = 0

            objBC = CreateObject("BizClass.NET")
            ' Departments start limited to rows with all four parent IDs zero or null.
            objDepartmentDS = objBC.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objDepartmentDR In objDepartmentDS.Tables(0).Rows
                If IsDBNull(objDepartmentDR("DepartmentName")) Then
                Else
                    intCount = intCount + 1
                    Department.Items.Add(objDepartmentDR("DepartmentName").ToString)
                    Department.Items(intCount).Text = objDepartmentDR("DepartmentName").ToString
                    Department.Items(intCount).Value = objDepartmentDR("DepartmentID").ToString
                End If
            Next
            objDepartmentDS.Dispose()
            objBC = Nothing
        End If
        If Department.Items.Count < 1 Then
            Department.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        If ContactID.Items.Count < 1 Then
            ContactID.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' Seeds a default contact search filter for the session, leaving any existing value
            ' untouched. The contact query below uses its own WHERE text.
            If IsNothing(Session("IncidentContactSearchCriteria")) = True Then
                Session.Add("IncidentContactSearchCriteria", "1=1")
            End If
            ' A contact login is limited to its own ContactID, with quotes doubled for the WHERE
            ' text. Every other login type gets all contacts.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                objContactDS = objBC.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                objContactDS = objBC.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            For Each objContactDR In objContactDS.Tables(0).Rows
                If IsDBNull(objContactDR("ContactID")) Then
                Else
                    ContactID.Items.Add(New ListItem(objContactDR("ContactID").ToString))
                End If
            Next
            objContactDS.Dispose()
            objBC = Nothing
        End If

        ' The test is fewer than two items because the list is treated as unfilled when it holds
        ' only the placeholder. It is then cleared and rebuilt as a blank, every group not marked
        ' Inactive except Contacts, and a trailing blank.
        If AssignedToGroup.Items.Count < 2 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            objAgentGroupDS = objBC.EAGet("Groups", "GroupName", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 99999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objAgentGroupDR In objAgentGroupDS.Tables(0).Rows
                AssignedToGroup.Items.Add(objAgentGroupDR("GroupName").ToString)
            Next
            AssignedToGroup.Items.Add(" ")
            objAgentGroupDS.Dispose()
            objBC = Nothing
        End If

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")    'Once again objects in proc reused
            ' AssignedTo and Manager both list every agent whose status is not Absent, using the
            ' higher 99999-row limit.
            objAgentsDS = objBC.EAGet("Agents", "AgentID", "AgentStatus <> 'Absent'", 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objAgentDR In objAgentsDS.Tables(0).Rows
                AssignedTo.Items.Add(objAgentDR("AgentID").ToString)
            Next
            objAgentsDS.Dispose()
            objBC = Nothing
        End If

        If Manager.Items.Count < 1 Then
            Manager.Items.Clear()
            Manager.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")    'Once again objects in proc reused
            objAgentsDS = objBC.EAGet("Agents", "AgentID", "AgentStatus <> 'Absent'", 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objAgentDR In objAgentsDS.Tables(0).Rows
                Manager.Items.Add(objAgentDR("AgentID").ToString)
            Next
            objAgentsDS.Dispose()
            objBC = Nothing
        End If

        If ServiceType.Items.Count < 1 Then
            ServiceType.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            ' The query selects every column, but only the ServiceType column is used. Impact and
            ' Urgency below follow the same shape.
            objServiceTypeDS = objBC.EAGet("ServiceType", "*", "EAModule='Incident'", 99999, "ServiceType Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objServiceTypeDR In objServiceTypeDS.Tables(0).Rows
                ServiceType.Items.Add(objServiceTypeDR("ServiceType").ToString)
            Next
            objServiceTypeDS.Dispose()
            objBC = Nothing
        End If

        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            objImpactDS = objBC.EAGet("Impact", "*", "EAModule='Incident'", 99999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objImpactDR In objImpactDS.Tables(0).Rows
                Impact.Items.Add(objImpactDR("Impact").ToString)
            Next
            objImpactDS.Dispose()
            objBC = Nothing
        End If

        If Urgency.Items.Count < 1 Then
            Urgency.Items.Add(" ")
            objBC = CreateObject("BizClass.NET")
            objUrgencyDS = objBC.EAGet("Urgency", "*", "EAModule='Incident'", 99999, "Urgency Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objUrgencyDR In objUrgencyDS.Tables(0).Rows
                Urgency.Items.Add(objUrgencyDR("Urgency").ToString)
            Next
            objUrgencyDS.Dispose()
            objBC = Nothing
        End If

        ' Check to see if users has permission to Delete Incidents
        objBC = CreateObject("BizClass.NET")
        ' The business object's permission check decides whether the Delete button starts out
        ' enabled for this login.
        blnFound = objBC.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBC = Nothing
        If blnFound = False Then
            DeleteIncident.Enabled = False
        End If
        'Makes generic translation routine possible; this must be called from the master page so that the right language is set
        If Session("Language") <> "English" And IsPostBack = False Then
            Translate()
        End If
        ' StartNewIncident acts as a one-shot flag. The form is cleared once, and the flag is then
        ' set to "False" so the next load does not clear it again.
        If Session("StartNewIncident") = "True" Then
            ClearIncident()
            Session.Remove("StartNewIncident")
            Session.Add("StartNewIncident", "False")
        End If

        'We use separate sessions vars to make sure that we only try to release the IncidentID we are leaving when we leave
        If IsNothing(Session("RecordLockIncidentIDTryAndGetLock")) = False Then
            ' Copies the pending ID into a local variable. If no incident is pending, the local
            ' stays Nothing for all the tests that follow.
            RecordLockIncidentID = Session("RecordLockIncidentIDTryAndGetLock")
        End If

        If IsNothing(RecordLockIncidentID) Then
            'No incidentID.  It is possible that we have just switched to a different incident.  But can't check Session("RecordLockIncidentID" since it has not been created yet., so do nothing'
        Else
            ' We should have a valid IncidentID value here.  If it is numeric then transfer the currently checked-out IncidentID into the session var
            If IsNumeric(RecordLockIncidentID) Then
                ' Remove followed by Add rewrites the same value under the same key. A non-numeric
                ' value is simply left where it was.
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Add("RecordLockIncidentIDTryAndGetLock", RecordLockIncidentID)
            End If
        End If

        If IsNothing(RecordLockIncidentID) Then
            ' Without a pending incident, the actions that need an existing record are switched
            ' off before any lock or load work.
            DeleteIncident.Enabled = False
            CreateProblem.Enabled = False
            CreateChange.Enabled = False
            RelateToProblem.Enabled = False
            PrintIncident.Enabled = False
            CreateKB.Enabled = False
        End If

        ' A pending value of -1 means the license has expired. The message is sent as a
        ' client-side VBScript MsgBox inside the label, and the method returns at once, skipping
        ' SetLoginView and everything else below.
        If RecordLockIncidentID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Locking and loading happen only on a first load with a pending ID. Postbacks rely on the
        ' values already in the controls.
        If Not IsNothing(RecordLockIncidentID) And Not IsPostBack Then
            strOwner = Replace(Session("LoginID"), "'", "''")

            If Not IsNothing(Session("RecordLockIncidentID")) Then
                objBC = CreateObject("BizClass.NET")
                ' Drops this login's lock on the incident it previously held, using EAModuleID,
                ' the module name and the owner, before a lock on the newly requested one is
                ' attempted.
                blnFound = objBC.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockIncidentID") & " And EAModule = 'Incident' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBC = Nothing

                '05 Sep 2006 - Remove current record lock.
            End If

            ' Only positive IDs go through locking. Zero or a negative value other than -1 skips
            ' straight to reading the record.
            If RecordLockIncidentID > 0 Then
                objBC = CreateObject("BizClass.NET")
                ' Attempts the lock first, then asks who owns it. The pair of results decides
                ' among three outcomes: locked by someone else, relocked by this user, or relock
                ' refused.
                blnFound = objBC.getRecordLock(RecordLockIncidentID, strOwner, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBC = Nothing
                '05 Sep 2006 - Check record lock, only get a new lock if there is not an existing lock!

                objBC = CreateObject("BizClass.NET")
                strLockOwner = objBC.checkRecordLock(RecordLockIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBC = Nothing

                ' Example: user A opens incident 42 while B holds it. getRecordLock returns False
                ' and checkRecordLock returns "B", so A sees the locked message naming B, the page
                ' is made read-only, and 42 is still recorded as the held incident.
                If blnFound = False And strLockOwner <> Session("LoginID") Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & " " & Application("Item")(Session("Language") & " The Lock Owner is") & " " & strLockOwner & ".""" & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    '25Nov2005 - GF1180
                    Session.Remove("RecordLockIncidentID")
                    ' The ID is recorded even though the lock is not held, so leaving the page
                    ' later still targets this incident.
                    Session.Add("RecordLockIncidentID", RecordLockIncidentID)
                    LockIncident()

                Else
                    '05 Sep 2006 - If the repeated lock was by the same user, unlock to generate an audit log.
                    If strLockOwner = Session("LoginID") Then
                        ' Whenever this login is reported as owner, its lock is deleted and taken
                        ' again, whatever the first getRecordLock returned.
                        objBC = CreateObject("BizClass.NET")
                        blnFound = objBC.deleteRecordLock(RecordLockIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        objBC = Nothing
                    End If

                    objBC = CreateObject("BizClass.NET")
                    blnFound = objBC.getRecordLock(RecordLockIncidentID, strOwner, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objBC = Nothing

                    ' If the second attempt fails, the page is locked with the generic message.
                    ' That message has no owner name because the owner is not looked up again.
                    If blnFound = False Then
                        Session.Remove("RecordLockIncidentID")
                        Session.Add("RecordLockIncidentID", RecordLockIncidentID)
                        LockIncident()
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Else
                        '25Nov2005 - GF1180
                        Session.Remove("RecordLockIncidentID")
                        ' With the lock held, the ID becomes the session's checked-out incident,
                        ' which the next switch will release.
                        Session.Add("RecordLockIncidentID", RecordLockIncidentID)

                    End If
                End If
            End If

            If Not IsNothing(Session("WorklogTimeEntryRedirect")) Then
                If Session("WorklogTimeEntryRedirect") = "True" Then
                    ' The worklog redirect happens after the lock is taken and before the record
                    ' is read. The flag is not cleared here, so it keeps redirecting until other
                    ' code resets it.
                    Response.Redirect("Worklog.aspx")
                End If
            End If

            'Get the incident record from the database

            objBC = CreateObject("BizClass.NET")
            ' The row limit of 1 and descending order ask for a single incident row. The pending
            ' ID is placed into the WHERE text as is.
            objIncidentDS = objBC.EAGet("Incident", "*", "IncidentID = " & RecordLockIncidentID, 1, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When no row matches, both lock keys are removed so the next load starts with no
            ' incident, the not-found message is shown, and the method returns.
            If objIncidentDS.Tables(0).Rows.Count < 1 Then
                objIncidentDS.Dispose()
                '25Nov2005 - GF1180
                objBC = Nothing
                Session.Remove("RecordLockIncidentIDTryAndGetLock")
                Session.Remove("RecordLockIncidentID")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Incident could not be found in the Database. Please check the Incident ID."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' All field assignments below read from this single row, and each string-converted
            ' column is written to a text box or to a dropdown's item 0.
            objIncidentDR = objIncidentDS.Tables(0).Rows(0)

            'Put the incident record values into the incident detail page
            IncidentID.Text = RecordLockIncidentID
            ' The label is, for example, the translated "Incident" plus " 42". It is set again
            ' below from the row's own IncidentID column.
            IncidentLabel.Text = Application("Item")(Session("Language") & " Incident") & " " & RecordLockIncidentID
            If IsDBNull(objIncidentDR("FirstName").ToString) Then
            Else
                FirstName.Text = objIncidentDR("FirstName").ToString
            End If
            If IsDBNull(objIncidentDR("StatusReason").ToString) Then
            Else
                ' The stored reason replaces the placeholder text. With nothing else selected, a
                ' dropdown shows its first item, so the reason becomes the visible value.
                StatusReason.Items(0).Text = objIncidentDR("StatusReason").ToString
            End If
            If IsDBNull(objIncidentDR("Impact").ToString) Then
            Else
                ' Items added with Add(String) carry no separate value, so Value reads back the
                ' Text. Overwriting item 0's text therefore also changes what SelectedItem.Value
                ' returns.
                Impact.Items(0).Text = objIncidentDR("Impact").ToString
                Impact.SelectedIndex = 0
            End If
            If IsDBNull(objIncidentDR("Urgency").ToString) Then
            Else
                Urgency.Items(0).Text = objIncidentDR("Urgency").ToString
                Urgency.SelectedIndex = 0
            End If
            If IsDBNull(objIncidentDR("ServiceType").ToString) Then
            Else
                ServiceType.Items(0).Text = objIncidentDR("ServiceType").ToString
                ServiceType.SelectedIndex = 0
            End If
            If IsDBNull(objIncidentDR("Manager").ToString) Then
            Else
                Manager.Items(0).Text = objIncidentDR("Manager").ToString
            End If
            If IsDBNull(objIncidentDR("VendorSLA").ToString) Then
            Else
                VendorSLA.Items(0).Text = objIncidentDR("VendorSLA").ToString
            End If
            If IsDBNull(objIncidentDR("LastName").ToString) Then
            Else
                LastName.Text = objIncidentDR("LastName").ToString
            End If
            If IsDBNull(objIncidentDR("VendorName").ToString) Then
            Else
                Vendor.SelectedIndex = 0
                ' Selecting index 0 first makes SelectedItem the placeholder, so setting its text
                ' rewrites item 0 rather than whatever item view state had selected.
                Vendor.SelectedItem.Text = objIncidentDR("VendorName").ToString
            End If
            If IsDBNull(objIncidentDR("Ticket").ToString) Then
            Else
                Ticket.Text = objIncidentDR("Ticket").ToString
            End If
            If IsDBNull(objIncidentDR("VendorContact").ToString) Then
            Else
                ' VendorContact may have been left empty, and SelectedItem on an empty list is
                ' Nothing, so a blank is added before it is selected.
                If VendorContact.Items.Count < 1 Then
                    VendorContact.Items.Add("")
                End If
                VendorContact.SelectedIndex = 0
                VendorContact.SelectedItem.Text = objIncidentDR("VendorContact").ToString
            End If
            If IsDBNull(objIncidentDR("VendorEmail").ToString) Then
            Else
                VendorEmail.Text = objIncidentDR("VendorEmail").ToString
            End If
            If IsDBNull(objIncidentDR("VendorPhone").ToString) Then
            Else
                VendorPhone.Text = objIncidentDR("VendorPhone").ToString
            End If


            If IsDBNull(objIncidentDR("AssignedDate").ToString) Then
            Else
                AssignedDate.Text = objIncidentDR("AssignedDate").ToString
            End If
            If IsDBNull(objIncidentDR("LastModifiedBy").ToString) Then
            Else
                LastModifiedBy.Text = objIncidentDR("LastModifiedBy").ToString
            End If
            If IsDBNull(objIncidentDR("LastModifiedDate").ToString) Then
            Else
                LastModifiedDate.Text = objIncidentDR("LastModifiedDate").ToString
            End If
            If IsDBNull(objIncidentDR("StartDate").ToString) Then
            Else
                StartDate.Text = objIncidentDR("StartDate").ToString
            End If
            If IsDBNull(objIncidentDR("ResolutionDate").ToString) Then
            Else
                ResolutionDate.Text = objIncidentDR("ResolutionDate").ToString
            End If
            If IsDBNull(objIncidentDR("ContactPhone").ToString) Then
            Else
                Phone.Text = objIncidentDR("ContactPhone").ToString
            End If
            If IsDBNull(objIncidentDR("ContactEMail").ToString) Then
            Else
                EMail.Text = objIncidentDR("ContactEmail").ToString
            End If
            If IsDBNull(objIncidentDR("Address").ToString) Then
            Else
                Address.Text = objIncidentDR("Address").ToString
            End If
            If IsDBNull(objIncidentDR("City").ToString) Then
            Else
                City.Text = objIncidentDR("City").ToString
            End If

            ' Removing the key first stops a resolution summary from a previously opened incident
            ' from staying in session when this incident is loaded.
            Session.Remove("IncidentResolution")
            If IsDBNull(objIncidentDR("ResolutionSummary").ToString) Then

            Else
                Session.Add("IncidentResolution", objIncidentDR("ResolutionSummary").ToString)
            End If
            If IsDBNull(objIncidentDR("CreateDate").ToString) Then
            Else
                CreateDate.Text = objIncidentDR("CreateDate").ToString
            End If
            If IsDBNull(objIncidentDR("Outbound").ToString) Then
            Else
                Session.Remove("PreDefinedServiceRequestID")
                ' The Outbound column is kept in session under the PreDefinedServiceRequestID key
                ' rather than shown on the page.
                Session.Add("PreDefinedServiceRequestID", objIncidentDR("Outbound").ToString)
            End If

            If IsDBNull(objIncidentDR("ContactID").ToString) Then
            Else
                ContactID.Items(0).Text = objIncidentDR("ContactID").ToString
                ContactID.SelectedIndex = 0
            End If

            If IsDBNull(objIncidentDR("IncidentID").ToString) Then
            Else
                IncidentID.Text = objIncidentDR("IncidentID").ToString
                IncidentLabel.Text = Application("Item")(Session("Language") & " Incident") & " " & objIncidentDR("IncidentID").ToString
                Session.Remove("CurrentIncidentID")
                ' CurrentIncidentID holds the ID exactly as read from the row.
                Session.Add("CurrentIncidentID", objIncidentDR("IncidentID").ToString)
            End If
            'Check for ProblemID on load of Incident.ASPX
            If IsDBNull(objIncidentDR("ProblemID").ToString) Then
            Else
                ' Only a numeric ProblemID links a problem. The button caption becomes, for
                ' example, "Problem 17", and in English the tooltip names both the problem and
                ' this incident.
                If IsNumeric(objIncidentDR("ProblemID").ToString) Then
                    Session.Remove("IncidentProblemID")
                    Session.Add("IncidentProblemID", objIncidentDR("ProblemID").ToString)
                    CreateProblem.Text = Application("Item")(Session("Language") & " Problem") & " " & objIncidentDR("ProblemID").ToString
                    If Session("Language") = "English" Then
                        CreateProblem.ToolTip = "Click here to view Problem " & objIncidentDR("ProblemID").ToString & " which was created by Incident " & IncidentID.Text
                    End If
                End If
            End If

            If IsDBNull(objIncidentDR("EAModuleID").ToString) Then
            Else
                ' The EAModuleID column is treated as a linked Change number. When numeric it goes
                ' to session and into the Change button caption, in the same form as the problem
                ' link.
                If IsNumeric(objIncidentDR("EAModuleID").ToString) Then
                    Session.Remove("IncidentChangeID")
                    Session.Add("IncidentChangeID", objIncidentDR("EAModuleID").ToString)
                    CreateChange.Text = Application("Item")(Session("Language") & " Change") & " " & objIncidentDR("EAModuleID").ToString
                    If Session("Language") = "English" Then
                        CreateChange.ToolTip = "Click here to view Change " & objIncidentDR("EAModuleID").ToString & " which was created by Incident " & IncidentID.Text
                    End If
                End If
            End If

            'bz2952 - removes the 1900-01-01 date assigned to assign date

            If IsDBNull(objIncidentDR("AssignedDate").ToString) Then
            Else
                If objIncidentDR("AssignedDate").ToString = "1900-01-01" Then
                    AssignedDate.Text = ""
                Else
                    AssignedDate.Text = objIncidentDR("AssignedDate").ToString
                End If
            End If
            If IsDBNull(objIncidentDR("ServiceType").ToString) Then
            Else
                ServiceType.Items(0).Text = objIncidentDR("ServiceType").ToString
            End If
            If IsDBNull(objIncidentDR("CallDuration").ToString) Then
            Else
                Duration.Text = objIncidentDR("CallDuration").ToString
            End If
            If IsDBNull(objIncidentDR("Sequence").ToString) Then
            Else
                Sequence.Text = objIncidentDR("Sequence").ToString
            End If

            If IsDBNull(objIncidentDR("KBID").ToString) Then
                CreateKB.Text = Application("Item")(Session("Language") & " Create Knowledge")
                Session.Remove("IncidentKBID")
            Else
                ' A numeric KBID turns the button into a "KB n" link and stores the ID. Any other
                ' value leaves the "Create Knowledge" caption and removes the stored KB ID.
                If IsNumeric(objIncidentDR("KBID").ToString) Then
                    CreateKB.Text = "KB " & objIncidentDR("KBID").ToString
                    CreateKB.Enabled = True
                    Session.Remove("IncidentKBID")
                    Session.Add("IncidentKBID", objIncidentDR("KBID").ToString)
                Else
                    CreateKB.Text = Application("Item")(Session("Language") & " Create Knowledge")
                    Session.Remove("IncidentKBID")
                End If
            End If

            If IsDBNull(objIncidentDR("State").ToString) Then
            Else
                State.Items(0).Text = objIncidentDR("State").ToString
                ' Both text and value become the stored short name, so the item shows "TX" rather
                ' than the "TX - Texas" form used in the list.
                State.Items(0).Value = objIncidentDR("State").ToString
                State.SelectedIndex = 0
            End If
            If IsDBNull(objIncidentDR("Zip").ToString) Then
            Else
                Zip.Text = objIncidentDR("Zip").ToString
            End If
            If IsDBNull(objIncidentDR("Submitter").ToString) Then
            Else
                Submitter.Text = objIncidentDR("Submitter").ToString
            End If
            If IsDBNull(objIncidentDR("Summary").ToString) Then
            Else
                Summary.Text = objIncidentDR("Summary").ToString
            End If
            If IsDBNull(objIncidentDR("VendorName").ToString) Then
            Else
                Vendor.SelectedIndex = 0
                Vendor.SelectedItem.Text = objIncidentDR("VendorName").ToString
            End If

            If IsDBNull(objIncidentDR("Priority").ToString) Then
            Else
                Priority.Items(0).Text = objIncidentDR("Priority").ToString
                ' As with State, the stored priority ID becomes both text and value of item 0.
                Priority.Items(0).Value = objIncidentDR("Priority").ToString
                Priority.SelectedIndex = 0
            End If

            If IsDBNull(objIncidentDR("Status").ToString) Then
                Session.Remove("OriginalIncidentSTatus")
            Else
                Status.Items(0).Text = objIncidentDR("Status").ToString
                Status.Items(0).Value = objIncidentDR("Status").ToString
                Status.SelectedIndex = 0
                Session.Remove("OriginalIncidentStatus")
                ' Keeps the status as read from the database, separate from whatever the dropdown
                ' holds after the user edits it.
                Session.Add("OriginalIncidentStatus", objIncidentDR("Status").ToString)
            End If

            If IsDBNull(objIncidentDR("SLAName").ToString) Then
            Else
                SLA.Items(0).Text = objIncidentDR("SLAName").ToString
            End If

            If IsDBNull(objIncidentDR("AssignedToGroup").ToString) Then
            Else
                AssignedToGroup.Items(0).Text = objIncidentDR("AssignedToGroup").ToString
            End If

            If IsDBNull(objIncidentDR("AssignedTo").ToString) Then
            Else
                AssignedTo.Items(0).Text = objIncidentDR("AssignedTo").ToString
            End If
            ' The check relies on item 0's value following its text. A non-empty stored group
            ' makes it non-empty, while an empty stored group leaves the text and value empty and
            ' skips the member rebuild.
            If AssignedToGroup.SelectedItem.Value <> "" Then
                If IsDBNull(objIncidentDR("AssignedTo").ToString) Then
                    AssignedTo.Items(0).Text = " "
                Else
                    AssignedTo.Items(0).Text = objIncidentDR("AssignedTo").ToString
                End If

                objBC = CreateObject("BizClass.NET")
                ' Joins GroupMembers, Groups and Agents in the WHERE text to list agents in the
                ' selected group whose status is Available, capped at 200 rows and ordered by
                ' agent ID.
                objMembersDS = objBC.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The stored agent is saved before Clear, because Clear discards item 0.
                strResult = AssignedTo.Items(0).Text

                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(strResult)
                AssignedTo.Items.Add("")
                ' Example: stored group "Desk" with agent "jdoe", and available members jdoe and
                ' asmith. The list becomes "jdoe", "", "asmith", " ", because the stored agent is
                ' not added a second time.
                For Each objAgentGroupDR In objMembersDS.Tables(0).Rows
                    If Not (IsDBNull(objAgentGroupDR("AgentID"))) Then
                        If objAgentGroupDR("AgentID").ToString <> strResult Then
                            AssignedTo.Items.Add(objAgentGroupDR("AgentID").ToString)
                        End If
                    End If
                Next
                objMembersDS.Dispose()
                objBC = Nothing
                AssignedTo.Items.Add(" ")

                AssignedTo.Items(0).Text = strResult
            End If
            If IsDBNull(objIncidentDR("Product").ToString) Then
                Product.Items.Add(" ")
            Else

                ' The stored product goes first and a blank second, followed by the allowed
                ' products, so item 0 keeps showing the incident's product.
                Product.Items.Clear()
                Product.Items.Add(objIncidentDR("Product").ToString)
                Product.Items.Add(" ")
                objBC = CreateObject("BizClass.NET")

                objProductDS = objBC.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objProductDR In objProductDS.Tables(0).Rows
                    If IsDBNull(objProductDR("Product")) Then
                    Else
                        Product.Items.Add(objProductDR("Product").ToString)
                    End If
                Next
                objProductDS.Dispose()
                objBC = Nothing
                If Not IsDBNull(objIncidentDR("Product").ToString) Then
                    ' Unlike most placeholders, the product's value is set explicitly. The
                    ' Platform query tests that value against a single space.
                    Product.Items(0).Value = objIncidentDR("Product").ToString
                End If
            End If


            ' The Version list is rebuilt only when a non-blank product is shown. Its choices are
            ' the distinct versions for that product in the Incident module or in no module.
            If (IsDBNull(objIncidentDR("Version").ToString)) = False And Product.SelectedItem.Text <> " " Then
                strCurrentProduct = Product.SelectedItem.Text
                Version.Items.Clear()
                Version.Items.Add(objIncidentDR("Version").ToString)
                Version.Items.Add(" ")
                objBC = CreateObject("BizClass.NET")
                objVersionDS = objBC.EASelect("Select Distinct Version from Categorizations where Product = '" & Replace(strCurrentProduct, "'", "''") & "' And (EAModule = 'Incident' or EAModule = '' or EAModule Is Null)", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objVersionDR In objVersionDS.Tables(0).Rows
                    If IsDBNull(objVersionDR("Version")) Then
                    Else
                        Version.Items.Add(objVersionDR("Version").ToString)
                    End If
                Next
                objVersionDS.Dispose()
                objBC = Nothing
            Else
                Version.Items.Add(" ")
            End If
            ' Platform needs both product and version to be non-blank. The stored platform goes
            ' first, then the distinct platforms for that pair.
            If (IsDBNull(objIncidentDR("Platform").ToString)) = False And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " Then
                Platform.Items.Clear()
                Platform.Items.Add(objIncidentDR("Platform").ToString)
                Platform.Items.Add(" ")
                ' Version of the following line of  code difer in the Incident page 
                Dim aryCategorizations5(4) As Object
                If Not Product.SelectedItem.Value = " " Then
                    ' If product or version holds the single-space value, its array slot stays
                    ' Nothing, which concatenates as an empty string in the query text below.
                    aryCategorizations5(0) = Replace(Product.SelectedItem.Text, "'", "''")
                End If
                If Not Version.SelectedItem.Value = " " Then
                    aryCategorizations5(1) = Replace(Version.SelectedItem.Text, "'", "''")
                End If
                aryCategorizations5(2) = " "
                aryCategorizations5(3) = " "
                objBC = CreateObject("BizClass.NET")
                objPlatformDS = objBC.EASelect("Select Distinct Platform from Categorizations where Product = '" & aryCategorizations5(0) & "' and Version = '" & aryCategorizations5(1) & "' And ( EAModule = 'Incident' or EAModule = '' or EAModule Is Null )", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objPlatformDR In objPlatformDS.Tables(0).Rows
                    If IsDBNull(objPlatformDR("Platform")) Then
                    Else
                        Platform.Items.Add(objPlatformDR("Platform").ToString)
                    End If
                Next
                objPlatformDS.Dispose()
                objBC = Nothing
            Else
                Platform.Items.Add(" ")
            End If

            ' Database choices need product, version and platform. The stored database goes first,
            ' then the distinct DB values for that combination.
            If (IsDBNull(objIncidentDR("DB").ToString)) = False And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> "  " And Platform.SelectedItem.Text <> " " Then
                ' Version of the following line of  code difer in the Incident page
                Database.Items.Clear()
                Database.Items.Add(objIncidentDR("DB").ToString)
                Database.Items.Add(" ")
                Dim aryCategorizations5(4) As Object
                aryCategorizations5(0) = Replace(Product.SelectedItem.Text, "'", "''")
                aryCategorizations5(1) = Replace(Version.SelectedItem.Text, "'", "''")
                aryCategorizations5(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                aryCategorizations5(3) = ""

                objBC = CreateObject("BizClass.NET")
                objDatabaseDS = objBC.EASelect("Select Distinct DB from Categorizations where Product = '" & aryCategorizations5(0) & "' and Version = '" & aryCategorizations5(1) & "' and Platform = '" & aryCategorizations5(2) & "' And (EAModule = 'Incident'  or EAModule = '' or EAModule Is Null)", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objDatabaseDR In objDatabaseDS.Tables(0).Rows
                    If IsDBNull(objDatabaseDR("DB")) Then
                    Else
                        Database.Items.Add(objDatabaseDR("DB").ToString)
                    End If
                Next
                objDatabaseDS.Dispose()
                objBC = Nothing
                If Session("GroupAssignments") = "Enabled" Then
                    ' For group assignment the raw Value strings are passed, without quote
                    ' doubling. Slot 3 is empty and slot 4 is left Nothing in the five-element
                    ' array.
                    aryCategorizations5(0) = Product.SelectedItem.Value
                    aryCategorizations5(1) = Version.SelectedItem.Value
                    aryCategorizations5(2) = Platform.SelectedItem.Value
                    aryCategorizations5(3) = ""

                    objBC = CreateObject("BizClass.NET")
                    ' Groups returned for this categorization are appended after a new blank to
                    ' the existing AssignedToGroup list, so the list can hold the same group name
                    ' more than once.
                    objAgentGroupDS = objBC.getAssignToGroup("Incident", aryCategorizations5, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    AssignedToGroup.Items.Add(" ")
                    For Each objAgentGroupDR In objAgentGroupDS.Tables(0).Rows
                        If IsDBNull(objAgentGroupDR("GroupName")) Then
                        Else
                            AssignedToGroup.Items.Add(objAgentGroupDR("GroupName").ToString)
                        End If
                    Next
                    objAgentGroupDS.Dispose()
                    objBC = Nothing
                End If
            Else
                Database.Items.Add(" ")
            End If

            AssetDropDownList.Items.Clear()
            If IsDBNull(objIncidentDR("IncidentAssetID").ToString) Then
                AssetDropDownList.Items.Add(" ")
            Else
                AssetDropDownList.Items.Add(" ")
                AssetDropDownList.Items.Add(" ")
                ' A second blank is added, and item 0 then takes the stored asset ID, so the
                ' stored asset shows first while a blank choice stays at index 1.
                AssetDropDownList.Items(0).Text = objIncidentDR("IncidentAssetID").ToString
            End If
            objBC = CreateObject("BizClass.NET")
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                objAssetDS = objBC.EAGet("Asset", "Asset", "Owner = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' For agents, the asset list is limited to assets owned by the selected contact,
                ' whose item 0 was set from the incident row.
                objAssetDS = objBC.EAGet("Asset", "Asset", "Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 999, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            For Each objAssetDR In objAssetDS.Tables(0).Rows
                If IsDBNull(objAssetDR("Asset")) Then
                Else
                    AssetDropDownList.Items.Add(objAssetDR("Asset").ToString)
                End If
            Next
            objAssetDS.Dispose()
            objBC = Nothing

            'Create the Company drop down list
            CompanyDropDownList.Items.Clear()

            If IsDBNull(objIncidentDR("CompanyName").ToString) Then
            Else
                ' Here both text and value are the company name, unlike the first fill, which used
                ' CompanyID as the value.
                CompanyDropDownList.Items.Add(New ListItem(objIncidentDR("CompanyName").ToString, objIncidentDR("CompanyName").ToString))

            End If
            ' A blank item is always added, so SelectedItem is never Nothing for the
            ' filter-building step below.
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            objBC = CreateObject("BizClass.NET")
            objCompanyDS = objBC.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objCompanyDR In objCompanyDS.Tables(0).Rows
                CompanyDropDownList.Items.Add(New ListItem(objCompanyDR("CompanyName").ToString, objCompanyDR("CompanyName").ToString))
            Next
            objCompanyDS.Dispose()
            objBC = Nothing

            'Create the BusinessUnit drop down list
            BusinessUnit.Items.Clear()
            If IsDBNull(objIncidentDR("BusinessUnit").ToString) Then
            Else
                ' The stored business unit becomes item 0. The units matching the company filter
                ' follow, and a trailing blank is added at the end.
                BusinessUnit.Items.Add(New ListItem(objIncidentDR("BusinessUnit").ToString, objIncidentDR("BusinessUnit").ToString))

            End If

            'Create a WHERE clause to filter the EAGet
            If IsNothing(CompanyDropDownList.SelectedItem) Then
            Else
                ' A blank company selects business units with no company. Any other name produces
                ' a CompanyName filter, and this string then grows through the Site, Organization
                ' and Department queries.
                If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                    strNewString = "(CompanyID = 0 or CompanyID Is Null) "
                Else
                    strNewString = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If

            End If

            objBC = CreateObject("BizClass.NET")
            objBusinessUnitDS = objBC.EAGet("BusinessUnit", "BusinessUnitName", strNewString, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objBusinessUnitDR In objBusinessUnitDS.Tables(0).Rows
                If Not (IsDBNull(objBusinessUnitDR("BusinessUnitName"))) Then
                    BusinessUnit.Items.Add(New ListItem(objBusinessUnitDR("BusinessUnitName").ToString, objBusinessUnitDR("BusinessUnitName").ToString))
                End If
            Next
            objBusinessUnitDS.Dispose()
            objBC = Nothing
            BusinessUnit.Items.Add(New ListItem("", ""))

            'Create the Site drop down list
            SiteDropDownList.Items.Clear()
            If IsDBNull(objIncidentDR("Site").ToString) Then
            Else
                SiteDropDownList.Items.Add(New ListItem(objIncidentDR("Site").ToString, objIncidentDR("Site").ToString))
            End If

            If IsNothing(BusinessUnit.SelectedItem) Then
            Else
                If Trim(BusinessUnit.SelectedItem.Text) = "" Then
                Else
                    ' Len of a Nothing string is 0, so this works even if no filter has been set
                    ' yet. Example: company "Acme" and unit "East" give "CompanyName = 'Acme' And
                    ' BusinessUnitName = 'East'".
                    If Len(strNewString) = 0 Then
                        strNewString = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strNewString = strNewString & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If

                End If
            End If

            objBC = CreateObject("BizClass.NET")
            objSiteDS = objBC.EAGet("Site", "SiteName", strNewString, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objSiteDR In objSiteDS.Tables(0).Rows
                If Not (IsDBNull(objSiteDR("SiteName"))) And Not (IsDBNull(objSiteDR("SiteName"))) Then
                    ' Each site item uses its name as both text and value, matching the
                    ' stored-site item added first.
                    SiteDropDownList.Items.Add(New ListItem(objSiteDR("SiteName").ToString, objSiteDR("SiteName").ToString))
                End If
            Next
            objSiteDS.Dispose()
            objBC = Nothing
            SiteDropDownList.Items.Add(New ListItem("", ""))

            'Create the Organization drop down list
            Organization.Items.Clear()
            If IsDBNull(objIncidentDR("Organization").ToString) Then
            Else
                Organization.Items.Add(New ListItem(objIncidentDR("Organization").ToString, objIncidentDR("Organization").ToString))
            End If

            If IsNothing(SiteDropDownList.SelectedItem) Then
            Else
                ' A blank site adds nothing to the filter, so organizations are then matched on
                ' the company and business unit filters alone.
                If Not Trim(SiteDropDownList.SelectedItem.Text) = "" Then
                    If Len(strNewString) = 0 Then
                        strNewString = " SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strNewString = strNewString & " And SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBC = CreateObject("BizClass.NET")
                objOrganizationDS = objBC.EAGet("Organization", "OrganizationName", strNewString, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objOrganizationDR In objOrganizationDS.Tables(0).Rows
                    If Not (IsDBNull(objOrganizationDR("OrganizationName"))) Then
                        Organization.Items.Add(New ListItem(objOrganizationDR("OrganizationName").ToString, objOrganizationDR("OrganizationName").ToString))
                    End If
                Next
                objOrganizationDS.Dispose()
                objBC = Nothing
                ' The trailing blank is added only inside this branch. Department adds its
                ' trailing blank after its branch, so that list always gets one.
                Organization.Items.Add(New ListItem("", ""))
            End If

            'Create the Department drop down list
            Department.Items.Clear()
            If IsDBNull(objIncidentDR("Department").ToString) Then
            Else
                Department.Items.Add(New ListItem(objIncidentDR("Department").ToString, objIncidentDR("Department").ToString))
            End If

            If IsNothing(Organization.SelectedItem) Then
            Else
                ' Extends the same filter, so a department must match every non-blank level above
                ' it, for example "... And SiteName = 'HQ' And OrganizationName = 'Support'".
                If Not Trim(Organization.SelectedItem.Text) = "" Then
                    If Len(strNewString) = 0 Then
                        strNewString = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strNewString = strNewString & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBC = CreateObject("BizClass.NET")
                objDepartmentDS = objBC.EAGet("Department", "DepartmentName", strNewString, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each objDepartmentDR In objDepartmentDS.Tables(0).Rows
                    If Not (IsDBNull(objDepartmentDR("DepartmentName"))) Then
                        Department.Items.Add(New ListItem(objDepartmentDR("DepartmentName").ToString, objDepartmentDR("DepartmentName").ToString))
                    End If
                Next
                objDepartmentDS.Dispose()
                objBC = Nothing
            End If
            Department.Items.Add(New ListItem("", ""))
            'End update for BZ5026 11/8/2012 ver1.1.03
            objIncidentDS.Dispose()
            objBC = Nothing


            ' Check to see if users has permission to Modify an Incident
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Incident") = False Then
                ' The Save button follows the Modify permission on each first load of an existing
                ' incident.
                SaveIncident.Enabled = False
            End If

            'Restore db, pl, ver, prod if they are set
            If IsNothing(Product.SelectedItem) = False Then
                ' Keeps the product currently shown, which is the stored one from the rebuild
                ' above, and puts it back as item 0 ahead of a fresh list.
                strProduct = Product.SelectedItem.Text
            End If
            Product.Items.Clear()
            Product.Items.Add(strProduct)
            Product.Items.Add(" ")

            strOldProduct = ""

            objBC = CreateObject("BizClass.NET")
            If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                ' This second product query also allows products whose Company equals the selected
                ' company's text, in addition to blank companies and the user's group companies.
                objProductDS = objBC.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company is NULL or Company = '') Or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                objProductDS = objBC.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' Group by Product)))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            For Each objProductDR In objProductDS.Tables(0).Rows
                If IsDBNull(objProductDR("Product")) Then
                Else
                    ' Rows arrive sorted by product, so equal names are adjacent. Comparing with
                    ' the previous row keeps one copy: "A", "A", "B" adds "A" then "B".
                    If strOldProduct <> objProductDR("Product").ToString Then
                        Product.Items.Add(objProductDR("Product").ToString)
                    End If
                    strOldProduct = objProductDR("Product").ToString
                End If
            Next
            objProductDS.Dispose()
            objBC = Nothing

            ' A loaded incident switches the Save caption to "Modify Incident" and re-enables the
            ' actions that were turned off while no incident was pending.
            SaveIncident.Text = Application("Item")(Session("Language") & " Modify Incident")
            DeleteIncident.Enabled = True
            CreateProblem.Enabled = True
            CreateChange.Enabled = True
            RelateToProblem.Enabled = True
            PrintIncident.Enabled = True
            If CreateKB.Text = Application("Item")(Session("Language") & " Create Knowledge") Then
                CreateKB.Enabled = True
            End If


            objBC = CreateObject("BizClass.NET")
            ' Each related table is queried for rows tied to this incident, with up to 999 rows,
            ' so a displayed count never exceeds 999.
            objWorklogDS = objBC.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & IncidentID.Text, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            intRows = objWorklogDS.Tables(0).Rows.Count
            If (objWorklogDS.Tables(0).Rows.Count()) > 0 Then
                Worklogs.ForeColor = Color.DarkBlue
                Worklogs.Font.Bold = True
                ' A count of 1 uses the singular key and any higher count uses the plural. For
                ' example, 3 rows show "3 Worklogs" in dark blue bold. With zero rows the link
                ' keeps its markup appearance.
                If objWorklogDS.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = objWorklogDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Worklog")

                Else

                    Worklogs.Text = objWorklogDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Worklogs")
                End If

            End If
            objWorklogDS.Dispose()
            objBC = Nothing

            objBC = CreateObject("BizClass.NET")
            ' Attachments, approvals, attributes and impacted areas are matched on module
            ' 'Incident' plus this incident's ID, and each is shown with the same count and
            ' highlight pattern.
            objAttDS = objBC.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & IncidentID.Text, 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (objAttDS.Tables(0).Rows.Count()) > 0 Then
                Attach.ForeColor = Color.DarkBlue
                Attach.Font.Bold = True
                If objAttDS.Tables(0).Rows.Count = 1 Then
                    Attach.Text = objAttDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachment")
                Else
                    Attach.Text = objAttDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachments")
                End If
            End If
            objAttDS.Dispose()
            objBC = Nothing

            objBC = CreateObject("BizClass.NET")
            objApprovalDS = objBC.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & IncidentID.Text, 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (objApprovalDS.Tables(0).Rows.Count()) > 0 Then
                Approvals.ForeColor = Color.DarkBlue
                Approvals.Font.Bold = True
                If objApprovalDS.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = objApprovalDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approval")
                Else
                    Approvals.Text = objApprovalDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approvals")
                End If
            End If

            objApprovalDS.Dispose()
            objBC = Nothing

            objBC = CreateObject("BizClass.NET")
            objAttributeDS = objBC.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & IncidentID.Text, 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (objAttributeDS.Tables(0).Rows.Count()) > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If objAttributeDS.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = objAttributeDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Request Field")
                Else
                    Attributes.Text = objAttributeDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Request Fields")
                End If
            End If
            objAttributeDS.Dispose()
            objBC = Nothing

            objBC = CreateObject("BizClass.NET")
            objImpactDS = objBC.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & IncidentID.Text, 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (objImpactDS.Tables(0).Rows.Count()) > 0 Then
                ImpactedAreas.ForeColor = Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If objImpactDS.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = objImpactDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = objImpactDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Impacted Areas")
                End If
            End If
            objImpactDS.Dispose()
            objBC = Nothing

            objBC = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: rows where this incident is the source
            ' and rows where it is the associated record.
            objAssociationsDS = objBC.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & IncidentID.Text & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & IncidentID.Text & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (objAssociationsDS.Tables(0).Rows.Count()) > 0 Then
                Me.IncidentAssociations.ForeColor = Color.DarkBlue
                Me.IncidentAssociations.Font.Bold = True
                If objAssociationsDS.Tables(0).Rows.Count = 1 Then
                    Me.IncidentAssociations.Text = objAssociationsDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Association")
                Else
                    Me.IncidentAssociations.Text = objAssociationsDS.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Associations")
                End If
            End If
            objAssociationsDS.Dispose()
            objBC = Nothing
        End If

        If Session("QuickTicket") = "True" Then
            ' A quick ticket keeps the loaded field values but blanks the identity fields: ID,
            ' dates, submitter and modifier.
            SaveIncident.Text = Application("Item")(Session("Language") & " Save Incident")
            IncidentID.Text = ""
            IncidentLabel.Text = "Incident"
            CreateDate.Text = ""
            StartDate.Text = ""
            Submitter.Text = ""
            LastModifiedBy.Text = ""
            LastModifiedDate.Text = ""
            Session.Remove("QuickTicket")
            ' Removing the pending key means the next first load finds no incident to reopen.
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
        End If

        ' SetLoginView runs on every request that reaches this point, after the incident data has
        ' been loaded.
        SetLoginView()

        If IsNothing(Session("IncidentLocked")) = False Then
            If Session("IncidentLocked") = "True" Then

                ' When the session marks the incident as locked, these related-record links are
                ' switched back on after everything above has run.
                Worklogs.Enabled = True
                Attach.Enabled = True
                Audit.Enabled = True
                IncidentAssociations.Enabled = True
                Resolution.Enabled = True
                ImpactedAreas.Enabled = True

            End If
        End If

        If Page.IsPostBack = False Then
            ' Called only on first loads and after the database values are written, so whatever it
            ' puts back lands on top of what was read.
            RestoreDirtyData()
        End If

        'bz2413 Ability to force categorizations
        objCategorization = Session("ForceCategorization")
        ' ForceCategorization changes only the look of the four categorization labels here, making
        ' them bold.
        If objCategorization = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If
        ' Values chosen in the contact picker are written into the form once, then the flag is
        ' removed.
        If Session("AddContactToIncident") = True Then
            ContactID.SelectedIndex = 0
            ' Each dropdown gets the picked value by selecting index 0 and rewriting that item's
            ' text, the same item 0 convention used for stored incident values.
            ContactID.SelectedItem.Text = Session("SelectedContactID")
            FirstName.Text = Session("SelectedContactFirstName")
            LastName.Text = Session("SelectedContactLastName")
            EMail.Text = Session("SelectedContactEMail")
            Address.Text = Session("SelectedContactAddress")
            Phone.Text = Session("SelectedContactPhone")
            City.Text = Session("SelectedContactCity")
            State.SelectedIndex = 0
            State.SelectedItem.Text = Session("SelectedContactState")
            State.SelectedItem.Value = Session("SelectedContactState")
            CompanyDropDownList.SelectedIndex = 0
            ' Only the text changes here. An item created with an explicit value, such as the
            ' blank ("", "") company item, keeps its old value while showing the new name.
            CompanyDropDownList.SelectedItem.Text = Session("SelectedContactCompany")
            ' Without LDAP the contact's business unit, organization, site and department fill the
            ' four cascade dropdowns.
            If Session("ContactViaLDAP") <> "Enabled" Then
                BusinessUnit.SelectedIndex = 0
                BusinessUnit.SelectedItem.Text = Session("SelectedContactBusinessUnit")
                Organization.SelectedIndex = 0
                Organization.SelectedItem.Text = Session("SelectedContactOrganization")
                SiteDropDownList.SelectedIndex = 0
                SiteDropDownList.SelectedItem.Text = Session("SelectedContactSite")
                Department.SelectedIndex = 0
                Department.SelectedItem.Text = Session("SelectedContactDepartment")
            End If
            Zip.Text = Session("SelectedContactZip")

            If Department.Items.Count < 1 Then
                Department.Items.Add("")
            End If
            ' With LDAP only department and site are filled, and the site takes the contact's
            ' office value. Each list is given a blank first if empty so SelectedItem is not
            ' Nothing.
            If Session("ContactViaLDAP") = "Enabled" Then
                Department.SelectedIndex = 0
                Department.SelectedItem.Text = Session("SelectedContactDepartment")
                If SiteDropDownList.Items.Count < 1 Then
                    SiteDropDownList.Items.Add("")
                End If
                SiteDropDownList.SelectedIndex = 0
                SiteDropDownList.SelectedItem.Text = Session("SelectedContactOffice")
            End If

            Session.Remove("AddContactToIncident")
        End If

        If Session("IsAdmin") = True Then
            ' QuickTicket availability is recomputed on every request from the session's admin
            ' flag.
            QuickTicket.Enabled = True
        Else
            QuickTicket.Enabled = False
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Errors trapped under the non-tracing handler end here. Resume clears the error state and
        ' leaves through PROC_EXIT, so a failure partway through leaves the page as far as it had
        ' been built.
        Resume PROC_EXIT

    End Sub

End Class
