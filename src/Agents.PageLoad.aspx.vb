Option Strict Off
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class Agents
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request to the agent maintenance page. It checks the session in a fixed order.
    ''' Contacts leave for their console, an expired session goes to the login page, and
    ''' non-administrators get a message and stop. Only then is StillLoggedIn consulted. After that
    ''' it fills any drop-down lists that are empty, loads the agent named in the session on the
    ''' first request, and rebuilds the company-to-department lists from that agent's stored values.
    ''' It then binds the grid and highlights the remembered row.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Declared as Object rather than String, so the Is Nothing test further down can tell a
        ' missing session value from an empty one.
        Dim strAgentID As Object
        Dim strSQLString As String
        ' Built up while the company, unit, site, organization and department lists are rebuilt.
        ' Each level appends its own condition, so later queries are narrowed by every level above
        ' them.
        Dim strWhereClause As String
        ' Index of the item most recently added to a first-request list, counted from the blank at
        ' index 0.
        Dim intCounter As Integer
        ' Untyped so the calls on the COM object are late-bound, which relies on Option Strict
        ' Off.
        Dim objBiz
        Dim strReplaceString As String
        ' Holds the DataSets returned by the second business object while the hierarchy lists are
        ' rebuilt.
        Dim dsDS As DataSet

        ' Contacts are not agents and are sent to their console page instead.
        If Session("LoginType") = "Contact" Or _
                Session("LoginType") = "LDAP-Contact" Then
            ' Redirect with only a URL ends the response, so nothing below runs for a contact.
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Sets the session locale, which governs how dates such as CreateDate are turned into text
        ' below. A stored 0 leaves the current locale in place.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Cleared on every request so that a message written on an earlier response, which the
        ' label keeps across postbacks, is not shown again.
        ErrorMessage.Text = ""
        ' A missing LoggedIn value means the session has expired, and the redirect flags it as a
        ' timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Under Option Strict Off a missing IsAdmin value compares equal to False, so it is
        ' treated as not an administrator.
        If Session("IsAdmin") = False Then
            ' The message is written as client-side VBScript into the label. Leaving here skips
            ' filling the lists and binding the grid.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & _
                Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Checked only after the administrator test, so a non-administrator sees the message
        ' rather than this redirect.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' Tooltips are reassigned on every request, postbacks included, and do not depend on
        ' whether an agent is loaded.
        Groups.ToolTip = "Click here to manage your Groups"
        Categorizations.ToolTip = "Click here to manage your Categorizations"
        GroupAssignments.ToolTip = "Click here to manage your Group Assignments"
        AgentAssignments.ToolTip = "Click here to manage your Agent Assignments"
        Notifications.ToolTip = "Click here to manage your Notifications"
        Escalations.ToolTip = "Click here to manage your Escalations"
        Auditing.ToolTip = "Click here to manage your Audit Fields"
        LoginID.ToolTip = "Please enter in a login ID for the Agent"
        LoginIDLabel.ToolTip = "Please enter in a login ID for the Agent"
        AgentName.ToolTip = "Please enter in the Agent Name"
        AgentNameLabel.ToolTip = "Please enter in the Agent Name"
        CreateDate.ToolTip = "Please enter in the Employee Number"
        CreateDateLabel.ToolTip = "Please enter in the Employee Number"
        AgentEmail.ToolTip = "Please enter in the Agent's Email Address"
        EmailLabel.ToolTip = "Please enter in the Agent's Email Address"
        Phone.ToolTip = "Please enter in the Agent Phone Number"
        PhoneLabel.ToolTip = "Please enter in the Agent Phone Number"
        Manager.ToolTip = "Please enter in the Agent's Manager"
        ManagerLabel.ToolTip = "Please enter in the Agent's Manager"
        Location.ToolTip = "Please enter in the Location"
        LocationLabel.ToolTip = "Please enter in the Location"
        Password.ToolTip = "Please enter in the password"
        PasswordLabel.ToolTip = "Please enter in the password"
        Availability.ToolTip = "Please select the Agents Availability"
        AvailabilityLabel.ToolTip = "Please select the Agents Availability"
        NotificationMethod.ToolTip = "Please select the Agents Notification Method"
        NotificationMethodLabel.ToolTip = "Please select the Agents Notification Method"
        AgentGroupList.ToolTip = "This shows what Groups this Agent is a member of"
        AgentGroupListLabel.ToolTip = "This shows what Groups this Agent is a member of"
        AgentPermissions.ToolTip = "This shows what Permissions this Agent has"
        AgentPermissionsLabel.ToolTip = "This shows what Permissions this Agent has"
        AssignmentCount.ToolTip = "This shows how many incidents this Agent is currently assigned"
        AssignmentCountLabel.ToolTip = "This shows how many incidents this Agent is currently assigned"
        ClearAgentInfo.ToolTip = "Click here to clear the Agent Information"
        SaveAgent.ToolTip = "Click here to save your Agent"
        DeleteAgent.ToolTip = "Click here to delete your Agent"
        Yes.ToolTip = "Click here to delete this Agent"
        No.ToolTip = "Click here to not delete this Agent"
        ' One recordset variable is reused for every COM query below. Each query replaces it,
        ' which is why each block closes it when it is done.
        Dim rsAgents As New ADODB.Recordset
        ' Each list is filled only when empty; items survive postbacks in view state, so this runs
        ' once per page life. Item 0 is a blank placeholder that is overwritten with the agent's
        ' stored value when one is loaded.
        If Availability.Items.Count < 1 Then
            Availability.Items.Add(" ")
            Availability.Items.Add("Available")
            Availability.Items.Add("Absent")
            ' A new agent defaults to Available. Loading a stored status later moves the selection
            ' back to item 0.
            Availability.SelectedIndex = 1
        End If
        ' No default is selected here, so the blank at index 0 shows unless a stored status is
        ' written into it.
        If ProfileStatus.Items.Count < 1 Then
            ProfileStatus.Items.Add(" ")
            ProfileStatus.Items.Add("Enabled")
            ProfileStatus.Items.Add("Offline")
        End If
        ' Only a blank is added, and that single item later receives the loaded agent's stored
        ' console, if there is one.
        If DefaultConsole.Items.Count < 1 Then
            DefaultConsole.Items.Add("")
        End If
        ' Without the Spanish option nothing is selected explicitly, so the blank at index 0
        ' shows.
        If DefaultLanguage.Items.Count < 1 Then
            DefaultLanguage.Items.Add("")
            DefaultLanguage.Items.Add("English")
            DefaultLanguage.Items.Add("Français")
            ' With Spanish enabled the items are blank, English, Français, Español, so index 3
            ' selects Español.
            If Session("Spanish") = True Then
                DefaultLanguage.Items.Add("Español")
                DefaultLanguage.SelectedIndex = 3
            End If
        End If
        If DefaultGroup.Items.Count < 1 Then
            DefaultGroup.Items.Add("")
        End If
        If VIP.Items.Count < 1 Then
            VIP.Items.Add(" ")
            VIP.Items.Add("Yes")
            VIP.Items.Add("No")
        End If
        If AssignmentAvailability.Items.Count < 1 Then
            AssignmentAvailability.Items.Add(" ")
            AssignmentAvailability.Items.Add("Available")
            AssignmentAvailability.Items.Add("Absent")
        End If
        If NotificationMethod.Items.Count < 1 Then
            NotificationMethod.Items.Add(" ")
            NotificationMethod.Items.Add("E-Mail")
            NotificationMethod.Items.Add("None")
        End If
        If SLA.Items.Count < 1 Then
            SLA.Items.Add("")
        End If
        ' Filled once from the business object's agent list. The same list also feeds the HR
        ' manager and backup agent lists below.
        If Manager.Items.Count < 1 Then
            Manager.Items.Clear()
            Manager.Items.Add(" ")
            ' Created late-bound by its registered name. Each list below creates its own instance
            ' and drops it afterwards.
            objBiz = CreateObject("EasyAccess.biz")
            ' Every call to the business objects passes its own arguments first, followed by the
            ' same session values: login type, login ID and session ID.
            rsAgents = objBiz.getAgentList(Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
            ' An empty result leaves the list holding only the blank. MoveFirst is attempted only
            ' when rows exist, because ADO raises an error for it on an empty recordset.
            If rsAgents.EOF = False Then
                ' The manager list is sorted by AgentID; the HR manager and backup lists keep the
                ' order returned.
                rsAgents.Sort = "AgentID Asc"
                ' Moves back to the first row in the new sorted order before walking the rows.
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    Manager.Items.Add(rsAgents.Fields("AgentID").Value)
                    rsAgents.MoveNext()
                Loop
            End If
            ' Closed before rsAgents is reused for the next list.
            rsAgents.Close()
            ' Drops the page's reference to the COM object before the next block creates another.
            objBiz = Nothing
        End If
        ' Same agent list, kept in the order the business object returns it.
        If HumanResourceManager.Items.Count < 1 Then
            HumanResourceManager.Items.Clear()
            HumanResourceManager.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.getAgentList(Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    HumanResourceManager.Items.Add(rsAgents.Fields("AgentID").Value)
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        If Company.Items.Count < 1 Then
            ' Values are CompanyID, with 0 for the blank entry.
            Company.Items.Add(New ListItem("", 0))
            objBiz = CreateObject("EasyAccess.biz")
            ' EAget takes the table, column list, filter, row cap and sort column before the
            ' session values. Using "1=1" as the filter returns every company, up to 99999 rows.
            rsAgents = objBiz.EAget("Company", "CompanyID, CompanyName", "1=1", _
                99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                Do While rsAgents.EOF = False
                    ' Text is the company name and the value is its CompanyID, so this list posts
                    ' the ID unless it is rebuilt below.
                    Company.Items.Add(New ListItem(rsAgents.Fields("CompanyName").Value, rsAgents.Fields("CompanyID").Value))
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        ' These four lists are filled only on the first request, not whenever empty. They hold
        ' only entries without a parent: units with no company, sites with no unit or company, and
        ' so on down to departments.
        If Not Page.IsPostBack Then
            ' Cleared before refilling so the index arithmetic below starts from a known empty
            ' list.
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            ' Setting Value explicitly makes the blank post 0 instead of its text.
            BusinessUnit.Items(0).Value = 0
            ' Reset to 0 so the first added name lands at index 1.
            intCounter = 0
            objBiz = CreateObject("EasyAccess.biz")
            ' The first-request queries cap their results at 9999 rows and sort by name in
            ' ascending order.
            rsAgents = objBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", _
                        "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    If Not IsDBNull(rsAgents.Fields("BusinessUnitName").Value) Then
                        ' intCounter tracks the index of the item just added, after the blank at
                        ' 0. Rows with a null name are skipped and do not advance it.
                        intCounter = intCounter + 1
                        BusinessUnit.Items.Add(rsAgents.Fields("BusinessUnitName").Value)
                        ' Add puts the new item last. That position equals intCounter only because
                        ' the list was cleared and holds one blank before the loop. The name
                        ' becomes the text, and the BusinessUnitID replaces the value that Add
                        ' copied from the text. For example, two named rows produce blank (0),
                        ' first unit (its ID), second unit (its ID).
                        BusinessUnit.Items(intCounter).Text = rsAgents.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(intCounter).Value = rsAgents.Fields("BusinessUnitID").Value
                    End If
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        ' Guarantees an item 0 for the stored value to be written into.
        If BusinessUnit.Items.Count < 1 Then BusinessUnit.Items.Add(New ListItem(" ", 0))

        If Not Page.IsPostBack Then
            ' Same pattern as the business unit list, for sites that have neither a unit nor a
            ' company.
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            intCounter = 0
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    If Not IsDBNull(rsAgents.Fields("SiteName").Value) Then
                        intCounter = intCounter + 1
                        SiteDropDown.Items.Add(rsAgents.Fields("SiteName").Value)
                        SiteDropDown.Items(intCounter).Text = rsAgents.Fields("SiteName").Value
                        SiteDropDown.Items(intCounter).Value = rsAgents.Fields("SiteID").Value
                    End If
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        If SiteDropDown.Items.Count < 1 Then SiteDropDown.Items.Add(New ListItem(" ", 0))

        If Not Page.IsPostBack Then
            ' Same pattern, for organizations that have no site, unit or company.
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            intCounter = 0
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    If Not IsDBNull(rsAgents.Fields("OrganizationName").Value) Then
                        intCounter = intCounter + 1
                        Organization.Items.Add(rsAgents.Fields("OrganizationName").Value)
                        Organization.Items(intCounter).Text = rsAgents.Fields("OrganizationName").Value
                        Organization.Items(intCounter).Value = rsAgents.Fields("OrganizationID").Value
                    End If
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        If Organization.Items.Count < 1 Then Organization.Items.Add(New ListItem(" ", 0))

        If Not Page.IsPostBack Then
            ' Same pattern, for departments that have no company, unit, site or organization.
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            intCounter = 0
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.EAGet("Department", "DepartmentID, DepartmentName", _
                        "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    If Not IsDBNull(rsAgents.Fields("DepartmentName").Value) Then
                        intCounter = intCounter + 1
                        Department.Items.Add(rsAgents.Fields("DepartmentName").Value)
                        Department.Items(intCounter).Text = rsAgents.Fields("DepartmentName").Value
                        Department.Items(intCounter).Value = rsAgents.Fields("DepartmentID").Value
                    End If
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        If Department.Items.Count < 1 Then Department.Items.Add(New ListItem(" ", 0))

        ' Refilled whenever it is empty, with a blank first, from getStates.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.getStates(Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                ' MoveFirst is skipped on an empty result, because ADO raises an error for it when
                ' there are no rows. The loop then runs zero times.
                rsAgents.MoveFirst()
            End If
            Do While rsAgents.EOF = False
                ' Text reads "ShortName - State"; the value is the short name alone.
                State.Items.Add(New ListItem(rsAgents.Fields("ShortName").Value & " - " & rsAgents.Fields("State").Value, rsAgents.Fields("ShortName").Value))
                rsAgents.MoveNext()
            Loop
            rsAgents.Close()
            objBiz = Nothing
        End If

        ' Countries are listed in CountryID order. Every column is requested, but only the Country
        ' field is read.
        If Country.Items.Count < 1 Then
            intCounter = 1
            Country.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.EAget("Country", "*", "1=1", _
                99999, "CountryID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
            End If
            Do While rsAgents.EOF = False
                ' Added from plain strings, so each value equals the country name.
                Country.Items.Add(rsAgents.Fields("Country").Value)
                rsAgents.MoveNext()
                intCounter = intCounter + 1
            Loop
            rsAgents.Close()
            objBiz = Nothing
        End If
        If CostCenter.Items.Count < 1 Then
            intCounter = 1
            CostCenter.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' Only cost centers of the Contact module are listed.
            rsAgents = objBiz.EAget("CostCenter", "*", "EAModule='Contact'", _
                99999, "CostCenterID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
            End If
            Do While rsAgents.EOF = False
                ' Text and value are both the cost center name.
                CostCenter.Items.Add(rsAgents.Fields("CostCenterName").Value)
                rsAgents.MoveNext()
                intCounter = intCounter + 1
            Loop
            rsAgents.Close()
            objBiz = Nothing
        End If
        ' Third use of the agent list, in returned order, this time for the backup agent choices.
        If BackupAgentID.Items.Count < 1 Then
            BackupAgentID.Items.Clear()
            BackupAgentID.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rsAgents = objBiz.getAgentList(Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
            If rsAgents.EOF = False Then
                rsAgents.MoveFirst()
                Do While rsAgents.EOF = False
                    BackupAgentID.Items.Add(rsAgents.Fields("AgentID").Value)
                    rsAgents.MoveNext()
                Loop
            End If
            rsAgents.Close()
            objBiz = Nothing
        End If
        ' The agent to show is taken from the session, and only on the first request. On postbacks
        ' the form keeps what the user has edited.
        strAgentID = Session("RecordLockAgentID")
        ' An empty-string ID still passes this test. Only a missing session value, or any
        ' postback, skips the load.
        If Not strAgentID Is Nothing And Not Page.IsPostBack Then
            ' Single quotes are doubled so the ID stays one SQL string literal; a'b becomes
            ' 'a''b'.
            strSQLString = "AgentID = '" & Replace(strAgentID, "'", "''") & "'"
            objBiz = CreateObject("EasyAccess.biz")
            ' Only the first returned row is read.
            rsAgents = objBiz.EAGet("Agents", "*", strSQLString, 200, "AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no matching agent the handler leaves here, before BindData, so the grid is not
            ' bound and no row is highlighted on this request.
            If rsAgents.EOF = True Then
                ' Closed before leaving so the recordset is not left open on this early exit.
                rsAgents.Close()
                objBiz = Nothing
                Exit Sub
            End If
            ' Each field is copied only when it is not null. A null field leaves its control as it
            ' was built above, which means empty for the text boxes on a first request.
            If Not rsAgents.Fields("Name").Value Is DBNull.Value Then
                AgentName.Text = rsAgents.Fields("Name").Value
            End If
            If Not rsAgents.Fields("AgentID").Value Is DBNull.Value Then
                LoginID.Text = rsAgents.Fields("AgentID").Value
            End If
            If Not rsAgents.Fields("CreateDate").Value Is DBNull.Value Then
                CreateDate.Text = rsAgents.Fields("CreateDate").Value
            End If
            If Not rsAgents.Fields("Submitter").Value Is DBNull.Value Then
                Submitter.Text = rsAgents.Fields("Submitter").Value
            End If
            If Not rsAgents.Fields("LastModifiedBy").Value Is DBNull.Value Then
                LastModifiedBy.Text = rsAgents.Fields("LastModifiedBy").Value
            End If
            If Not rsAgents.Fields("LastModifiedDate").Value Is DBNull.Value Then
                LastModifiedDate.Text = rsAgents.Fields("LastModifiedDate").Value
            End If
            If Not rsAgents.Fields("StartDate").Value Is DBNull.Value Then
                StartDate.Text = rsAgents.Fields("StartDate").Value
            End If
            If Not rsAgents.Fields("CorporateEmail").Value Is DBNull.Value Then
                CorporateEmail.Text = rsAgents.Fields("CorporateEmail").Value
            End If
            If Not rsAgents.Fields("ACD").Value Is DBNull.Value Then
                ACD.Text = rsAgents.Fields("ACD").Value
            End If
            If Not rsAgents.Fields("PagerNumber").Value Is DBNull.Value Then
                PagerNumber.Text = rsAgents.Fields("PagerNumber").Value
            End If
            If Not rsAgents.Fields("FaxNumber").Value Is DBNull.Value Then
                FaxNumber.Text = rsAgents.Fields("FaxNumber").Value
            End If
            If Not rsAgents.Fields("MobileNumber").Value Is DBNull.Value Then
                MobileNumber.Text = rsAgents.Fields("MobileNumber").Value
            End If
            If Not rsAgents.Fields("MailStation").Value Is DBNull.Value Then
                MailStation.Text = rsAgents.Fields("MailStation").Value
            End If
            If Not rsAgents.Fields("Workstation").Value Is DBNull.Value Then
                Workstation.Text = rsAgents.Fields("Workstation").Value
            End If
            If Not rsAgents.Fields("EmployeeNumber").Value Is DBNull.Value Then
                EmployeeNumber.Text = rsAgents.Fields("EmployeeNumber").Value
            End If
            If Not rsAgents.Fields("Zip").Value Is DBNull.Value Then
                Zip.Text = rsAgents.Fields("Zip").Value
            End If
            If Not rsAgents.Fields("City").Value Is DBNull.Value Then
                City.Text = rsAgents.Fields("City").Value
            End If
            If Not rsAgents.Fields("Name").Value Is DBNull.Value Then
                AgentName.Text = rsAgents.Fields("Name").Value
            End If
            If Not rsAgents.Fields("WebAccessID").Value Is DBNull.Value Then
                WebAccess.Text = rsAgents.Fields("WebAccessID").Value
            End If
            If Not rsAgents.Fields("CorporateID").Value Is DBNull.Value Then
                CorporateID.Text = rsAgents.Fields("CorporateID").Value
            End If
            If Not rsAgents.Fields("CreateDate").Value Is DBNull.Value Then
                CreateDate.Text = rsAgents.Fields("CreateDate").Value
            End If
            If Not rsAgents.Fields("Submitter").Value Is DBNull.Value Then
                Submitter.Text = rsAgents.Fields("Submitter").Value
            End If
            If Not rsAgents.Fields("LastModifiedBy").Value Is DBNull.Value Then
                LastModifiedBy.Text = rsAgents.Fields("LastModifiedBy").Value
            End If
            If Not rsAgents.Fields("LastModifiedDate").Value Is DBNull.Value Then
                LastModifiedDate.Text = rsAgents.Fields("LastModifiedDate").Value
            End If
            If Not rsAgents.Fields("NickName").Value Is DBNull.Value Then
                NickName.Text = rsAgents.Fields("NickName").Value
            End If
            If Not rsAgents.Fields("JobTitle").Value Is DBNull.Value Then
                JobTitle.Text = rsAgents.Fields("JobTitle").Value
            End If
            If Not rsAgents.Fields("LastName").Value Is DBNull.Value Then
                LastName.Text = rsAgents.Fields("LastName").Value
            End If
            If Not rsAgents.Fields("FirstName").Value Is DBNull.Value Then
                FirstName.Text = rsAgents.Fields("FirstName").Value
            End If
            If Not rsAgents.Fields("MiddleName").Value Is DBNull.Value Then
                MiddleName.Text = rsAgents.Fields("MiddleName").Value
            End If
            If Not rsAgents.Fields("StartDate").Value Is DBNull.Value Then
                StartDate.Text = rsAgents.Fields("StartDate").Value
            End If
            If Not rsAgents.Fields("Address").Value Is DBNull.Value Then
                Address.Text = rsAgents.Fields("Address").Value
            End If
            If Not rsAgents.Fields("Title").Value Is DBNull.Value Then
                Title.Text = rsAgents.Fields("Title").Value
            End If
            If Not rsAgents.Fields("PhoneNumber").Value Is DBNull.Value Then
                Phone.Text = rsAgents.Fields("PhoneNumber").Value
            End If
            If Not rsAgents.Fields("Manager").Value Is DBNull.Value Then
                ' Item 0 doubles as the slot for the loaded agent's stored value. It stays
                ' selected by default, so the stored manager is what shows and posts back. Item 0
                ' was added from a plain string, so its value follows the new text.
                Manager.Items(0).Text = rsAgents.Fields("Manager").Value
            End If

            If Not rsAgents.Fields("EmailAddress").Value Is DBNull.Value Then
                AgentEmail.Text = rsAgents.Fields("EmailAddress").Value
            End If
            If Not rsAgents.Fields("Location").Value Is DBNull.Value Then
                Location.Text = rsAgents.Fields("Location").Value
            End If
            ' Index 0 is selected explicitly because the defaults chose index 1 ("Available"),
            ' which would otherwise hide the stored status.
            If Not rsAgents.Fields("AgentStatus").Value Is DBNull.Value Then
                Availability.Items(0).Text = rsAgents.Fields("AgentStatus").Value
                Availability.SelectedIndex = 0
            End If
            If Not rsAgents.Fields("NotificationMethod").Value Is DBNull.Value Then
                NotificationMethod.Items(0).Text = rsAgents.Fields("NotificationMethod").Value
            End If
            If Not rsAgents.Fields("Country").Value Is DBNull.Value Then
                Country.Items(0).Text = rsAgents.Fields("Country").Value
            End If
            If Not rsAgents.Fields("VIP").Value Is DBNull.Value Then
                VIP.Items(0).Text = rsAgents.Fields("VIP").Value
            End If
            If Not rsAgents.Fields("CostCenter").Value Is DBNull.Value Then
                CostCenter.Items(0).Text = rsAgents.Fields("CostCenter").Value
            End If
            If Not rsAgents.Fields("CostCenter").Value Is DBNull.Value Then
                If CostCenter.Items.Count < 1 Then CostCenter.Items.Add(" ")
                CostCenter.Items(0).Text = rsAgents.Fields("CostCenter").Value
            End If
            If Not rsAgents.Fields("AssignmentAvailability").Value Is DBNull.Value Then
                AssignmentAvailability.Items(0).Text = rsAgents.Fields("AssignmentAvailability").Value
            End If
            If Not rsAgents.Fields("AssignmentAvailability").Value Is DBNull.Value Then
                AssignmentAvailability.Items(0).Text = rsAgents.Fields("AssignmentAvailability").Value
            End If
            If Not rsAgents.Fields("VIP").Value Is DBNull.Value Then
                VIP.Items(0).Text = rsAgents.Fields("VIP").Value
            End If
            If Not rsAgents.Fields("ProfileStatus").Value Is DBNull.Value Then
                ProfileStatus.Items(0).Text = rsAgents.Fields("ProfileStatus").Value
            End If
            If Not rsAgents.Fields("HumanResourceManager").Value Is DBNull.Value Then
                HumanResourceManager.Items(0).Text = rsAgents.Fields("HumanResourceManager").Value
            End If
            If Not rsAgents.Fields("BackupAgentID").Value Is DBNull.Value Then
                BackupAgentID.Items(0).Text = rsAgents.Fields("BackupAgentID").Value
            End If
            If Not rsAgents.Fields("State").Value Is DBNull.Value Then
                State.Items(0).Text = rsAgents.Fields("State").Value
            End If
            If Not rsAgents.Fields("SLA").Value Is DBNull.Value Then
                SLA.Items(0).Text = rsAgents.Fields("SLA").Value
            End If
            If Not rsAgents.Fields("AgentStatus").Value Is DBNull.Value Then
                Availability.Items(0).Text = rsAgents.Fields("AgentStatus").Value
                Availability.SelectedIndex = 0
            End If
            If Not rsAgents.Fields("Company").Value Is DBNull.Value Then
                ' These item-0 writes for Company, BusinessUnit, Site, Organization and Department
                ' are replaced when those lists are cleared and rebuilt further down.
                Company.Items(0).Text = rsAgents.Fields("Company").Value
            End If
            If Not rsAgents.Fields("BusinessUnit").Value Is DBNull.Value Then
                BusinessUnit.Items(0).Text = rsAgents.Fields("BusinessUnit").Value
            End If
            If Not rsAgents.Fields("Site").Value Is DBNull.Value Then
                SiteDropDown.Items(0).Text = rsAgents.Fields("Site").Value
            End If
            If Not rsAgents.Fields("Organization").Value Is DBNull.Value Then
                Organization.Items(0).Text = rsAgents.Fields("Organization").Value
            End If
            If Not rsAgents.Fields("Department").Value Is DBNull.Value Then
                Department.Items(0).Text = rsAgents.Fields("Department").Value
            End If
            If Not rsAgents.Fields("HumanResourceManager").Value Is DBNull.Value Then
                If HumanResourceManager.Items.Count < 1 Then HumanResourceManager.Items.Add("")
                HumanResourceManager.Items(0).Text = rsAgents.Fields("HumanResourceManager").Value
            End If
            If Not rsAgents.Fields("Language").Value Is DBNull.Value Then
                If DefaultLanguage.Items.Count < 1 Then DefaultLanguage.Items.Add(" ")
                DefaultLanguage.Items(0).Text = rsAgents.Fields("Language").Value
                ' Selecting index 0 shows the stored language instead of the Español default
                ' chosen above.
                DefaultLanguage.SelectedIndex = 0
            End If
            If Not rsAgents.Fields("DefaultConsole").Value Is DBNull.Value Then
                If DefaultConsole.Items.Count < 1 Then DefaultConsole.Items.Add(" ")
                DefaultConsole.Items(0).Text = rsAgents.Fields("DefaultConsole").Value
            End If
            If Not rsAgents.Fields("Country").Value Is DBNull.Value Then
                Country.Items(0).Text = rsAgents.Fields("Country").Value
            End If
            If Not rsAgents.Fields("AgentIDint").Value Is DBNull.Value Then
                ' AgentIDint is the numeric key and goes to dbid, separate from the text AgentID
                ' shown in LoginID.
                dbid.Text = rsAgents.Fields("AgentIDint").Value
            End If
            If Not rsAgents.Fields("AssignedIncidents").Value Is DBNull.Value Then
                ' The count is taken as stored in the agent row; nothing is counted on this page.
                AssignmentCount.Text = rsAgents.Fields("AssignedIncidents").Value
            End If
            ' A password box does not render its text, so a placeholder is set through the value
            ' attribute. It posts back as "NotChanged" unless a new password is typed.
            Password.Attributes("value") = "NotChanged"
            dsDS = New DataSet()
            ' From here Company, BusinessUnit, Site, Organization and Department are rebuilt with
            ' names as both text and value, replacing the ID values set above. The stored value
            ' goes first so it is the selected item, and the blank comes after it.
            Company.Items.Clear()
            ' Stored names are used as both text and value, so after the rebuild the list posts
            ' names rather than IDs.
            If Not rsAgents.Fields("Company").Value Is DBNull.Value Then
                Company.Items.Add(New ListItem(rsAgents.Fields("Company").Value, rsAgents.Fields("Company").Value))
            End If
            Company.Items.Add(New ListItem("", ""))
            ' A different business object, whose EAGet result is used as a DataSet. Rows are
            ' therefore read through Tables(0) rather than walked with a cursor.
            objBiz = CreateObject("BizClass.NET")
            ' Only names are requested. A stored company that still exists appears again among the
            ' query rows after the blank.
            dsDS = objBiz.EAGet("Company", "CompanyName", "1=1", _
                99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim dr As DataRow
            For Each dr In dsDS.Tables(0).Rows
                ' CompanyName is not checked for null here. ToString on a DBNull gives an empty
                ' string, so such a row adds a blank entry.
                Company.Items.Add(New ListItem(dr("CompanyName").ToString(), dr("CompanyName").ToString()))
            Next
            'dispose the object before repopulating
            dsDS.Dispose()
            objBiz = Nothing
            ' The stored unit goes first, then the blank; names from the query follow.
            BusinessUnit.Items.Clear()
            If Not rsAgents.Fields("BusinessUnit").Value Is DBNull.Value Then
                BusinessUnit.Items.Add(New ListItem(rsAgents.Fields("BusinessUnit").Value, rsAgents.Fields("BusinessUnit").Value))
            End If
            ' The blank follows the stored unit, so it is the selected item when the agent has none.
            BusinessUnit.Items.Add(New ListItem("", ""))
            ' SelectedItem is the first item. That is the stored company, or the blank when the
            ' agent has none, which limits units to those without a company.
            If Not IsNothing(Company.SelectedItem) Then
                ' Trim makes a name made only of spaces count as no company. For example, a stored
                ' company X'Y gives the filter CompanyName = 'X''Y'.
                If Trim(Company.SelectedItem.Text) <> "" Then
                    strWhereClause = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                Else
                    ' Without a company, the units listed are those with a 0 or null CompanyID,
                    ' which matches the first-request list.
                    strWhereClause = "(CompanyID = 0 or CompanyID Is Null) "
                End If
            End If
            objBiz = CreateObject("BizClass.NET")
            ' Units are queried with whichever company condition was chosen above, and their names
            ' become both text and value.
            dsDS = objBiz.EAGet("BusinessUnit", "BusinessUnitName", strWhereClause, _
                99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each dr In dsDS.Tables(0).Rows
                ' Null unit names are skipped here, unlike the company names above.
                If Not IsDBNull(dr("BusinessUnitName")) Then
                    BusinessUnit.Items.Add(New ListItem(dr("BusinessUnitName").ToString(), dr("BusinessUnitName").ToString()))
                End If
            Next
            'dispose the object before repopulating
            dsDS.Dispose()
            objBiz = Nothing
            ' The site list starts with the stored site, if the agent has one.
            SiteDropDown.Items.Clear()
            If Not rsAgents.Fields("Site").Value Is DBNull.Value Then
                SiteDropDown.Items.Add(New ListItem(rsAgents.Fields("Site").Value, rsAgents.Fields("Site").Value))
            End If
            ' strWhereClause keeps every condition added so far, so each level is filtered by all
            ' the levels above it. For example, company A and unit B give "CompanyName = 'A' And
            ' BusinessUnitName = 'B'" for the site query.
            If Not IsNothing(BusinessUnit.SelectedItem) Then
                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    ' Len of an unset string is 0, so in that case the unit condition stands alone
                    ' without a leading And.
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strWhereClause = strWhereClause & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If
            objBiz = CreateObject("BizClass.NET")
            ' Sites are filtered by the company condition plus, when a non-blank unit is selected,
            ' the unit name.
            dsDS = objBiz.EAGet("Site", "SiteName", strWhereClause, _
                99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each dr In dsDS.Tables(0).Rows
                If Not IsDBNull(dr("SiteName")) And Not IsDBNull(dr("SiteName")) Then
                    SiteDropDown.Items.Add(New ListItem(dr("SiteName").ToString(), dr("SiteName").ToString()))
                End If
            Next
            'dispose the object before repopulating
            dsDS.Dispose()
            objBiz = Nothing
            ' Here the blank goes after the query rows. With no stored site, the first site
            ' returned becomes the selected item, and its name is added to the organization filter
            ' below.
            SiteDropDown.Items.Add(New ListItem("", ""))
            Organization.Items.Clear()
            If Not rsAgents.Fields("Organization").Value Is DBNull.Value Then
                Organization.Items.Add(New ListItem(rsAgents.Fields("Organization").Value, rsAgents.Fields("Organization").Value))
            End If
            ' Organizations are queried, and the blank appended, only when a site item exists.
            ' Otherwise the list holds just the stored organization, or nothing.
            If Not IsNothing(SiteDropDown.SelectedItem) Then
                ' A blank or spaces-only site adds no condition, but organizations are still
                ' queried with the filter built so far.
                If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strWhereClause = strWhereClause & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBiz = CreateObject("BizClass.NET")
                dsDS = objBiz.EAGet("Organization", "OrganizationName", strWhereClause, _
                    99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each dr In dsDS.Tables(0).Rows
                    If Not IsDBNull(dr("OrganizationName")) Then
                        Organization.Items.Add(New ListItem(dr("OrganizationName").ToString(), dr("OrganizationName").ToString()))
                    End If
                Next
                'dispose the object before repopulating
                dsDS.Dispose()
                objBiz = Nothing
                ' The blank is appended after the organizations. With no stored organization, the
                ' first one returned is selected and drives the department filter.
                Organization.Items.Add(New ListItem("", ""))
            End If

            Department.Items.Clear()
            If Not rsAgents.Fields("Department").Value Is DBNull.Value Then
                Department.Items.Add(New ListItem(rsAgents.Fields("Department").Value, rsAgents.Fields("Department").Value))
            End If
            ' Departments follow the same pattern, except that the blank at the end is always
            ' appended.
            If Not IsNothing(Organization.SelectedItem) Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strWhereClause = strWhereClause & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBiz = CreateObject("BizClass.NET")
                ' The department filter combines every non-blank level above. For example, company
                ' A, unit B and site C give CompanyName = 'A' And BusinessUnitName = 'B' And
                ' SiteName = 'C'.
                dsDS = objBiz.EAGet("Department", "DepartmentName", strWhereClause, _
                    99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each dr In dsDS.Tables(0).Rows
                    If Not IsDBNull(dr("DepartmentName")) Then
                        Department.Items.Add(New ListItem(dr("DepartmentName").ToString(), dr("DepartmentName").ToString()))
                    End If
                Next
                'dispose the object before repopulating
                dsDS.Dispose()
                objBiz = Nothing

            End If
            Department.Items.Add(New ListItem("", ""))
            ' The agent recordset stays open until here because the rebuild above reads its
            ' Company, BusinessUnit, Site, Organization and Department fields.
            rsAgents.Close()
            objBiz = Nothing

            ' At this point LoginID.Text holds the stored AgentID, or it stays empty when that
            ' field was null.
            strReplaceString = Replace(LoginID.Text, "'", "''")
            ' Membership lists are filled only here, on the first request that loads an agent.
            ' After that they keep their items across postbacks.
            If AgentGroupList.Items.Count < 1 Then
                AgentGroupList.Items.Add(" ")
                objBiz = CreateObject("EasyAccess.biz")
                ' Groups are read for the loaded agent's ID with its quotes doubled.
                rsAgents = objBiz.getAgentGroupList(strReplaceString, Session("LoginType"), _
                    Session("LoginID"), Session.SessionID)
                If rsAgents.EOF = False Then
                    rsAgents.MoveFirst()
                    Do While rsAgents.EOF = False
                        AgentGroupList.Items.Add(rsAgents.Fields("GroupName").Value)
                        rsAgents.MoveNext()
                    Loop
                End If
                rsAgents.Close()
                objBiz = Nothing
            End If
            strReplaceString = Replace(LoginID.Text, "'", "''")
            If DefaultGroup.Items.Count < 1 Then
                DefaultGroup.Items.Add(" ")
                objBiz = CreateObject("EasyAccess.biz")
                rsAgents = objBiz.getAgentGroupList(strReplaceString, Session("LoginType"), _
                    Session("LoginID"), Session.SessionID)
                If rsAgents.EOF = False Then
                    rsAgents.MoveFirst()
                    Do While rsAgents.EOF = False
                        DefaultGroup.Items.Add(rsAgents.Fields("GroupName").Value)
                        rsAgents.MoveNext()
                    Loop
                End If
                rsAgents.Close()
                objBiz = Nothing
            End If
            ' Uses the quote-doubled ID computed just above.
            If AgentPermissions.Items.Count < 1 Then
                AgentPermissions.Items.Add(" ")
                objBiz = CreateObject("EasyAccess.biz")
                rsAgents = objBiz.getAgentPermissionList(strReplaceString, Session("LoginType"), _
                    Session("LoginID"), Session.SessionID)
                If rsAgents.EOF = False Then
                    rsAgents.MoveFirst()
                    Do While rsAgents.EOF = False
                        ' Each entry reads "PermissionType - EAModule".
                        AgentPermissions.Items.Add(rsAgents.Fields("PermissionType").Value & " - " & rsAgents.Fields("EAModule").Value)
                        rsAgents.MoveNext()
                    Loop
                End If
                rsAgents.Close()
                objBiz = Nothing
            End If
            ' Keeps the ID as loaded, apart from the editable LoginID box.
            OriginalLoginID.Text = LoginID.Text
        End If
        ' Restored before BindData so the grid binds the page the user was last on.
        If Not IsNothing(Session("AgentsPageIndex")) Then
            ' The session holds the grid page the user last viewed.
            DataGrid1.CurrentPageIndex = Session("AgentsPageIndex")
        End If
        ' BindData runs on every request that gets this far, postbacks included, and always before
        ' the highlight below.
        BindData()
        ' This session value is a row index on the current grid page, not an agent ID. It is
        ' applied after BindData because binding rebuilds the rows and would drop the colours.
        If Not IsNothing(Session("HighlightedAgentID")) AndAlso CInt(Session("HighlightedAgentID")) < DataGrid1.Items.Count Then
            ' SelectedIndex is set first because SelectedItem is the row at that index. For
            ' example, a stored 2 with five rows on the page colours the third row.
            DataGrid1.SelectedIndex = Session("HighlightedAgentID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
            DeleteAgent.Enabled = True
            PrintAgentInfo.Enabled = True
            ' With a row highlighted the form works on an existing agent, so delete and print are
            ' enabled and save becomes modify.
            SaveAgent.Text = "Modify Agent"
        End If
' Normal flow also falls through to this label. No statements follow it, so an error caught by the
' handler stops Page_Load at the failing line without showing any message.
ErrorHandler:
    End Sub
End Class
