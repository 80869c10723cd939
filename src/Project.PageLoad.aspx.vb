' Builds the project edit page on each request. It first checks login type, session and read
' permission. It then fills every dropdown from a COM business object that returns ADO recordsets.
' On the first request it loads the project whose ID is in Session("RecordLockProjectID") into the
' controls, and it rebuilds the company, business unit, site, organization and department lists,
' each narrowed by the choice in the list above through one shared SearchCriteria string. Counts
' of related worklogs, resources, phases, items, attachments, associations and dependencies come
' from a second business object that returns DataSets, and they are written onto the child-module
' buttons.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike. Most list loads are skipped when their
    ''' control already holds items, and the project record is read only when the request is not a
    ''' postback. Steps run top to bottom, and an early Response.Redirect or Exit Sub leaves every
    ''' later step undone.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' With tracing off, any runtime error jumps to ExitSub and the page is sent as far as it
        ' got, with the error shown. With tracing on, or if the session value is missing, errors
        ' are raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If

        ' Contact logins, plain or LDAP, never get past this point and are sent to the console
        ' page stored in the session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""
        ' The Nothing test comes first so a missing LCID never reaches the numeric comparison. A
        ' stored 0 leaves the session locale as it is, and any other value is assigned to
        ' Session.LCID.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Default heading. It is replaced by the translated word plus the project name when a
        ' record is loaded below.
        ProjectLabel.Text = "Project"

        ' A missing LoggedIn key is treated as an expired session, and the login page is told so
        ' through the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Read permission on the Project module is checked for the login ID with its single quotes
        ' doubled, the form a value must take inside a quoted SQL literal.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A False result sends the user to the plain login page, without the timeout flag used
        ' above.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        'Call LoadToolTips if this is the first page request only
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If

        'Translate text if not English
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' RS is reused for every recordset below and closed after each one. Each list load creates
        ' its own business object and drops it again by setting the variable to Nothing.
        Dim RS As New ADODB.Recordset
        Dim Oracle As Object

        'Returns user to last project record viewed on next login
        Dim SelectedID As Object

        ' Holds the index of the last item added in the organizational loops, so Items(I)
        ' addresses the item just added.
        Dim I As Integer

        ' Built up across the business unit, site, organization and department lookups of a loaded
        ' record, each step appending to what the step above left.
        Dim SearchCriteria As String

        ' Each list is filled only while it is empty, so a list that already holds items, as on a
        ' postback, is not fetched again. The leading blank item means no real status is
        ' preselected, and each status name serves as both text and value.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Oracle = CreateObject("BeldaLia.biz")
            ' The list is asked for by module name plus login type, login ID and session ID. The
            ' same three trailing arguments are passed on every business object call in this
            ' method.
            RS = Oracle.getStatusList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    Status.Items.Add(New ListItem(RS.Fields("Status").Value, RS.Fields("Status").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' Same pattern for priorities, but the shown text joins ID and value: a row with
        ' PriorityID 2 and PriorityValue X shows "2 - X" and posts "2".
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.getPriorityList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    Priority.Items.Add(New ListItem(RS.Fields("PriorityID").Value & " - " & RS.Fields("PriorityValue").Value, RS.Fields("PriorityID").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' Impacts come through the generic EAGet call, which takes a table, a column list, a
        ' filter, a number, a sort order and the three session arguments. Here the filter keeps
        ' rows whose EAModule is 'Project', and the impact name is both text and value.
        If Impact.Items.Count < 1 Then
            Impact.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Impact", "Impact, ImpactID", "EAModule = 'Project'", 9999, "ImpactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    Impact.Items.Add(New ListItem(RS.Fields("Impact").Value, RS.Fields("Impact").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' All agents go into Owner, with the name as text and the integer ID as value. Rows whose
        ' AgentID is null are skipped, so no second empty entry appears beside the leading blank.
        ' "1=1" is a filter that every row satisfies.
        If Owner.Items.Count < 1 Then
            Owner.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Agents", "AgentID, AgentIDInt", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("AgentID").Value) Then
                        Owner.Items.Add(New ListItem(RS.Fields("AgentID").Value, RS.Fields("AgentIDInt").Value))
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' The guard tests AssignedTo, not Manager. AssignedTo is filled only further down, so on a
        ' request where it starts empty, Manager is filled here first. Once AssignedTo holds
        ' items, Manager is left as it is. Manager gets the same agent rows as Owner.
        If AssignedTo.Items.Count < 1 Then
            Manager.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Agents", "AgentID, AgentIDInt", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("AgentID").Value) Then
                        Manager.Items.Add(New ListItem(RS.Fields("AgentID").Value, RS.Fields("AgentIDInt").Value))
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' The SLA and type loads have no EOF guard before the loop, but the While test alone ends
        ' at once on an empty recordset. Values are SLAID here and TypeID for types.
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("SLA", "SLAName, SLAID", "EAModule = 'Project'", 9999, "SLAName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not RS.EOF
                SLA.Items.Add(New ListItem(RS.Fields("SLAName").Value, RS.Fields("SLAID").Value))
                RS.MoveNext()
            End While
            RS.Close()
            Oracle = Nothing
        End If

        If ProjectType.Items.Count < 1 Then
            ProjectType.Items.Add(" ")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Type", "Type, TypeID", "EAModule = 'Project'", 9999, "Type", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not RS.EOF
                ProjectType.Items.Add(New ListItem(RS.Fields("Type").Value, RS.Fields("TypeID").Value))
                RS.MoveNext()
            End While
            RS.Close()
            Oracle = Nothing
        End If

        ' Company starts with an explicit empty text and value. This first load uses CompanyID as
        ' the value, whereas the rebuild for a loaded record below uses the name for both.
        If Company.Items.Count < 1 Then
            Company.Items.Add(New ListItem("", ""))
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                While Not RS.EOF
                    Company.Items.Add(New ListItem(RS.Fields("CompanyName").Value, RS.Fields("CompanyID").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        'Record Lock - Added 2/11/2010
        If Page.IsPostBack = False Then
            ' On the first request the business unit list is rebuilt from scratch with a blank
            ' entry of value 0. It then gets only units tied to no company (CompanyID 0 or null),
            ' matching the blank company that the Company list starts with.
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            I = 0
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("BusinessUnitName").Value) Then
                        I = I + 1
                        BusinessUnit.Items.Add(RS.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(I).Text = RS.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(I).Value = RS.Fields("BusinessUnitID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
            If BusinessUnit.Items.Count < 1 Then BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            ' Sites follow the same scheme, limited to those with neither a business unit nor a
            ' company set.
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            I = 0
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("SiteName").Value) Then
                        I = I + 1
                        SiteDropDown.Items.Add(RS.Fields("SiteName").Value)
                        SiteDropDown.Items(I).Text = RS.Fields("SiteName").Value
                        SiteDropDown.Items(I).Value = RS.Fields("SiteID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If
        ' This guard sits outside the first-load block, so a postback whose site list came back
        ' empty still gets one blank entry of value 0. Organization and Department get the same
        ' guard below.
        If SiteDropDown.Items.Count < 1 Then SiteDropDown.Items.Add(New ListItem(" ", 0))

        If Page.IsPostBack = False Then
            ' Organizations are limited to those with no site, business unit or company set.
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            I = 0
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("OrganizationName").Value) Then
                        I = I + 1
                        Organization.Items.Add(RS.Fields("OrganizationName").Value)
                        Organization.Items(I).Text = RS.Fields("OrganizationName").Value
                        Organization.Items(I).Value = RS.Fields("OrganizationID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If
        If Organization.Items.Count < 1 Then Organization.Items.Add(New ListItem(" ", 0))

        If Page.IsPostBack = False Then
            ' Departments are limited to those with all four upper levels unset.
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            I = 0
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("DepartmentName").Value) Then
                        I = I + 1
                        Department.Items.Add(RS.Fields("DepartmentName").Value)
                        Department.Items(I).Text = RS.Fields("DepartmentName").Value
                        Department.Items(I).Value = RS.Fields("DepartmentID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If
        If Department.Items.Count < 1 Then Department.Items.Add(New ListItem(" ", 0))

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")
            Oracle = CreateObject("BeldaLia.biz")
            ' A Contact login gets only its own contact ID, with single quotes doubled. Every
            ' other login type gets all contacts.
            If Session("LoginType") = "Contact" Then
                RS = Oracle.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                RS = Oracle.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' The sort is applied to the returned recordset before it is read. Each ListItem is
            ' built from text alone, so the contact ID is both text and value.
            RS.Sort = "ContactID Asc"
            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                AssignedTo.Items.Add(New ListItem(RS.Fields("ContactID").Value))
                RS.MoveNext()
            End While
            RS.Close()
            Oracle = Nothing
        End If

        ' Each tier list gets a single blank entry. Tier2 gets real versions only when a loaded
        ' project has a Tier1 value.
        If Tier2.Items.Count < 1 Then Tier2.Items.Add("")
        If Tier3.Items.Count < 1 Then Tier3.Items.Add("")
        If Tier4.Items.Count < 1 Then Tier4.Items.Add("")

        ' The steering committee and project player lists are both filled from the same groups
        ' query, with the group name as text and the group ID as value.
        If SteeringCommitteeList.Items.Count < 1 Then
            SteeringCommitteeList.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Groups", "GroupID, GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                While Not RS.EOF
                    SteeringCommitteeList.Items.Add(New ListItem(RS.Fields("GroupName").Value, RS.Fields("GroupID").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        If ProjectPlayerList.Items.Count < 1 Then
            ProjectPlayerList.Items.Add("")
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Groups", "GroupID, GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                While Not RS.EOF
                    ProjectPlayerList.Items.Add(New ListItem(RS.Fields("GroupName").Value, RS.Fields("GroupID").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            Oracle = Nothing
        End If

        ' A pending new-project request clears the form once. Storing "False" afterwards stops it
        ' from clearing again on the next request.
        If Session("StartNewProject") = "True" Then
            ClearProject()
            Session.Remove("StartNewProject")
            Session.Add("StartNewProject", "False")
        End If

        'Get SelectedID from RecordLockProjectID
        If Not Session("RecordLockProjectID") Is Nothing Then
            ' The record lock ID is the only source of the project to show. Without it SelectedID
            ' stays Nothing, which compares as 0 rather than -1 below and fails the Is Nothing
            ' test, so the record block is skipped.
            SelectedID = Session("RecordLockProjectID")
        End If


        If SelectedID = -1 Then       'This triggers when the user's license is expired
            ' The message is a VBScript MsgBox block written into the ErrorMessage label, so the
            ' browser receives it as a script. Its text comes from the Application table under the
            ' key "<Language> <English text>", the same key scheme used for every translated label
            ' in this method. Exit Sub leaves all later steps undone, SetLoginView included.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " " & "Your current Project license has expired or your 90 day free trial may have past. Please contact BeldaLia Business Solutions Inc.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The record is read only on the first request, so values posted back on a postback are
        ' not overwritten from the database.
        If Not SelectedID Is Nothing And Page.IsPostBack = False Then
            Oracle = CreateObject("BeldaLia.biz")
            ' "*" returns every column, and the ID is quoted with its single quotes doubled. If no
            ' row matches, the whole load below, child counts included, is skipped.
            RS = Oracle.EAGet("Project", "*", "ProjectID = '" & Replace(SelectedID, "'", "''") & "'", 9999, "ProjectID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then

                ' DBID holds the loaded ID. The phase search criteria at the end of the method is
                ' built from it.
                DBID.Text = SelectedID

                If Not IsDBNull(RS.Fields("ProjectName").Value) Then
                    Name.Text = RS.Fields("ProjectName").Value
                    ProjectLabel.Text = Application.Item(Session("Language") & " " & "Project") & " " & RS.Fields("ProjectName").Value
                    ProjectLabel.ToolTip = RS.Fields("ProjectName").Value
                    Session.Remove("ProjectName")
                    ' ProjectName is kept in the session for later requests, and Remove then Add
                    ' replaces any value left by a previously viewed project.
                    Session.Add("ProjectName", RS.Fields("ProjectName").Value)
                End If

                ' For each dropdown field the first item is selected and its text is overwritten
                ' with the stored value, while that item's value stays what the list load gave it.
                ' For example, a Status list of " ", "Open" and "Closed" with stored "Closed"
                ' shows "Closed" at index 0 with value " ". The count guard makes sure index 0
                ' exists.
                If Not IsDBNull(RS.Fields("Status").Value) Then
                    If Status.Items.Count < 1 Then Status.Items.Add("")
                    Status.SelectedIndex = 0
                    Status.SelectedItem.Text = RS.Fields("Status").Value
                End If

                If Not IsDBNull(RS.Fields("Location").Value) Then
                    Location.Text = RS.Fields("Location").Value
                End If

                If Not IsDBNull(RS.Fields("Priority").Value) Then
                    If Priority.Items.Count < 1 Then Priority.Items.Add("")
                    Priority.SelectedIndex = 0
                    Priority.SelectedItem.Text = RS.Fields("Priority").Value
                End If

                If Not IsDBNull(RS.Fields("Impact").Value) Then
                    If Impact.Items.Count < 1 Then Impact.Items.Add("")
                    Impact.SelectedIndex = 0
                    Impact.SelectedItem.Text = RS.Fields("Impact").Value
                End If

                If Not IsDBNull(RS.Fields("Comments").Value) Then
                    Comment.Text = RS.Fields("Comments").Value
                End If

                ' Owner and Manager follow the same rule, so their first entry shows the stored
                ' name while its value stays the empty one set by the list load, not an
                ' AgentIDInt.
                If Not IsDBNull(RS.Fields("Owner").Value) Then
                    If Owner.Items.Count < 1 Then Owner.Items.Add("")
                    Owner.SelectedIndex = 0
                    Owner.SelectedItem.Text = RS.Fields("Owner").Value
                End If

                If Not IsDBNull(RS.Fields("Manager").Value) Then
                    If Manager.Items.Count < 1 Then Manager.Items.Add("")
                    Manager.SelectedIndex = 0
                    Manager.SelectedItem.Text = RS.Fields("Manager").Value
                End If

                ' Committee and player names go into text boxes, and the group dropdowns filled
                ' above stay as they are.
                If Not IsDBNull(RS.Fields("SteeringCommittee").Value) Then
                    Committee.Text = RS.Fields("SteeringCommittee").Value
                End If

                If Not IsDBNull(RS.Fields("ProjectPlayers").Value) Then
                    ProjectPlayer.Text = RS.Fields("ProjectPlayers").Value
                End If

                If Not IsDBNull(RS.Fields("SLA").Value) Then
                    If SLA.Items.Count < 1 Then SLA.Items.Add("")
                    SLA.SelectedIndex = 0
                    SLA.SelectedItem.Text = RS.Fields("SLA").Value
                End If

                If Not IsDBNull(RS.Fields("ProjectType").Value) Then
                    If ProjectType.Items.Count < 1 Then ProjectType.Items.Add("")
                    ProjectType.SelectedIndex = 0
                    ProjectType.SelectedItem.Text = RS.Fields("ProjectType").Value
                End If

                If Not IsDBNull(RS.Fields("AssignedTo").Value) Then
                    If AssignedTo.Items.Count < 1 Then AssignedTo.Items.Add("")
                    AssignedTo.SelectedIndex = 0
                    AssignedTo.SelectedItem.Text = RS.Fields("AssignedTo").Value
                End If

                ' Dates are assigned straight from the field, so their text form follows the
                ' current culture, which the session LCID may have set above.
                If Not IsDBNull(RS.Fields("ProposedStart").Value) Then
                    ProposedStart.Text = RS.Fields("ProposedStart").Value
                End If

                If Not IsDBNull(RS.Fields("ActualStart").Value) Then
                    ActualStart.Text = RS.Fields("ActualStart").Value
                End If

                If Not IsDBNull(RS.Fields("ProposedEnd").Value) Then
                    ProposedEnd.Text = RS.Fields("ProposedEnd").Value
                End If

                If Not IsDBNull(RS.Fields("ActualEnd").Value) Then
                    ActualEnd.Text = RS.Fields("ActualEnd").Value
                End If

                If Not IsDBNull(RS.Fields("Deadline").Value) Then
                    Deadline.Text = RS.Fields("Deadline").Value
                End If

                If Not IsDBNull(RS.Fields("AuditDate").Value) Then
                    AuditDate.Text = RS.Fields("AuditDate").Value
                End If

                ' A stored Tier1 makes the box read-only. When the field is null, ProjectTier1 is
                ' set to an empty string so the session does not keep a previous project's value.
                ' Tier2 to Tier4 are written only when the record has a value.
                If Not IsDBNull(RS.Fields("Tier1").Value) Then
                    Tier1.Text = RS.Fields("Tier1").Value
                    Session.Remove("ProjectTier1")
                    Session.Add("ProjectTier1", RS.Fields("Tier1").Value)
                    Tier1.ReadOnly = True
                Else        'Added 5/20/2010
                    Session.Remove("ProjectTier1")
                    Session.Add("ProjectTier1", "")
                End If

                If Not IsDBNull(RS.Fields("Tier2").Value) Then
                    Session.Remove("ProjectTier2")
                    Session.Add("ProjectTier2", RS.Fields("Tier2").Value)
                End If

                If Not IsDBNull(RS.Fields("Tier3").Value) Then
                    Session.Remove("ProjectTier3")
                    Session.Add("ProjectTier3", RS.Fields("Tier3").Value)
                End If

                If Not IsDBNull(RS.Fields("Tier4").Value) Then
                    Session.Remove("ProjectTier4")
                    Session.Add("ProjectTier4", RS.Fields("Tier4").Value)
                End If


                '8SEPTEMBER2011
                Dim RSC As New ADODB.Recordset

                'Company Name
                Company.Items.Clear()
                ' The company list is rebuilt with the record's company first, so it becomes the
                ' selected item, then a blank, then every company. Here the name is both text and
                ' value, and the record's company also appears a second time among the query rows.
                If Not IsDBNull(RS.Fields("CompanyName").Value) Then
                    Company.Items.Add(New ListItem(RS.Fields("CompanyName").Value, RS.Fields("CompanyName").Value))
                End If
                Company.Items.Add(New ListItem("", ""))
                Oracle = CreateObject("BeldaLia.biz")
                RSC = Oracle.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RSC.EOF Then
                    While Not RSC.EOF
                        Company.Items.Add(New ListItem(RSC.Fields("CompanyName").Value, RSC.Fields("CompanyName").Value))
                        RSC.MoveNext()
                    End While
                End If
                RSC.Close()
                Oracle = Nothing

                'Business Unit
                BusinessUnit.Items.Clear()
                ' Business units start with the record's own unit. SearchCriteria then comes from
                ' the selected company, which after the rebuild above is its first item: the
                ' record's company or the blank. A company named X gives "CompanyName = 'X'", and
                ' a blank gives the no-company filter. Company always holds the blank item added
                ' above, so SearchCriteria is always set here.
                If Not IsDBNull(RS.Fields("BusinessUnitName").Value) Then
                    BusinessUnit.Items.Add(New ListItem(RS.Fields("BusinessUnitName").Value, RS.Fields("BusinessUnitName").Value))
                End If
                If Not IsNothing(Company.SelectedItem) Then     'Ensures page is not loading for the first time
                    If Trim(Company.SelectedItem.Text) <> "" Then       'The selected item is not blank
                        SearchCriteria = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        SearchCriteria = "(CompanyID = 0 or CompanyID Is Null) "        'Return records having no Company
                    End If
                End If
                Oracle = CreateObject("BeldaLia.biz")
                RSC = Oracle.EAGet("BusinessUnit", "BusinessUnitName", SearchCriteria, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RSC.EOF Then
                    While Not RSC.EOF
                        If Not IsDBNull(RSC.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(RSC.Fields("BusinessUnitName").Value, RSC.Fields("BusinessUnitName").Value))
                        End If
                        RSC.MoveNext()
                    End While
                End If
                RSC.Close()
                Oracle = Nothing
                ' A blank entry closes each rebuilt organizational list, after the record's own
                ' value and the query rows.
                BusinessUnit.Items.Add(New ListItem("", ""))

                'Site
                SiteDropDown.Items.Clear()
                ' Sites are narrowed by both company and business unit: company X and unit Y give
                ' "CompanyName = 'X' And BusinessUnitName = 'Y'". A blank unit adds nothing, so
                ' the company condition applies alone.
                If Not IsDBNull(RS.Fields("SiteName").Value) Then
                    SiteDropDown.Items.Add(New ListItem(RS.Fields("SiteName").Value, RS.Fields("SiteName").Value))
                End If
                If Not IsNothing(BusinessUnit.SelectedItem) Then     'Ensures page is not loading for the first time
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then       'The selected item is not blank
                        If Len(SearchCriteria) = 0 Then
                            SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SearchCriteria = SearchCriteria & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                Oracle = CreateObject("BeldaLia.biz")
                RSC = Oracle.EAGet("Site", "SiteName", SearchCriteria, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RSC.EOF Then
                    While Not RSC.EOF
                        If Not IsDBNull(RSC.Fields("SiteName").Value) And Not IsDBNull(RSC.Fields("SiteName").Value) Then
                            SiteDropDown.Items.Add(New ListItem(RSC.Fields("SiteName").Value, RSC.Fields("SiteName").Value))
                        End If
                        RSC.MoveNext()
                    End While
                End If
                RSC.Close()
                Oracle = Nothing
                SiteDropDown.Items.Add(New ListItem("", ""))

                'Organization
                Organization.Items.Clear()
                ' Organization and department lookups run only when the list above has a selected
                ' item. Each appends its name to the same growing filter, so site Z adds " And
                ' SiteName = 'Z'". Unlike the earlier levels, the trailing blank is added only
                ' inside that branch.
                If Not IsDBNull(RS.Fields("OrganizationName").Value) Then
                    Organization.Items.Add(New ListItem(RS.Fields("OrganizationName").Value, RS.Fields("OrganizationName").Value))
                End If
                If Not IsNothing(SiteDropDown.SelectedItem) Then     'Ensures page is not loading for the first time
                    If Trim(SiteDropDown.SelectedItem.Text) <> "" Then       'The selected item is not blank
                        If Len(SearchCriteria) = 0 Then
                            SearchCriteria = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SearchCriteria = SearchCriteria & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                    Oracle = CreateObject("BeldaLia.biz")
                    RSC = Oracle.EAGet("Organization", "OrganizationName", SearchCriteria, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not RSC.EOF Then
                        While Not RSC.EOF
                            If Not IsDBNull(RSC.Fields("OrganizationName").Value) Then
                                Organization.Items.Add(New ListItem(RSC.Fields("OrganizationName").Value, RSC.Fields("OrganizationName").Value))
                            End If
                            RSC.MoveNext()
                        End While
                    End If
                    RSC.Close()
                    Oracle = Nothing
                    Organization.Items.Add(New ListItem("", ""))
                End If

                'Department
                Department.Items.Clear()
                ' Departments extend the filter with the organization name, so the final string
                ' can hold four conditions joined by And.
                If Not IsDBNull(RS.Fields("DepartmentName").Value) Then
                    Department.Items.Add(New ListItem(RS.Fields("DepartmentName").Value, RS.Fields("DepartmentName").Value))
                End If
                If Not IsNothing(Organization.SelectedItem) Then     'Ensures page is not loading for the first time
                    If Trim(Organization.SelectedItem.Text) <> "" Then       'The selected item is not blank
                        If Len(SearchCriteria) = 0 Then
                            SearchCriteria = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                    Oracle = CreateObject("BeldaLia.biz")
                    RSC = Oracle.EAGet("Department", "DepartmentName", SearchCriteria, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not RSC.EOF Then
                        While Not RSC.EOF
                            If Not IsDBNull(RSC.Fields("DepartmentName").Value) Then
                                Department.Items.Add(New ListItem(RSC.Fields("DepartmentName").Value, RSC.Fields("DepartmentName").Value))
                            End If
                            RSC.MoveNext()
                        End While
                    End If
                    RSC.Close()
                    Oracle = Nothing
                    Department.Items.Add(New ListItem("", ""))
                End If

                ' RS, the project row read above, is closed only here, after every organizational
                ' step has read its name field.
                RS.Close()
                Oracle = Nothing

                ' With a record loaded, the save button reads the translated "Modify" and the
                ' child-module buttons are enabled.
                Save.Text = Application.Item(Session("Language") & " " & "Modify")
                Delete.Enabled = True
                Resources.Enabled = True
                Phases.Enabled = True
                Items.Enabled = True
                Dependencies.Enabled = True
                Worklog.Enabled = True
                Tracking.Enabled = True
                Associations.Enabled = True
                Attachments.Enabled = True
                Delete.Enabled = True

                'Only populate second level Tiers when viewing an existing Project
                If Trim(Tier1.Text) <> "" Then
                    ' Versions are the distinct Version values of Categorizations rows whose
                    ' Product equals the trimmed Tier1 text. Null versions are skipped, and the
                    ' rest are appended after Tier2's blank entry. This call passes raw SQL
                    ' through EASelect instead of EAGet's table and filter arguments.
                    Oracle = CreateObject("BeldaLia.biz")
                    RS = Oracle.EASelect("Select Distinct Version FROM Categorizations WHERE Product = '" & Replace(Trim(Tier1.Text), "'", "''") & "' ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not RS.EOF Then
                        While Not RS.EOF
                            If Not IsDBNull(RS.Fields("Version").Value) Then
                                Tier2.Items.Add(New ListItem(RS.Fields("Version").Value, RS.Fields("Version").Value))
                            End If
                            RS.MoveNext()
                        End While
                    End If
                    RS.Close()
                    Oracle = Nothing
                End If

                'Populate WorklogEntries Repeater field
                Dim DS As New DataSet

                ' The counts use a second business object whose EAGet returns a DataSet, not a
                ' recordset. Only the row count of its first table is used, filtered by the
                ' session record lock ID.
                Oracle = CreateObject("BizClass.NET")
                DS = Oracle.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' A nonzero count makes the button dark blue and bold and sets its text to the
                ' count plus the singular or plural translated word. One row gives "1 " plus the
                ' "Worklog" entry, and 3 rows give "3 " plus the "Worklogs" entry. With no rows
                ' the button keeps its existing look and text. Each count below follows the same
                ' rule.
                If DS.Tables(0).Rows.Count > 0 Then
                    Worklog.ForeColor = System.Drawing.Color.DarkBlue
                    Worklog.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Worklog.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Worklog")
                    Else
                        Worklog.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Worklogs")
                    End If
                End If
                ' DS is disposed after each count and then replaced by the next call's result.
                DS.Dispose()
                Oracle = Nothing

                ''Populate Resources Repeater field
                Oracle = CreateObject("BizClass.NET")
                ' Resources, phases and items are matched by ProjectID directly.
                DS = Oracle.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Resources.ForeColor = System.Drawing.Color.DarkBlue
                    Resources.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Resources.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Resource")
                    Else
                        Resources.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Resources")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

                ''Populate ProjectPhase Repeater field
                Oracle = CreateObject("BizClass.NET")
                DS = Oracle.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Phases.ForeColor = System.Drawing.Color.DarkBlue
                    Phases.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Phases.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Phase")
                    Else
                        Phases.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Phases")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

                ''Populate ProjectItem Repeater field
                Oracle = CreateObject("BizClass.NET")
                DS = Oracle.EAGet("ProjectItem", "ProjectItemID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Items.ForeColor = System.Drawing.Color.DarkBlue
                    Items.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Items.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Item")
                    Else
                        Items.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Items")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

                ''Populate Attachments Repeater field
                Oracle = CreateObject("BizClass.NET")
                ' Attachments are matched on the generic module pair, EAModule 'Project' plus the
                ' project ID.
                DS = Oracle.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = System.Drawing.Color.DarkBlue
                    Attachments.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Attachment")
                    Else
                        Attachments.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Attachments")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

                ''Populate Association Repeater field
                Oracle = CreateObject("BizClass.NET")
                ' Associations count rows where the project is on either side of the link, as the
                ' source record or as the associated record.
                DS = Oracle.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "') or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "')", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = System.Drawing.Color.DarkBlue
                    Associations.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Associations.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Association")
                    Else
                        Associations.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Associations")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

                ''Populate Dependency Repeater field
                Oracle = CreateObject("BizClass.NET")
                ' Dependencies use the same module pair as attachments, sorted ascending.
                DS = Oracle.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DS.Tables(0).Rows.Count > 0 Then
                    Dependencies.ForeColor = System.Drawing.Color.DarkBlue
                    Dependencies.Font.Bold = True
                    If DS.Tables(0).Rows.Count = 1 Then
                        Dependencies.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Dependency")
                    Else
                        Dependencies.Text = DS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Dependencies")
                    End If
                End If
                DS.Dispose()
                Oracle = Nothing

            End If
        End If

        'Set SteeringCommitte ID and ProjectPlayer ID
        If Not IsNothing(Session("RecordLockProjectID")) Then
            ' Runs on every request that has a record lock ID, postbacks included, and refreshes
            ' the committee and player group IDs kept in the session. Null fields leave any
            ' earlier session value in place.
            Oracle = CreateObject("BeldaLia.biz")
            RS = Oracle.EAGet("Project", "ProjectName, SteeringCommitteeID, ProjectPlayersID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 9999, "ProjectID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                If Not IsDBNull(RS.Fields("SteeringCommitteeID").Value) Then
                    Session.Remove("RecordLockSteeringCommitteeID")
                    Session.Add("RecordLockSteeringCommitteeID", RS.Fields("SteeringCommitteeID").Value)
                End If
                If Not IsDBNull(RS.Fields("ProjectPlayersID").Value) Then
                    Session.Remove("RecordLockProjectPlayersID")
                    Session.Add("RecordLockProjectPlayersID", RS.Fields("ProjectPlayersID").Value)
                End If
            End If
            RS.Close()
            Oracle = Nothing
        End If

        'Save user changes to datagrid if returning from one of the child modules to this parent
        If Page.IsPostBack = False Then
            ' Called after the record load, and on first requests only, so it runs later than the
            ' stored values are written.
            RestoreDirtyData()
        End If

        'Set role-based view of page
        SetLoginView()

        'Added 11OCT2009
        'Set the initial ProjectPhases datagrid search criteria to all records
        'Only set variable for subsequent datagrid DataBind actions on postbacks
        If Page.IsPostBack = False And IsNothing(Session("ProjectInitialLoad")) Then
            ' ProjectInitialLoad is set once per session, so this block runs only on the first
            ' non-postback request of a session.
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "1=1")
            Session.Add("ProjectInitialLoad", True)
        End If


        'If a Project has not been selected yet, no phases should be visibile in the datagrid.  Added 11OCT2009
        If Trim(DBID.Text).Length > 0 Then
            ' The phase filter is rebuilt on every request from DBID. An ID of 42 gives "ProjectID
            ' = '42'", while an empty box gives "1=2", which no row satisfies.
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "ProjectID = '" & Replace(Trim(DBID.Text), "'", "''") & "'")
        Else
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "1=2")
        End If

' The target of the error handler set at the top. Errors skip every step between the failing line
' and here, and are shown (a redirect's thread abort is no error to show).
ExitSub:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)

    End Sub

End Class
