' Prepares the change request form on each load. It first turns away contact logins, timed-out
' sessions and users without read permission on changes. It then fills every empty dropdown from
' lookup queries made through late-bound COM business objects. When the session names a change to
' open and the request is not a postback, it moves the user's record lock onto that change and
' falls back to LockChange when someone else holds the lock. It then loads the change row into the
' controls and shows counts of the linked worklogs, tasks, approvals and other records. Last,
' session flags restore saved form data, copy in a chosen contact or reset the form for a new
' change, in that order.
Partial Public Class Change
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error handler is armed only when tracing is off. With tracing on, a runtime error
        ' propagates to the normal page error handling. With tracing off, any error jumps to the
        ' ErrorHandler label at the end, which just exits, so the page renders with whatever was
        ' filled in before the failure.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Contact logins, including LDAP contacts, are sent to the console page held in the
        ' session. Response.Redirect with a single argument ends the current response, so none of
        ' the code below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A Label keeps its Text in view state, so without this reset a MsgBox script written into
        ' ErrorMessage on an earlier request would render and pop up again on every postback.
        ErrorMessage.Text = "" 'Clears current contents of the ErrorMessage Web Form Control
        ' A missing LoggedIn value is treated as an expired session. The query string flag lets
        ' the login page tell a timeout apart from a plain visit.
        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        Else
            ' Apostrophes in the login ID are doubled before the permission check, so an ID
            ' containing a quote cannot break the quoted literal. Users without Read rights on the
            ' Change module go back to the console.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                Response.Redirect("Console.aspx")
            End If
        End If

        ' Both tests are needed. IsNothing rejects a missing key, and the late-bound comparison
        ' with Nothing also rejects an empty string or 0. A stored LCID of 0 is therefore skipped
        ' instead of being assigned. A valid value sets the culture that later date and number
        ' conversions on this page use.
        If Not IsNothing(Session("LCID")) Then 'Can be set on console.aspx.vb Page_Load
            If Not Session("LCID") = Nothing Then
                Session.LCID() = Session("LCID")
            End If
        End If

        ' This second login test uses StillLoggedIn and redirects to the login page without the
        ' timeout flag. Everything else in the method sits inside its Else branch, so nothing
        ' below runs for a user who fails it.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        Else
            If Page.IsPostBack = False Then 'Clear the Session("LastPage")
                Session.Remove("LastPage")
            End If

            If Page.IsPostBack = False Then 'Loads the Tooltips
                LoadToolTip() 'Loads the tooltips from the Tooltip database table
            End If

            ' Translation runs only on the initial request and only for non-English sessions. Item
            ' text lookups further down use the same language key in the Application collection,
            ' so those labels are translated separately each time they are built.
            If Session("Language") <> "English" And Page.IsPostBack = False Then 'Strips out the English and replaces it with the proper language
                Translate()
            End If

            'Initialize the Recordset variables
            Dim objRecordset, objRecordset2 As New ADODB.Recordset 'Holds the current Change Request
            Dim objRecordset3 As New ADODB.Recordset
            Dim objWorklogDS As DataSet
            ' Declared as Object so that any ProgID can be assigned. The EasyAccess.biz object
            ' hands back ADODB recordsets, while the BizClass.NET object's EAGet result is read as
            ' a DataSet further down. Each block creates a fresh instance and sets the variable to
            ' Nothing afterwards.
            Dim objAttributeClass As Object
            Dim strTempFilter As String
            Dim RecLockSuccess As Boolean
            Dim LockSuccess As Boolean
            ' Receives the login ID of whoever currently owns the lock on the change, as returned
            ' by checkRecordLock. It is compared with the session login ID to decide whether the
            ' lock belongs to this user.
            Dim CurrentRecLockID As String
            Dim Agent As String
            Dim l As Integer

            'If this is the initial page load, create the dropdowns options
            If State.Items.Count < 1 Then
                ' Dropdowns persist their items in view state, so the empty-list test makes each
                ' lookup run only on the first request. The leading blank at index 0 matters: when
                ' a change is loaded, index 0 is selected and its text is overwritten with the
                ' stored value. A second blank at the end keeps an empty choice in the list after
                ' that overwrite.
                State.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "ShortName Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    ' A row is listed only when both its short name and full name are non-null,
                    ' shown as "short - full". For example, ShortName TX with State Texas becomes
                    ' the item "TX - Texas". A row missing either part is skipped.
                    If Not IsDBNull(objRecordset.Fields("ShortName").Value) And Not IsDBNull(objRecordset.Fields("State").Value) Then
                        State.Items.Add(objRecordset.Fields("ShortName").Value & " - " & objRecordset.Fields("State").Value)
                    End If
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                ' The trailing blank survives after index 0 is replaced by a stored state, so the
                ' user can still pick an empty state.
                State.Items.Add("")
            End If

            If Status.Items.Count < 1 Then
                Status.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Statuses come from a dedicated list call for the Change module and are sorted
                ' client-side on the recordset by status name before they are read.
                objRecordset = objAttributeClass.getStatusList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "Status Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Status.Items.Add(objRecordset.Fields("Status").Value)
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Status.Items.Add("")
            End If
            If ApprovalPhase.Items.Count < 1 Then
                ApprovalPhase.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' The calls follow one argument shape: table, column list, filter, a count, a sort
                ' order, and then the caller's login type, login ID and session ID. Approval
                ' phases are ordered by PhaseID, not alphabetically, so the list keeps the
                ' workflow order stored in the table.
                objRecordset = objAttributeClass.EAGet("Phase", "Phase", "EAModule='Approval'", 9999, "PhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    ApprovalPhase.Items.Add(New ListItem(objRecordset.Fields("Phase").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                ApprovalPhase.Items.Add("")
            End If
            If ApprovalStatus.Items.Count < 1 Then
                ' Approval status gets only a single-space placeholder here. It gets real content
                ' only when a loaded change supplies one, by overwriting this first item.
                ApprovalStatus.Items.Add(" ")
            End If
            If [Type].Items.Count < 1 Then
                [Type].Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Type, Risk, Impact and Urgency all follow the same pattern: rows filtered to the
                ' Change module and sorted by their own value, between a leading and a trailing
                ' blank. The method name is written in lower case here, which still works because
                ' Visual Basic resolves late-bound member names without regard to case.
                objRecordset = objAttributeClass.eaget("Type", "Type", "EAModule='Change'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    [Type].Items.Add(New ListItem(objRecordset.Fields("Type").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                [Type].Items.Add("")
            End If

            If Risk.Items.Count < 1 Then
                Risk.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.eaget("Risk", "Risk", "EAModule='Change'", 9999, "Risk Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Risk.Items.Add(New ListItem(objRecordset.Fields("Risk").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Risk.Items.Add("")
            End If
            If Impact.Items.Count < 1 Then
                Impact.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.eaget("Impact", "Impact", "EAModule='Change'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Impact.Items.Add(New ListItem(objRecordset.Fields("Impact").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Impact.Items.Add("")
            End If
            If Urgency.Items.Count < 1 Then
                Urgency.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.eaget("Urgency", "Urgency", "EAModule='Change'", 9999, "Urgency Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Urgency.Items.Add(New ListItem(objRecordset.Fields("Urgency").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Urgency.Items.Add("")
            End If

            If Priority.Items.Count < 1 Then
                Priority.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Priorities are listed by their PriorityID, so the dropdown shows the ID itself
                ' and orders by it, not by any name.
                objRecordset = objAttributeClass.getPriorityList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "PriorityID Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Priority.Items.Add(New ListItem(objRecordset.Fields("PriorityID").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Priority.Items.Add("")
            End If

            'Q001 Start
            If Product.Items.Count < 1 Then
                Product.Items.Add("")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Products qualify when their module is Change or unset, and their company is
                ' unset or is the name of a group the current login belongs to, found through the
                ' Groups and GroupMembers subqueries. The filter text ends with a group-by on
                ' Product so that a product shared by several categorization rows is listed once.
                objRecordset = objAttributeClass.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Product.Items.Add(objRecordset.Fields("Product").Value)
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                Product.Items.Add("")
            End If
            'Q001 Stop

            If CompanyDropDownList.Items.Count < 1 Then
                ' Here each item's value is the CompanyID and its text the name, with a single
                ' leading blank whose value is empty. When a change is loaded this list is rebuilt
                ' using the company name as the value instead.
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then
                    Do While Not objRecordset.EOF
                        CompanyDropDownList.Items.Add(New ListItem(objRecordset.Fields("CompanyName").Value, objRecordset.Fields("CompanyID").Value))
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If

            If Page.IsPostBack = False Then
                ' Unlike the lists above, this one is rebuilt on every initial request even if it
                ' already holds items. Index 0 is a single space with value 0, which stands for
                ' "no business unit".
                BusinessUnit.Items.Clear()
                BusinessUnit.Items.Add(" ")
                BusinessUnit.Items(0).Text = " "
                BusinessUnit.Items(0).Value = 0
                Dim i As Integer = 0
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Only business units not tied to any company are offered at first. Units of a
                ' specific company are listed when a loaded change supplies the company.
                objRecordset = objAttributeClass.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        If Not IsDBNull(objRecordset.Fields("BusinessUnitName").Value) Then
                            ' i tracks the index of the item just added, because rows with a null
                            ' name are skipped. For example, if the first row's name is null and
                            ' the second is "Sales", i stays 0 for the first and becomes 1 for
                            ' "Sales". That sets Items(1) to display "Sales" with that row's
                            ' BusinessUnitID as value.
                            i = i + 1
                            BusinessUnit.Items.Add(objRecordset.Fields("BusinessUnitName").Value)
                            BusinessUnit.Items(i).Text = objRecordset.Fields("BusinessUnitName").Value
                            BusinessUnit.Items(i).Value = objRecordset.Fields("BusinessUnitID").Value
                        End If
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            ' On a postback the list normally comes back from view state. This guarantees at least
            ' the value-0 placeholder if it arrives empty.
            If BusinessUnit.Items.Count < 1 Then
                BusinessUnit.Items.Add(New ListItem(" ", 0))
            End If
            If Page.IsPostBack = False Then
                SiteDropDown.Items.Clear()
                SiteDropDown.Items.Add(" ")
                SiteDropDown.Items(0).Text = " "
                SiteDropDown.Items(0).Value = 0
                Dim i As Integer = 0
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Sites are offered only when they belong to neither a business unit nor a
                ' company, with 0 and NULL both meaning unassigned. Naming, index counting and the
                ' value-0 placeholder work as in the business unit list.
                objRecordset = objAttributeClass.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        If Not IsDBNull(objRecordset.Fields("SiteName").Value) Then
                            i = i + 1
                            SiteDropDown.Items.Add(objRecordset.Fields("SiteName").Value)
                            SiteDropDown.Items(i).Text = objRecordset.Fields("SiteName").Value
                            SiteDropDown.Items(i).Value = objRecordset.Fields("SiteID").Value
                        End If
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If SiteDropDown.Items.Count < 1 Then
                SiteDropDown.Items.Add(New ListItem(" ", 0))
            End If
            If Page.IsPostBack = False Then
                Organization.Items.Clear()
                Organization.Items.Add(" ")
                Organization.Items(0).Text = " "
                Organization.Items(0).Value = 0
                Dim i As Integer = 0
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Organizations must be unassigned at all three higher levels: site, business unit
                ' and company. Each level accepts either 0 or NULL.
                objRecordset = objAttributeClass.eaget("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        If Not IsDBNull(objRecordset.Fields("OrganizationName").Value) Then
                            i = i + 1
                            Organization.Items.Add(objRecordset.Fields("OrganizationName").Value)
                            Organization.Items(i).Text = objRecordset.Fields("OrganizationName").Value
                            Organization.Items(i).Value = objRecordset.Fields("OrganizationID").Value
                        End If
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If Organization.Items.Count < 1 Then
                Organization.Items.Add(New ListItem(" ", 0))
            End If
            If Page.IsPostBack = False Then
                Department.Items.Clear()
                Department.Items.Add(" ")
                Department.Items(0).Text = " "
                Department.Items(0).Value = 0
                Dim i As Integer = 0
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Departments must be unassigned at all four higher levels before they appear in
                ' the initial list. The counter and placeholder logic matches the three lists
                ' above.
                objRecordset = objAttributeClass.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF Then
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        If Not IsDBNull(objRecordset.Fields("DepartmentName").Value) Then
                            i = i + 1
                            Department.Items.Add(objRecordset.Fields("DepartmentName").Value)
                            Department.Items(i).Text = objRecordset.Fields("DepartmentName").Value
                            Department.Items(i).Value = objRecordset.Fields("DepartmentID").Value
                        End If
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If Department.Items.Count < 1 Then
                Department.Items.Add(New ListItem(" ", 0))
            End If

            If ContactID.Items.Count < 1 Then
                ContactID.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                'Check if the user is a Contact
                If Session("LoginType") = "Contact" Then
                    objRecordset = objAttributeClass.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    objRecordset = objAttributeClass.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If
                objRecordset.Sort = "ContactID Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    ContactID.Items.Add(New ListItem(objRecordset.Fields("ContactID").Value))
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            ' The threshold here is 2, not 1, so the list is cleared and rebuilt when it holds at
            ' most one item. This includes a list left with only the placeholder. Groups come from
            ' the group-name list call, sorted by name.
            If AssignedToGroup.Items.Count < 2 Then
                AssignedToGroup.Items.Clear()
                AssignedToGroup.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "GroupName Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    AssignedToGroup.Items.Add(objRecordset.Fields("GroupName").Value)
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
                AssignedToGroup.Items.Add(" ")
            End If
            'Now load the Implementoer Group dropdown
            If ImplementorGroup.Items.Count < 2 Then
                ' Uses the same group source and rebuild rule as the assigned-to group list, but
                ' adds no trailing blank.
                ImplementorGroup.Items.Clear()
                ImplementorGroup.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "GroupName Asc"
                If Not objRecordset.EOF Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    ImplementorGroup.Items.Add(objRecordset.Fields("GroupName").Value)
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If Implementor.Items.Count < 1 Then
                ' Implementor, Change Manager and Assigned To each run the same agent-list query.
                ' The sort and MoveFirst are applied only when rows exist, and an empty result
                ' leaves just the leading space.
                Implementor.Items.Clear()
                Implementor.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF() Then
                    objRecordset.Sort = "AgentID Asc"
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        Implementor.Items.Add(objRecordset.Fields("AgentID").Value)
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If ChangeManager.Items.Count < 1 Then
                ChangeManager.Items.Clear()
                ChangeManager.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF() Then
                    objRecordset.Sort = "AgentID Asc"
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        ChangeManager.Items.Add(objRecordset.Fields("AgentID").Value)
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
            End If
            If AssignedTo.Items.Count < 1 Then
                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                objRecordset = objAttributeClass.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not objRecordset.EOF() Then
                    objRecordset.Sort = "AgentID Asc"
                    objRecordset.MoveFirst()
                    Do While Not objRecordset.EOF
                        AssignedTo.Items.Add(objRecordset.Fields("AgentID").Value)
                        objRecordset.MoveNext()
                    Loop
                End If
                objRecordset.Close()
                objAttributeClass = Nothing
                ' Only the Assigned To agent list gets a trailing blank. It may be rebuilt again
                ' below from the members of the assigned group.
                AssignedTo.Items.Add(" ")
            End If
            If SLA.Items.Count < 1 Then
                SLA.Items.Add(" ")
                objAttributeClass = CreateObject("EasyAccess.biz")
                ' SLAs are offered by name for the Change module, between a leading space and no
                ' trailing entry.
                objRecordset = objAttributeClass.getSLAShortList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset.Sort = "SLAName Asc"
                If Not objRecordset.EOF() Then objRecordset.MoveFirst()
                Do While Not objRecordset.EOF()
                    SLA.Items.Add(objRecordset.Fields("SLAName").Value)
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
                objAttributeClass = Nothing
            End If

            ' The ID of the change the user asked to open, placed in the session by other pages.
            ' It is kept as Object so it can be compared with -1, tested for Nothing, concatenated
            ' into labels and passed to the lock calls unchanged.
            Dim ChangeRequestID As Object = Session("RecordLockChangeIDTryAndGetLock")

            ' The value -1 is the signal for an expired server license: the page shows the notice
            ' and stops before any lock or record work. A missing ID compares as 0 under late
            ' binding, so it does not match here.
            If ChangeRequestID = -1 Then
                ' The message is a client-side VBScript MsgBox written into the label. Translated
                ' phrases come from the Application collection, keyed by language plus a space
                ' plus the English text. For example, with language "French" the key is "French
                ' Your current Server License has expired. Please contact your .Biz
                ' Administrator.".
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' The record is loaded only when an ID is present and the request is not a postback.
            ' On postbacks the controls keep the user's edits from view state instead.
            If Not ChangeRequestID Is Nothing And Page.IsPostBack = False Then

                Dim LoginID As String = Session("LoginID")
                ChangeRequestLabel.Text = Application.Item(Session("Language") & " Change") & " " & ChangeRequestID
                ' The save button text becomes the translated "Modify" caption, since an existing
                ' change is being edited rather than created.
                SaveChange.Text = Application.Item(Session("Language") & " Modify")

                Dim objBizClass As Object

                If Not IsNothing(Session("RecordLockChangeID")) Then 'This is not an empty Change Request template
                    'Delete the Old Change Record Lock record
                    objBizClass = CreateObject("EasyAccess.biz")
                    ' Removes the lock this user held on the previously opened change before
                    ' locking the new one, so moving between changes does not leave stale locks.
                    ' The filter matches that change ID, the Change module and the lock owner,
                    ' with the login ID quote-doubled.
                    RecLockSuccess = objBizClass.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockChangeID") & " And EAModule = 'Change' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objBizClass = Nothing

                End If

                'See if the record is Locked.
                'Insert a new change record lock
                objBizClass = CreateObject("BizClass.NET")
                ' Tries to take the lock on the requested change. LockSuccess records whether it
                ' was granted, and the result is interpreted together with the owner check that
                ' follows.
                LockSuccess = objBizClass.getRecordLock(ChangeRequestID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBizClass = Nothing

                'See if the record is locked by someone else
                objBizClass = CreateObject("BizClass.NET")
                ' Reads back the current owner of the lock. This is needed because getRecordLock
                ' can fail either because someone else holds the lock or because this same user
                ' already does.
                CurrentRecLockID = objBizClass.checkRecordLock(ChangeRequestID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBizClass = Nothing

                'If the change request is currently locked by someoen else
                'Change the Modifi to Display and display a warning message to the user
                If LockSuccess = False And Not CurrentRecLockID = Session("LoginID") Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & " The Change Request is currently locked. You will not be able to make changes to this Incident " & " " & Application.Item(Session("Language") & " The Lock Owner is") & " " & CurrentRecLockID & "."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("RecordLockChangeID")
                    Session.Add("RecordLockChangeID", ChangeRequestID)
                    ' LockChange runs after the message is set up and after the session ID is
                    ' recorded.
                    LockChange()
                Else
                    'If the change request is locked by You
                    If CurrentRecLockID = Session("LoginID") Then
                        'Release the record lock when a change request is opened that you already have a lock on.
                        objBizClass = CreateObject("BizClass.NET")
                        ' When this user already owns the lock, it is deleted first and then taken
                        ' again below. Reopening a change the user has locked therefore refreshes
                        ' the lock instead of failing.
                        LockSuccess = objBizClass.deleteRecordLock(ChangeRequestID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        objBizClass = Nothing
                    End If
                    'Insert a new change record lock
                    objBizClass = CreateObject("BizClass.NET")
                    ' This second attempt also runs when the first one succeeded. Its result alone
                    ' decides whether the form stays editable.
                    LockSuccess = objBizClass.getRecordLock(ChangeRequestID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objBizClass = Nothing

                    ' If even the retry is refused, the form is locked and a generic message
                    ' without the owner's name is shown. Both branches record the change ID in the
                    ' session.
                    If LockSuccess = False Then
                        Session.Remove("RecordLockChangeID")
                        Session.Add("RecordLockChangeID", ChangeRequestID)
                        LockChange()
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & "The Change Request is currently locked. You will not be able to make any changes. " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Else
                        ' Success path: RecordLockChangeID now names this change, which is the key
                        ' the cleanup step above reads on the next visit.
                        Session.Remove("RecordLockChangeID")
                        Session.Add("RecordLockChangeID", ChangeRequestID)
                    End If

                End If

                'If lockid = ten system will lock for other users
                'if unlock then the locknumber will diff ..saying locked by user
                'need to open display only
                'copy from display
                ChangeRequestLabel.Text = Application.Item(Session("Language") & " Change Request") & " " & ChangeRequestID


                ' Holds the quote-doubled product name passed to the version list call, despite
                ' its name.
                Dim strVersion As String
                ' Five slots, indexes 0 to 4, for the categorization values passed to the
                ' platform, database and group lookups. The array is recreated before each of
                ' those uses.
                Dim ValuesToPass(4) As Object

                'Now add to the existing dropdowns

                objAttributeClass = CreateObject("EasyAccess.biz")
                ' Fetches every column of the one matching change. Column values are read below by
                ' name.
                objRecordset = objAttributeClass.EAGet("Change", "*", "ChangeID = " & ChangeRequestID, 1, "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' If the change no longer exists, the form is cleared and the method exits. This
                ' skips the linked-record counts and everything else that follows, including the
                ' session-flag handling at the end.
                If objRecordset.EOF Then
                    objRecordset.Close()
                    objAttributeClass = Nothing
                    ClearChange()
                    Exit Sub
                Else
                    ' ChangeID.Text is set here because every linked-record query below builds its
                    ' filter from this text, not from ChangeRequestID.
                    ChangeID.Text = ChangeRequestID
                    If Not IsDBNull(objRecordset.Fields("FirstName").Value) Then
                        FirstName.Text = objRecordset.Fields("FirstName").Value
                    End If

                    'Q002 Start
                    Product.Items.Clear()
                    ' The list was just cleared, so it is always rebuilt here. Products of the
                    ' change's company also qualify. When the record has a Tier1 value, this list
                    ' is replaced again further down.
                    If Product.Items.Count < 1 Then
                        Product.Items.Add("")
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        ' This query differs from the first-load product list in one way: it also
                        ' accepts products tagged with the change's own company. Appending an
                        ' empty string turns a null company into "" before quotes are doubled, so
                        ' a missing company gives Company = '' instead of an error.
                        objRecordset2 = objAttributeClass.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule is Null or EAModule = '') and (Company is NULL or Company = '' or Company = '" & Replace(objRecordset.Fields("Company").Value & "", "'", "''") & "' or Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            objRecordset2.MoveFirst()
                            Do While Not objRecordset2.EOF
                                If Not IsDBNull(objRecordset2.Fields("Product").Value) Then
                                    Product.Items.Add(New ListItem(objRecordset2.Fields("Product").Value, objRecordset2.Fields("Product").Value))
                                End If
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                    End If
                    'Q002 Stop
                    If Not IsDBNull(objRecordset.Fields("LastName").Value) Then
                        LastName.Text = objRecordset.Fields("LastName").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Sequence").Value) Then
                        Sequence.Text = objRecordset.Fields("Sequence").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Phone").Value) Then
                        Phone.Text = objRecordset.Fields("Phone").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("EMail").Value) Then
                        EMail.Text = objRecordset.Fields("Email").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Address").Value) Then
                        Address.Text = objRecordset.Fields("Address").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("City").Value) Then
                        City.Text = objRecordset.Fields("City").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ContactID").Value) Then
                        ' Stored dropdown values are shown by selecting index 0 and overwriting
                        ' its text and value. An empty list first gets two blanks, so index 0 can
                        ' take the stored value while one blank remains. For example, an empty
                        ' list plus a stored contact ID gives the items: that ID, then blank.
                        If ContactID.Items.Count < 1 Then
                            ContactID.Items.Add(New ListItem("", ""))
                            ContactID.Items.Add(New ListItem("", ""))
                        End If
                        ContactID.SelectedIndex = 0
                        ContactID.SelectedItem.Text = objRecordset.Fields("ContactID").Value
                        ContactID.SelectedItem.Value = objRecordset.Fields("ContactID").Value
                    End If

                    If Not IsDBNull(objRecordset.Fields("Duration").Value) Then
                        Duration.Text = objRecordset.Fields("Duration").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("State").Value) Then
                        ' The stored State value replaces the leading blank, so the selected entry
                        ' holds whatever text the change row contains. That text need not match
                        ' the "short - full" form used by the rest of the list.
                        If State.Items.Count < 1 Then
                            State.Items.Add(New ListItem("", ""))
                            State.Items.Add(New ListItem("", ""))
                        End If
                        State.SelectedIndex = 0
                        State.SelectedItem.Text = objRecordset.Fields("State").Value
                        State.SelectedItem.Value = objRecordset.Fields("State").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ZipCode").Value) Then
                        Zip.Text = objRecordset.Fields("ZipCode").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Status").Value) Then
                        If Status.Items.Count < 1 Then
                            Status.Items.Add(New ListItem("", ""))
                            Status.Items.Add(New ListItem("", ""))
                        End If
                        Status.SelectedIndex = 0
                        Status.SelectedItem.Text = objRecordset.Fields("Status").Value
                        Status.SelectedItem.Value = objRecordset.Fields("Status").Value
                        ' The status as loaded is kept in the session, presumably so a later step
                        ' can compare it with the status being saved. When the change has no
                        ' status the key is removed, so a value from a previously opened change
                        ' cannot leak through.
                        Session.Remove("OriginalChangeStatus")
                        Session.Add("OriginalChangeStatus", objRecordset.Fields("Status").Value)
                    Else
                        Session.Remove("OriginalChangeStatus")
                    End If

                    'Q003 Start
                    If Not IsDBNull(objRecordset.Fields("StatusReason").Value) Then
                        ' A blank item is added first so the list has an index 0 even when no
                        ' reasons can be looked up. When the selected status text is not blank,
                        ' the list is instead cleared and rebuilt from the reasons defined for
                        ' that status.
                        StatusReason.Items.Add("")
                        'Get the Status Reason List
                        If Trim(Status.SelectedItem.Text) <> "" Then
                            objAttributeClass = CreateObject("EasyAccess.biz")
                            objRecordset2 = objAttributeClass.EAGet("StatusReason", "Reason", "EAModule = 'Change' AND Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            ' l is the index the next reason will occupy, starting at 1 because
                            ' the single-space item sits at index 0. Null reasons are skipped
                            ' without advancing it.
                            l = 1
                            StatusReason.Items.Clear()
                            StatusReason.Items.Add(" ")
                            If Not objRecordset2.EOF Then
                                objRecordset2.MoveFirst()
                                Do While Not objRecordset2.EOF
                                    If Not IsDBNull(objRecordset2.Fields("Reason").Value) Then
                                        StatusReason.Items.Add(objRecordset2.Fields("Reason").Value)
                                        StatusReason.Items(l).Text = objRecordset2.Fields("Reason").Value
                                        l = l + 1
                                    End If
                                    objRecordset2.MoveNext()
                                Loop
                            End If
                            objRecordset2.Close()
                            objAttributeClass = Nothing
                        End If

                        ' The stored reason is then written over index 0, the item a dropdown
                        ' shows when nothing else is selected. The rebuilt reasons follow it.
                        StatusReason.Items(0).Text = objRecordset.Fields("StatusReason").Value
                        StatusReason.SelectedItem.Text = objRecordset.Fields("StatusReason").Value
                    End If
                    'Q003 Stop
                    If Not IsDBNull(objRecordset.Fields("Type").Value) Then
                        If [Type].Items.Count < 1 Then
                            [Type].Items.Add(New ListItem("", ""))
                            [Type].Items.Add(New ListItem("", ""))
                        End If
                        [Type].SelectedIndex = 0
                        [Type].SelectedItem.Text = objRecordset.Fields("Type").Value
                        [Type].SelectedItem.Value = objRecordset.Fields("Type").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Risk").Value) Then
                        If Risk.Items.Count < 1 Then
                            Risk.Items.Add(New ListItem("", ""))
                            Risk.Items.Add(New ListItem("", ""))
                        End If
                        Risk.SelectedIndex = 0
                        Risk.SelectedItem.Text = objRecordset.Fields("Risk").Value
                        Risk.SelectedItem.Value = objRecordset.Fields("Risk").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Impact").Value) Then
                        If Impact.Items.Count < 1 Then
                            Impact.Items.Add(New ListItem("", ""))
                            Impact.Items.Add(New ListItem("", ""))
                        End If
                        Impact.SelectedIndex = 0
                        Impact.SelectedItem.Text = objRecordset.Fields("Impact").Value
                        Impact.SelectedItem.Value = objRecordset.Fields("Impact").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Urgency").Value) Then
                        If Urgency.Items.Count < 1 Then
                            Urgency.Items.Add(New ListItem("", ""))
                            Urgency.Items.Add(New ListItem("", ""))
                        End If
                        Urgency.SelectedIndex = 0
                        Urgency.SelectedItem.Text = objRecordset.Fields("Urgency").Value
                        Urgency.SelectedItem.Value = objRecordset.Fields("Urgency").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("SLA").Value) Then
                        If SLA.Items.Count < 1 Then
                            SLA.Items.Add(New ListItem("", ""))
                            SLA.Items.Add(New ListItem("", ""))
                        End If
                        SLA.SelectedIndex = 0
                        SLA.SelectedItem.Text = objRecordset.Fields("SLA").Value
                        SLA.SelectedItem.Value = objRecordset.Fields("SLA").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ApprovalStatus").Value) Then
                        If ApprovalStatus.Items.Count < 1 Then
                            ApprovalStatus.Items.Add(New ListItem("", ""))
                            ApprovalStatus.Items.Add(New ListItem("", ""))
                        End If
                        ApprovalStatus.SelectedIndex = 0
                        ApprovalStatus.SelectedItem.Text = objRecordset.Fields("ApprovalStatus").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ApprovalPhase").Value) Then
                        If ApprovalPhase.Items.Count < 1 Then
                            ApprovalPhase.Items.Add(New ListItem("", ""))
                            ApprovalPhase.Items.Add(New ListItem("", ""))
                        End If
                        ApprovalPhase.SelectedIndex = 0
                        ApprovalPhase.SelectedItem.Text = objRecordset.Fields("ApprovalPhase").Value
                        ApprovalPhase.SelectedItem.Value = objRecordset.Fields("ApprovalPhase").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ChangeManager").Value) Then
                        If ChangeManager.Items.Count < 1 Then
                            ChangeManager.Items.Add(New ListItem("", ""))
                            ChangeManager.Items.Add(New ListItem("", ""))
                        End If
                        ChangeManager.SelectedIndex = 0
                        ChangeManager.SelectedItem.Text = objRecordset.Fields("ChangeManager").Value
                        ChangeManager.SelectedItem.Value = objRecordset.Fields("ChangeManager").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Implementor").Value) Then
                        If Implementor.Items.Count < 1 Then
                            Implementor.Items.Add(New ListItem("", ""))
                            Implementor.Items.Add(New ListItem("", ""))
                        End If
                        Implementor.SelectedIndex = 0
                        Implementor.SelectedItem.Text = objRecordset.Fields("Implementor").Value
                        Implementor.SelectedItem.Value = objRecordset.Fields("Implementor").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ImplementorGroup").Value) Then
                        If ImplementorGroup.Items.Count < 1 Then
                            ImplementorGroup.Items.Add(New ListItem("", ""))
                            ImplementorGroup.Items.Add(New ListItem("", ""))
                        End If
                        ImplementorGroup.SelectedIndex = 0
                        ImplementorGroup.SelectedItem.Text = objRecordset.Fields("ImplementorGroup").Value
                        ImplementorGroup.SelectedItem.Value = objRecordset.Fields("ImplementorGroup").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Submitter").Value) Then
                        Submitter.Text = objRecordset.Fields("Submitter").Value
                    End If
                    ' Dates and durations are assigned through the default string conversion, so
                    ' their display format follows the culture set from the session LCID near the
                    ' top of this method.
                    If Not IsDBNull(objRecordset.Fields("PlannedStartDate").Value) Then
                        PlannedStartDate.Text = objRecordset.Fields("PlannedStartDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("PlannedEndDate").Value) Then
                        PlannedEndDate.Text = objRecordset.Fields("PlannedEndDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("PlannedDuration").Value) Then
                        PlannedDuration.Text = objRecordset.Fields("PlannedDuration").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ActualStartDate").Value) Then
                        ActualStartDate.Text = objRecordset.Fields("ActualStartDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ActualEndDate").Value) Then
                        ActualEndDate.Text = objRecordset.Fields("ActualEndDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("ActualDuration").Value) Then
                        ActualDuration.Text = objRecordset.Fields("ActualDuration").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("CreateDate").Value) Then
                        CreateDate.Text = objRecordset.Fields("CreateDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("CompletionDate").Value) Then
                        CompletionDate.Text = objRecordset.Fields("CompletionDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("LastModifiedDate").Value) Then
                        LastModifiedDate.Text = objRecordset.Fields("LastModifiedDate").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("LastModifiedBy").Value) Then
                        LastModifiedBy.Text = objRecordset.Fields("LastModifiedBy").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Summary").Value) Then
                        Summary.Text = objRecordset.Fields("Summary").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("CompletionType").Value) Then
                        CompletionType.Text = objRecordset.Fields("CompletionType").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("Priority").Value) Then 'Q005
                        If Priority.Items.Count < 1 Then
                            Priority.Items.Add(New ListItem("", ""))
                            Priority.Items.Add(New ListItem("", ""))
                        End If
                        Priority.SelectedIndex = 0
                        Priority.SelectedItem.Text = objRecordset.Fields("Priority").Value
                        Priority.SelectedItem.Value = objRecordset.Fields("Priority").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("AssignedToGroup").Value) Then
                        If AssignedToGroup.Items.Count < 1 Then
                            AssignedToGroup.Items.Add(New ListItem("", ""))
                            AssignedToGroup.Items.Add(New ListItem("", ""))
                        End If
                        AssignedToGroup.SelectedIndex = 0
                        AssignedToGroup.SelectedItem.Text = objRecordset.Fields("AssignedToGroup").Value
                        AssignedToGroup.SelectedItem.Value = objRecordset.Fields("AssignedToGroup").Value
                    End If
                    If Not IsDBNull(objRecordset.Fields("AssignedTo").Value) Then
                        If AssignedTo.Items.Count < 1 Then
                            AssignedTo.Items.Add(New ListItem("", ""))
                            AssignedTo.Items.Add(New ListItem("", ""))
                        End If
                        AssignedTo.SelectedIndex = 0
                        AssignedTo.SelectedItem.Text = objRecordset.Fields("AssignedTo").Value
                        AssignedTo.SelectedItem.Value = objRecordset.Fields("AssignedTo").Value
                    End If

                    ' The company list is rebuilt so that the stored company comes first, with the
                    ' name as both text and value, followed by a blank and then every company
                    ' name. From here on, company values are names rather than the IDs used on the
                    ' first load.
                    CompanyDropDownList.Items.Clear()
                    If Not IsDBNull(objRecordset.Fields("Company").Value) Then
                        CompanyDropDownList.Items.Add(New ListItem(objRecordset.Fields("Company").Value, objRecordset.Fields("Company").Value))
                    End If
                    CompanyDropDownList.Items.Add(New ListItem("", ""))
                    objAttributeClass = CreateObject("EasyAccess.biz")
                    objRecordset2 = objAttributeClass.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not objRecordset2.EOF Then
                        Do While Not objRecordset2.EOF
                            CompanyDropDownList.Items.Add(New ListItem(objRecordset2.Fields("CompanyName").Value, objRecordset2.Fields("CompanyName").Value))
                            objRecordset2.MoveNext()
                        Loop
                    End If
                    objRecordset2.Close()
                    objAttributeClass = Nothing
                    BusinessUnit.Items.Clear()
                    If Not IsDBNull(objRecordset.Fields("BusinessUnit").Value) Then
                        BusinessUnit.Items.Add(New ListItem(objRecordset.Fields("BusinessUnit").Value, objRecordset.Fields("BusinessUnit").Value))
                    End If 'BusinessUnit
                    ' The filter starts from the company now shown at index 0. A blank company
                    ' selects units with no company, matching the first-load rule. strTempFilter
                    ' then grows at each level below, so every lower list is narrowed by all the
                    ' levels above it.
                    If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                        If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                            strTempFilter = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strTempFilter = "(CompanyID = 0 or CompanyID Is Null) "
                        End If
                    End If

                    objAttributeClass = CreateObject("EasyAccess.biz")
                    ' The list now holds the stored business unit (if any), then the units
                    ' matching the company filter, then a trailing blank.
                    objRecordset2 = objAttributeClass.EAGet("BusinessUnit", "BusinessUnitName", strTempFilter, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not objRecordset2.EOF Then
                        Do While Not objRecordset2.EOF
                            If Not IsDBNull(objRecordset2.Fields("BusinessUnitName").Value) Then
                                BusinessUnit.Items.Add(New ListItem(objRecordset2.Fields("BusinessUnitName").Value, objRecordset2.Fields("BusinessUnitName").Value))
                            End If
                            objRecordset2.MoveNext()
                        Loop
                    End If
                    objRecordset2.Close()
                    objAttributeClass = Nothing
                    BusinessUnit.Items.Add(New ListItem("", ""))
                    SiteDropDown.Items.Clear() 'Site
                    If Not IsDBNull(objRecordset.Fields("Site").Value) Then
                        SiteDropDown.Items.Add(New ListItem(objRecordset.Fields("Site").Value, objRecordset.Fields("Site").Value))
                    End If
                    ' Adds the selected unit name to the filter. For example, company C1 and unit
                    ' U1 give the filter "CompanyName = 'C1' And BusinessUnitName = 'U1'" for the
                    ' site query. A blank unit leaves the filter unchanged.
                    If Not IsNothing(BusinessUnit.SelectedItem) Then
                        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then 'Q017
                            If Len(strTempFilter) = 0 Then
                                strTempFilter = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                            Else
                                strTempFilter = strTempFilter & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                            End If
                        End If
                    End If

                    objAttributeClass = CreateObject("EasyAccess.biz")
                    ' Sites are queried with the combined filter, and only non-null names are
                    ' listed, each using the name as its value.
                    objRecordset2 = objAttributeClass.EAGet("Site", "SiteName", strTempFilter, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not objRecordset2.EOF Then
                        Do While Not objRecordset2.EOF
                            If Not IsDBNull(objRecordset2.Fields("SiteName").Value) And Not IsDBNull(objRecordset2.Fields("SiteName").Value) Then
                                SiteDropDown.Items.Add(New ListItem(objRecordset2.Fields("SiteName").Value, objRecordset2.Fields("SiteName").Value))
                            End If
                            objRecordset2.MoveNext()
                        Loop
                    End If
                    objRecordset2.Close()
                    objAttributeClass = Nothing
                    SiteDropDown.Items.Add(New ListItem("", ""))
                    Organization.Items.Clear() 'Organization
                    If Not IsDBNull(objRecordset.Fields("Organization").Value) Then
                        Organization.Items.Add(New ListItem(objRecordset.Fields("Organization").Value, objRecordset.Fields("Organization").Value))
                    End If
                    ' The organization list is rebuilt only when a site item is selected. It
                    ' starts with the stored organization and the site name is added to the
                    ' running filter first.
                    If Not IsNothing(SiteDropDown.SelectedItem) Then
                        'Q017 Start
                        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                            If Len(strTempFilter) = 0 Then
                                strTempFilter = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                            Else
                                strTempFilter = strTempFilter & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                            End If
                        End If
                        'Q017 Stop
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        objRecordset2 = objAttributeClass.EAGet("Organization", "OrganizationName", strTempFilter, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            Do While Not objRecordset2.EOF
                                If Not IsDBNull(objRecordset2.Fields("OrganizationName").Value) Then
                                    Organization.Items.Add(New ListItem(objRecordset2.Fields("OrganizationName").Value, objRecordset2.Fields("OrganizationName").Value))
                                End If
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                        Organization.Items.Add(New ListItem("", ""))
                    End If 'Organization
                    Department.Items.Clear()
                    If Not IsDBNull(objRecordset.Fields("Department").Value) Then
                        Department.Items.Add(New ListItem(objRecordset.Fields("Department").Value, objRecordset.Fields("Department").Value))
                    End If
                    ' Department follows the same rule one level lower: the organization name is
                    ' appended, and the query then uses all four accumulated conditions.
                    If Not IsNothing(Organization.SelectedItem) Then 'Q017
                        If Trim(Organization.SelectedItem.Text) <> "" Then
                            If Len(strTempFilter) = 0 Then
                                strTempFilter = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                            Else
                                strTempFilter = strTempFilter & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                            End If
                        End If 'Q017
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        objRecordset2 = objAttributeClass.EAGet("Department", "DepartmentName", strTempFilter, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            Do While Not objRecordset2.EOF
                                If Not IsDBNull(objRecordset2.Fields("DepartmentName").Value) Then
                                    Department.Items.Add(New ListItem(objRecordset2.Fields("DepartmentName").Value, objRecordset2.Fields("DepartmentName").Value))
                                End If
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                        Department.Items.Add(New ListItem("", ""))
                    End If
                    ' When the change references an asset, its ID is written over the first of two
                    ' placeholders so a blank remains below it. Otherwise the list holds just one
                    ' space.
                    AssetDropDownList.Items.Clear() 'Asset
                    If Not IsDBNull(objRecordset.Fields("ChangeAssetID").Value) Then
                        AssetDropDownList.Items.Add(" ")
                        AssetDropDownList.Items.Add(" ")
                        AssetDropDownList.Items.Item(0).Text = objRecordset.Fields("ChangeAssetID").Value
                    Else
                        AssetDropDownList.Items.Add(" ")
                    End If
                    ' When an assigned group is shown, the Assigned To list is replaced by that
                    ' group's members. The agent currently at index 0 is kept at the top.
                    If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                        If Not IsDBNull(objRecordset.Fields("AssignedTo").Value) Then
                            AssignedTo.Items.Item(0).Text = objRecordset.Fields("AssignedTo").Value
                        End If
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        ' Members are found through a join expressed in the filter across
                        ' GroupMembers, Groups and Agents. Only agents whose status is Available
                        ' are included, and the group name is quote-doubled. Results are ordered
                        ' by agent ID.
                        objRecordset2 = objAttributeClass.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        ' The agent is captured before Clear so it can be re-added first. This is
                        ' the stored assignee, or the placeholder space when the change has none.
                        Agent = AssignedTo.Items(0).Text
                        AssignedTo.Items.Clear()
                        AssignedTo.Items.Add(Agent)
                        Do While Not objRecordset2.EOF
                            ' The current agent is skipped in the member loop, so it appears only
                            ' once at index 0 even when they belong to the group.
                            If objRecordset2.Fields("AgentID").Value <> Agent Then
                                AssignedTo.Items.Add(objRecordset2.Fields("AgentID").Value)
                            End If
                            objRecordset2.MoveNext()
                        Loop
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                        AssignedTo.Items.Add(" ")
                        AssignedTo.Items(0).Text = Agent
                    End If

                    'Load the Product Dropdown list. Watch this one as there are two places its values can come from
                    'different tables. If a version is picked from the Version dropdown choose the Platform dropdown.
                    'if a platform is picked then choose the Database dropdown
                    'Setup your strings to pass in.
                    If Not IsDBNull(objRecordset.Fields("Tier1").Value) Then
                        'Set your first tier value based on the Change Record
                        Product.Items.Clear()
                        ' A stored Tier1 product replaces the company-filtered list built earlier.
                        ' The stored value goes to index 0, then a space, then every product from
                        ' the product list call.
                        Product.Items.Add(objRecordset.Fields("Tier1").Value)
                        Product.Items.Add(" ")
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        objRecordset2 = objAttributeClass.getProductlist("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            objRecordset2.MoveFirst()
                        End If
                        Do While Not objRecordset2.EOF
                            Product.Items.Add(objRecordset2.Fields("Product").Value)
                            objRecordset2.MoveNext()
                        Loop
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                        Product.Items(0).Text = objRecordset.Fields("Tier1").Value
                    Else
                        ' Without a Tier1 value, the company-filtered list is kept and a single
                        ' space is appended to it.
                        Product.Items.Add(" ")
                    End If

                    ' Each tier is loaded only when its stored value exists and every higher
                    ' tier's selected text is not a single space. And evaluates both sides, so
                    ' Product.SelectedItem must exist even when Tier2 is null.
                    If Not IsDBNull(objRecordset.Fields("Tier2").Value) And Product.SelectedItem.Text <> " " Then
                        'Set SQLString value based on Change record

                        strVersion = Replace(Product.SelectedItem.Text, "'", "''")
                        Version.Items.Clear()
                        Version.Items.Add(objRecordset.Fields("Tier2").Value)
                        Version.Items.Add(" ")
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        ' Versions are fetched for the selected product, passed quote-doubled. The
                        ' stored Tier2 value comes first, followed by a space and then the
                        ' returned versions.
                        objRecordset2 = objAttributeClass.getVersionList("Change", strVersion, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            objRecordset2.MoveFirst()
                            Do While Not objRecordset2.EOF
                                Version.Items.Add(objRecordset2.Fields("Version").Value)
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                    Else
                        Version.Items.Add(" ")
                    End If
                    If Not IsDBNull(objRecordset.Fields("Tier3").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " Then
                        Platform.Items.Clear()
                        Platform.Items.Add(objRecordset.Fields("Tier3").Value)
                        Platform.Items.Add(" ")
                        ' For the platform lookup, slot 0 holds the product and slot 1 the
                        ' version, each quote-doubled and filled only when not a single space.
                        ' Slots 2 and 3 are set to a single space, and slot 4 is left empty.
                        ValuesToPass = New Object(4) {}
                        If Product.SelectedItem.Text <> " " Then ValuesToPass(0) = Replace(Product.SelectedItem.Text, "'", "''")
                        If Version.SelectedItem.Text <> " " Then ValuesToPass(1) = Replace(Version.SelectedItem.Text, "'", "''")
                        ValuesToPass(2) = " "
                        ValuesToPass(3) = " "
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        objRecordset2 = objAttributeClass.getPlatformList("Change", ValuesToPass, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            objRecordset2.MoveFirst()
                            Do While Not objRecordset2.EOF
                                Platform.Items.Add(objRecordset2.Fields("Platform").Value)
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                    Else
                        Platform.Items.Add(" ")
                    End If
                    ' The database tier needs all three selections above it. This time slots 0 to
                    ' 2 carry product, version and platform quote-doubled, and slot 3 is an empty
                    ' string rather than a space.
                    If Not IsDBNull(objRecordset.Fields("Tier4").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " And Platform.SelectedItem.Text <> " " Then
                        Database.Items.Clear()
                        Database.Items.Add(objRecordset.Fields("Tier4").Value)
                        Database.Items.Add(" ")
                        ValuesToPass = New Object(4) {}
                        ValuesToPass(0) = Replace(Product.SelectedItem.Text, "'", "''")
                        ValuesToPass(1) = Replace(Version.SelectedItem.Text, "'", "''")
                        ValuesToPass(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                        ValuesToPass(3) = ""
                        objAttributeClass = CreateObject("EasyAccess.biz")
                        objRecordset2 = objAttributeClass.getDatabaseList("Change", ValuesToPass, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not objRecordset2.EOF Then
                            objRecordset2.MoveFirst()
                            Do While Not objRecordset2.EOF
                                Database.Items.Add(objRecordset2.Fields("DB").Value)
                                objRecordset2.MoveNext()
                            Loop
                        End If
                        objRecordset2.Close()
                        objAttributeClass = Nothing
                        ' With group assignments enabled, the groups mapped to this product,
                        ' version and platform are added to the Assigned To Group list. They are
                        ' appended after the items already there, between two spaces, not used to
                        ' replace them.
                        If Session("GroupAssignments") = "Enabled" Then
                            ' These values are the raw selected texts, without the quote doubling
                            ' used for the database lookup just above.
                            ValuesToPass(0) = Product.SelectedItem.Text
                            ValuesToPass(1) = Version.SelectedItem.Text
                            ValuesToPass(2) = Platform.SelectedItem.Text
                            ValuesToPass(3) = ""
                            objAttributeClass = CreateObject("EasyAccess.biz")
                            objRecordset2 = objAttributeClass.getAssignToGroup("Change", ValuesToPass, Session("LoginType"), Session("LoginID"), Session.SessionID)
                            AssignedToGroup.Items.Add(" ")
                            Do While Not objRecordset2.EOF
                                AssignedToGroup.Items.Add(objRecordset2.Fields("GroupName").Value)
                                objRecordset2.MoveNext()
                            Loop
                            objRecordset2.Close()
                            objAttributeClass = Nothing
                            AssignedToGroup.Items.Add(" ")
                        End If
                    Else
                        Database.Items.Add(" ")
                    End If

                    ' The change row is closed only here, after all the dependent lookups that
                    ' read its fields through objRecordset2.
                    objRecordset.Close()
                    objAttributeClass = Nothing
                End If

                'Retrieve and display all the other ancillary informaiton
                'Get and display any Worklogs if there are any
                objWorklogDS = New DataSet
                ' The linked-record counters use the BizClass.NET object, whose EAGet result is
                ' read as a DataSet. Only the row count of its first table is used.
                objAttributeClass = CreateObject("BizClass.NET")
                ' Each counter follows the same pattern. With at least one row, the button or
                ' label turns bold dark blue and reads the count plus a translated noun. With no
                ' rows, it keeps its markup text and style.
                objWorklogDS = objAttributeClass.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & ChangeID.Text, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    Worklogs.ForeColor = System.Drawing.Color.DarkBlue
                    Worklogs.Font.Bold = True
                    ' Singular and plural nouns are separate translation keys. For example, 1 row
                    ' shows "1" plus the " Worklog" entry and 3 rows show "3" plus the " Worklogs"
                    ' entry.
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        Worklogs.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        Worklogs.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing


                'Get and display the impacted areas if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                ' Impacted areas are linked by module name and module ID rather than by a ChangeID
                ' column.
                objWorklogDS = objAttributeClass.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    ImpactedAreas.ForeColor = System.Drawing.Color.DarkBlue
                    ImpactedAreas.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        ImpactedAreas.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Impacted Area")
                    Else
                        ImpactedAreas.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Impacted Areas")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing


                'Get and display the Tasks if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                objWorklogDS = objAttributeClass.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    TasksButton.ForeColor = System.Drawing.Color.DarkBlue
                    TasksButton.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        TasksButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Task")
                    Else
                        TasksButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Tasks")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                'Get and display the Approvals if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                ' Approvals use the same module-name and module-ID link, ordered newest ID first.
                ' Only the count is used here.
                objWorklogDS = objAttributeClass.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    ApprovalsButton.ForeColor = System.Drawing.Color.DarkBlue
                    ApprovalsButton.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        ApprovalsButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approval")
                    Else
                        ApprovalsButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approvals")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                objAttributeClass = CreateObject("BizClass.NET")
                ' Finance records are counted through the same module link and shown on the
                ' Finances control.
                objWorklogDS = objAttributeClass.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    Finances.ForeColor = System.Drawing.Color.DarkBlue
                    Finances.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        Finances.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finance")
                    Else
                        Finances.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finances")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                'Get and display the Associations if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                ' Associations are counted in both directions: rows where this change is the
                ' source module and rows where it is the associated module.
                objWorklogDS = objAttributeClass.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & ChangeID.Text & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & ChangeID.Text & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = System.Drawing.Color.DarkBlue
                    Associations.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        Associations.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Association")
                    Else
                        Associations.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Associations")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                'Get and display the Attachments if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                objWorklogDS = objAttributeClass.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objWorklogDS.Tables(0).Rows.Count > 0 Then

                    AttachmentsButton.ForeColor = System.Drawing.Color.DarkBlue
                    AttachmentsButton.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        AttachmentsButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachment")
                    Else
                        AttachmentsButton.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachments")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                'Get and display the Audits if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                ' Audit rows identify the change through a column named ID, not EAModuleID.
                objWorklogDS = objAttributeClass.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & ChangeID.Text, 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    Audit.ForeColor = System.Drawing.Color.DarkBlue
                    Audit.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        Audit.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audit")
                    Else
                        Audit.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audits")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

                'Get the attributes
                'Get and display the attributes if there are any
                objAttributeClass = CreateObject("BizClass.NET")
                ' Attribute rows are presented to the user as "Request Field" or "Request Fields".
                objWorklogDS = objAttributeClass.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & ChangeID.Text, 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objWorklogDS.Tables(0).Rows.Count > 0 Then
                    Attributes.ForeColor = System.Drawing.Color.DarkBlue
                    Attributes.Font.Bold = True
                    If objWorklogDS.Tables(0).Rows.Count = 1 Then
                        Attributes.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Request Field")
                    Else
                        Attributes.Text = CStr(objWorklogDS.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Request Fields")
                    End If
                End If
                objWorklogDS.Dispose()
                objAttributeClass = Nothing

            End If

            'Set the login values
            SetLoginView()

            'Restore all the Dirty Data if the Submit button was clicked
            If Page.IsPostBack = False Then
                ' Runs after the record load, so on the initial request any saved dirty data
                ' overwrites the values just read from the database.
                RestoreDirtyData()
            End If
            'Q113
            If Session("ForceCategorization") = "Enabled" Then
                ' When categorization is enforced, the four tier labels are bolded. No validation
                ' happens here.
                ProductLabel.Font.Bold = True
                VersionLabel.Font.Bold = True
                Platformlabel.Font.Bold = True
                DatabaseLabel.Font.Bold = True

            End If


            'Check for the AddContactToIncident
            If Session("AddContactToChange") = True Then
                ' Runs on any request while the flag is set, including postbacks. The chosen
                ' contact's details are written over index 0 of the contact, state, company and
                ' department dropdowns and into the text boxes.
                ContactID.SelectedIndex = 0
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
                ' Only the text of the company item is replaced. Its value stays whatever index 0
                ' held before, either an ID or a name depending on how the list was built.
                CompanyDropDownList.SelectedIndex = 0
                CompanyDropDownList.SelectedItem.Text = Session("SelectedContactCompany")
                Zip.Text = Session("SelectedContactZip")
                ' Department is the only dropdown guarded against being empty before index 0 is
                ' selected, since selecting index 0 in an empty list would fail.
                If Department.Items.Count < 1 Then
                    Department.Items.Add("")
                End If
                Department.SelectedIndex = 0
                Department.SelectedItem.Text = Session("SelectedContactDepartment")
                ' Removing the flag makes the contact copy a one-time action, so later postbacks
                ' keep the user's own edits.
                Session.Remove("AddContactToChange")

            End If
            'Always be invoked at the end of the change.aspx.vb or IncidentCreate.aspx.vb so that Session("StartNewChange") is removed
            'Then the Change.aspx will check if Session("StartNewChange") = ":True" it will clear the data previously entered
            'into the Change.aspx form data and reset to a blank Change.aspx webform
            If Session("StartNewChange") = "True" Then
                ' The flag is set to "False" rather than left absent. ClearDirtyData runs before
                ' ClearChange, and this block comes last, so a new-change request wipes everything
                ' loaded or restored above.
                Session.Remove("StartNewChange")
                Session.Add("StartNewChange", "False")
                ClearDirtyData()
                ClearChange()
            End If
        End If
' Normal execution also falls through to this label, so reaching it does not mean an error
' occurred. Either way the method simply exits, with no logging or message.
ErrorHandler:  ' Error-handling routine.
        Exit Sub   ' Exit to avoid handler.
    End Sub

End Class
