' Builds the project search page: on each request it checks the login, sends users who may not
' read projects elsewhere, fills the filter lists from late-bound business objects, and restores
' or saves the search filters through a cookie called "EASrchInfo". The order matters. The lists
' are filled before the cookie values are applied, because a saved selection is found by its value
' in a list that is already loaded. After that the code sets the session flags and calls
' PopulateTable. When a project is held in Session("RecordLockProjectID"), the links to its
' related records are enabled and labelled with their record counts.
Imports System.Data.SqlClient
Imports System.ValueType
Imports System.Web
Imports System.Web.UI.WebControls.WebControl
Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike. Most one-time work is guarded by
    ''' IsPostBack, or by the list being empty, so that user selections survive postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The error handler is installed only when tracing is exactly "False". An error then jumps
        ' to L0 and silently skips the rest of the method. With tracing on, or the value missing,
        ' errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Contact logins are always sent to their console page. Response.Redirect ends the
        ' response, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        'Clear Error Message
        ErrorMessage.Text = ""
        ' The combined Request indexer searches the query string, form, cookies and server
        ' variables in turn, so this picks up the session id cookie value.
        CurrentSession = Request("ASP.NET_SessionID")

        'Set LCID to value saved in session if not empty or zero
        If Not IsNothing(Session("LCID")) Then
            ' Zero means no culture preference, so the session keeps its current LCID. A missing
            ' value is caught by the outer IsNothing test before this comparison.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            Else
                'Do nothing
            End If
        End If
        'Check if user is logged in
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn entry is treated as an expired session, and the login page is
            ' told so through the SessionTimeout flag.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        Else
            'Continue to check that user is logged in
        End If

        ' Runs even when LoggedIn exists, so a session flagged as logged in can still be sent back
        ' to the login page.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        Else
            'Continue checking if user is logged in
        End If

        'Check that user has privilege to access this page
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") Then
            ' Each single quote in the login id is doubled first, for example a'b becomes a''b,
            ' the escaping SQL string literals use. Users without Read permission on Project go to
            ' their console page.
            Response.Redirect(Session("ConsolePage"))
        Else
            'Continue going to page
        End If

        'Load the tool tips into the page
        If Not Page.IsPostBack Then
            ' Tool tips and translation are applied only on first load. On postback the controls
            ' keep what was set then.
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            'Translate
            Translate()
        End If

        ' Holds a late-bound COM object made with CreateObject. Its method calls are resolved at
        ' run time, so a wrong method name or argument count fails only when that line runs.
        Dim BizObject As Object
        ' This initial recordset is replaced by each business call's return value before it is
        ' read.
        Dim rstResults As New ADODB.Recordset

        '*****************************************************************************************************
        'Put user code to initialize the page here
        '*****************************************************************************************************

        Status.ToolTip = "Please select the Status"

        ' Each list is filled only while it is empty. A list already holding items, such as one
        ' restored on postback, keeps them along with its selection.
        If Status.Items.Count < 1 Then
            'Load the status combobox with the list of statuses

            BizObject = CreateObject("EasyAccess.biz")
            ' Returns an ADO recordset of the statuses available to the Project module for this
            ' login.
            rstResults = BizObject.getStatusList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The blank first entry stands for no status filter. Its text is a single space, but
            ' the cookie code trims it to zero length, so it counts as unset just like the empty
            ' entries of the other lists.
            Status.Items.Add(" ")

            ' Sorting by Status ascending is done on the recordset itself, so the list appears
            ' alphabetically whatever order the business object returned.
            rstResults.Sort = "Status Asc"

            ' MoveFirst is called only on a non-empty recordset. On an empty one the loop below
            ' simply does not run.
            If Not rstResults.EOF Then
                rstResults.MoveFirst()
            End If

            Do While Not rstResults.EOF
                ' Rows with a null status are skipped, so no empty duplicate of the blank entry
                ' appears.
                If Not IsDBNull(rstResults.Fields("Status").Value) Then
                    ' The status name serves as both the displayed text and the value, which is
                    ' what the cookie stores and later matches.
                    Status.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("Status").Value, rstResults.Fields("Status").Value))
                End If
                rstResults.MoveNext()
            Loop

            ' The recordset is closed and the COM object released before the variables are reused
            ' for the next list.
            rstResults.Close()
            BizObject = Nothing
        End If

        'Load the Priority combo box with the list of priorities

        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            BizObject = CreateObject("EasyAccess.biz")
            rstResults = BizObject.getPriorityList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)

            rstResults.Sort = "PriorityID Asc"

            If Not rstResults.EOF Then
                rstResults.MoveFirst()
                Do While Not rstResults.EOF
                    ' Both the text and the value are the PriorityID, so a restored Priority_Value
                    ' matches the item directly.
                    Priority.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("PriorityID").Value, rstResults.Fields("PriorityID").Value))
                    rstResults.MoveNext()
                Loop
            End If
            rstResults.Close()
            BizObject = Nothing
        End If

        'Load the Project Owner list box
        If Owner.Items.Count < 1 Then
            Owner.Items.Add("")
            BizObject = CreateObject("EasyAccess.biz")

            ' The "1=1" condition matches every agent. Rows come back with the highest AgentID
            ' first.
            rstResults = BizObject.EAGet("Agents", "AgentID", "1=1", 99999, "AgentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rstResults.EOF Then
                Do While Not rstResults.EOF
                    Owner.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("AgentID").Value, rstResults.Fields("AgentID").Value))
                    rstResults.MoveNext()
                Loop
                ' A count of 2 means the blank entry plus exactly one agent. That single agent is
                ' preselected, so the user does not have to pick the only possible owner.
                If Owner.Items.Count = 2 Then
                    Owner.SelectedIndex = 1
                End If
            End If

            rstResults.Close()
            BizObject = Nothing
        End If

        'Load the Manager list box
        If Manager.Items.Count < 1 Then
            Manager.Items.Add("")
            BizObject = CreateObject("EasyAccess.biz")

            ' Loads the same agent query as the Owner list. The two lists are filled
            ' independently, with separate selections.
            rstResults = BizObject.EAGet("Agents", "AgentID", "1=1", 99999, "AgentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rstResults.EOF Then
                Do While Not rstResults.EOF
                    Manager.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("AgentID").Value, rstResults.Fields("AgentID").Value))
                    rstResults.MoveNext()
                Loop
                ' As with Owner, when only one agent exists it is selected by default.
                If Manager.Items.Count = 2 Then
                    Manager.SelectedIndex = 1
                End If
            End If

            rstResults.Close()
            BizObject = Nothing
        End If

        'Load the priority combo box with the list of items
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            BizObject = CreateObject("EasyAccess.biz")
            rstResults = BizObject.getPriorityList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)

            rstResults.Sort = "PriorityID Asc"

            If Not rstResults.EOF Then
                rstResults.MoveFirst()
                Do While Not rstResults.EOF
                    Priority.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("PriorityID").Value & " - " & rstResults.Fields("PriorityValue").Value, rstResults.Fields("PriorityID").Value))
                    rstResults.MoveNext()
                Loop
            End If
            rstResults.Close()
            BizObject = Nothing

        End If

        'Load up the Committees
        If Commitee.Items.Count < 1 Then
            Commitee.Items.Add("")
            BizObject = CreateObject("EasyAccess.biz")

            ' GroupName is shown, but GroupID is the item value. The cookie saves both, and a
            ' restore matches on the GroupID.
            rstResults = BizObject.EAGet("Groups", "GroupID, GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rstResults.EOF Then
                Do While Not rstResults.EOF
                    Commitee.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("GroupName").Value, rstResults.Fields("GroupID").Value))
                    rstResults.MoveNext()
                Loop
            End If

            rstResults.Close()
            BizObject = Nothing
        End If

        'Load up the impact field
        If Impact.Items.Count < 1 Then
            Impact.Items.Add("")

            BizObject = CreateObject("EasyAccess.biz")
            ' Only the impacts defined for the Project module are loaded, ordered by ImpactID
            ' rather than by name.
            rstResults = BizObject.EAGet("Impact", "Impact, ImpactID", "EAModule = 'Project'", 9999, "ImpactID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rstResults.EOF Then
                rstResults.MoveFirst()
                Do While Not rstResults.EOF
                    Impact.Items.Add(New System.Web.UI.WebControls.ListItem(rstResults.Fields("Impact").Value, rstResults.Fields("ImpactID").Value))
                    rstResults.MoveNext()
                Loop
            End If

            rstResults.Close()
            BizObject = Nothing
        End If

        '*****************************************************************************************************
        'Read DB and form EA filter  'clears all the selections when you exit the properties page
        '*****************************************************************************************************
        Dim WorkCookie As HttpCookie

        ' On postback the checkbox decides the cookie's fate. Checked means save the current
        ' filters. Unchecked means expire any saved cookie.
        If IsPostBack Then
            WorkCookie = Request.Cookies("EASrchInfo")

            If SaveSrchCheckBox.Checked Then
                ' A new cookie gets only the non-blank fields, added with Add. This branch tests
                ' each list's selected text, while the update branch below tests the selected
                ' value.
                If WorkCookie Is Nothing Then
                    WorkCookie = New HttpCookie("EASrchInfo")

                    If Trim(DBID.Text).Length <> 0 Then
                        WorkCookie.Values.Add("DBID", DBID.Text)
                    End If
                    If Trim(ProjectID.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ProjectID", ProjectID.Text)
                    End If
                    If Trim(ProjectName.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ProjectName", ProjectName.Text)
                    End If
                    If Trim(Status.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Status_Text", Status.SelectedItem.Text)
                        WorkCookie.Values.Add("Status_Value", Status.SelectedItem.Value)
                    End If
                    If Trim(Location.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Location", Location.Text)
                    End If
                    If Trim(Impact.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Impact_Text", Impact.SelectedItem.Text)
                        WorkCookie.Values.Add("Impact_Value", Impact.SelectedItem.Value)
                    End If
                    If Trim(Priority.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Priority_Text", Priority.SelectedItem.Text)
                        WorkCookie.Values.Add("Priority_Value", Priority.SelectedItem.Value)
                    End If
                    If Trim(Owner.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Owner_Text", Owner.SelectedItem.Text)
                        WorkCookie.Values.Add("Owner_Value", Owner.SelectedItem.Value)
                    End If
                    If Trim(Manager.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Manager_Text", Manager.SelectedItem.Text)
                        WorkCookie.Values.Add("Manager_Value", Manager.SelectedItem.Value)
                    End If
                    If Trim(Commitee.SelectedItem.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Commitee_Text", Commitee.SelectedItem.Text)
                        WorkCookie.Values.Add("Commitee_Value", Commitee.SelectedItem.Value)
                    End If
                    If Trim(ProposedStart.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ProposedStart", ProposedStart.Text)
                    End If
                    If Trim(ActualStart.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ActualStart", ActualStart.Text)
                    End If
                    If Trim(ProposedEnd.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ProposedEnd", ProposedEnd.Text)
                    End If
                    If Trim(ActualEnd.Text).Length <> 0 Then
                        WorkCookie.Values.Add("ActualEnd", ActualEnd.Text)
                    End If
                    If Trim(Deadline.Text).Length <> 0 Then
                        WorkCookie.Values.Add("Deadline", Deadline.Text)
                    End If
                    If Trim(AuditDate.Text).Length <> 0 Then
                        WorkCookie.Values.Add("AuditDate", AuditDate.Text)
                    End If
                    If Trim(AdvancedSearchCriteria.Text).Length <> 0 Then
                        WorkCookie.Values.Add("AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
                    End If

                    If SaveSrchCheckBox.Checked Then
                        WorkCookie.Values.Add("SaveSrchCheckBox", "checked")
                    End If
                Else
                    ' An existing cookie is updated field by field. Set overwrites a value, and
                    ' Remove drops any field the user has cleared, so stale filters do not come
                    ' back on the next visit.
                    If Trim(DBID.Text).Length = 0 Then
                        WorkCookie.Values.Remove("DBID")
                    Else
                        WorkCookie.Values.Set("DBID", DBID.Text)
                    End If

                    If Trim(ProjectID.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ProjectID")
                    Else
                        WorkCookie.Values.Set("ProjectID", ProjectID.Text)
                    End If

                    If Trim(ProjectName.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ProjectName")
                    Else
                        WorkCookie.Values.Set("ProjectName", ProjectName.Text)
                    End If

                    ' Status is tested by value. The blank entry's value is a single space, and
                    ' Trim turns that into zero length, so choosing it removes both Status keys.
                    If Trim(Status.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Status_Text")
                        WorkCookie.Values.Remove("Status_Value")
                    Else
                        WorkCookie.Values.Set("Status_Text", Status.SelectedItem.Text)
                        WorkCookie.Values.Set("Status_Value", Status.SelectedItem.Value)
                    End If

                    If Trim(Location.Text).Length = 0 Then
                        WorkCookie.Values.Remove("Location")
                    Else
                        WorkCookie.Values.Set("Location", Location.Text)
                    End If

                    If Trim(Impact.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Impact_Text")
                        WorkCookie.Values.Remove("Impact_Value")
                    Else
                        WorkCookie.Values.Set("Impact_Text", Impact.SelectedItem.Text)
                        WorkCookie.Values.Set("Impact_Value", Impact.SelectedItem.Value)
                    End If

                    If Trim(Priority.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Priority_Text")
                        WorkCookie.Values.Remove("Priority_Value")
                    Else
                        WorkCookie.Values.Set("Priority_Text", Priority.SelectedItem.Text)
                        WorkCookie.Values.Set("Priority_Value", Priority.SelectedItem.Value)
                    End If

                    If Trim(Owner.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Owner_Text")
                        WorkCookie.Values.Remove("Owner_Value")
                    Else
                        WorkCookie.Values.Set("Owner_Text", Owner.SelectedItem.Text)
                        WorkCookie.Values.Set("Owner_Value", Owner.SelectedItem.Value)
                    End If

                    If Trim(Manager.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Manager_Text")
                        WorkCookie.Values.Remove("Manager_Value")
                    Else
                        WorkCookie.Values.Set("Manager_Text", Manager.SelectedItem.Text)
                        WorkCookie.Values.Set("Manager_Value", Manager.SelectedItem.Value)
                    End If

                    If Trim(Commitee.SelectedItem.Value).Length = 0 Then
                        WorkCookie.Values.Remove("Commitee_Text")
                        WorkCookie.Values.Remove("Commitee_Value")
                    Else
                        WorkCookie.Values.Set("Commitee_Text", Commitee.SelectedItem.Text)
                        WorkCookie.Values.Set("Commitee_Value", Commitee.SelectedItem.Value)
                    End If

                    If Trim(ProposedStart.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ProposedStart")
                    Else
                        WorkCookie.Values.Set("ProposedStart", ProposedStart.Text)
                    End If

                    If Trim(ActualStart.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ActualStart")
                    Else
                        WorkCookie.Values.Set("ActualStart", ActualStart.Text)
                    End If

                    If Trim(ProposedEnd.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ProposedEnd")
                    Else
                        WorkCookie.Values.Set("ProposedEnd", ProposedEnd.Text)
                    End If

                    If Trim(ActualEnd.Text).Length = 0 Then
                        WorkCookie.Values.Remove("ActualEnd")
                    Else
                        WorkCookie.Values.Set("ActualEnd", ActualEnd.Text)
                    End If

                    If Trim(Deadline.Text).Length = 0 Then
                        WorkCookie.Values.Remove("Deadline")
                    Else
                        WorkCookie.Values.Set("Deadline", Deadline.Text)
                    End If

                    If Trim(AuditDate.Text).Length = 0 Then
                        WorkCookie.Values.Remove("AuditDate")
                    Else
                        WorkCookie.Values.Set("AuditDate", AuditDate.Text)
                    End If

                    If Trim(AdvancedSearchCriteria.Text).Length = 0 Then
                        WorkCookie.Values.Remove("AdvancedSearchCriteria")
                    Else
                        WorkCookie.Values.Set("AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
                    End If

                    If Not SaveSrchCheckBox.Checked Then
                        WorkCookie.Values.Remove("SaveSrchCheckBox")
                    Else
                        WorkCookie.Values.Set("SaveSrchCheckBox", "checked")
                    End If
                End If
                ' Date.MaxValue as the expiry keeps the saved search across browser sessions. The
                ' cookie goes out in the response, so it reaches the browser only when this
                ' request completes.
                WorkCookie.Expires = Date.MaxValue
                Response.Cookies.Set(WorkCookie)
            Else
                ' Only an existing cookie is expired. Setting Expires to the current time tells
                ' the browser to drop it, which forgets the saved search.
                If Not WorkCookie Is Nothing Then
                    WorkCookie.Expires = Now()

                    Response.Cookies.Set(WorkCookie)
                End If
            End If
        Else
            ' Returning from another page with GoneOut set to "True" restores only the priority,
            ' the advanced criteria and the checkbox from session values, not the cookie fields.
            If Session("GoneOut") = "True" Then
                ' FindByValue returns Nothing when the saved value is no longer in the list.
                ' IndexOf then gives -1, which leaves no item selected instead of raising an
                ' error.
                Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
                AdvancedSearchCriteria.Text = Session("Advanced")
                ' SaveSrch is assigned straight to a Boolean property, so the session value must
                ' convert to True or False.
                SaveSrchCheckBox.Checked = Session("SaveSrch")
            Else
                ' On a first load without GoneOut, a saved cookie refills the filter controls from
                ' its stored values.
                WorkCookie = Request.Cookies("EASrchInfo")

                If Not WorkCookie Is Nothing Then

                    ' The mere presence of the cookie means a search was saved, so the checkbox is
                    ' ticked before any field is read.
                    SaveSrchCheckBox.Checked = True

                    ' Because And evaluates both sides, Trim also runs on a missing value. The
                    ' Visual Basic Trim function returns an empty string for Nothing, so a missing
                    ' key is simply skipped.
                    If Not IsNothing(WorkCookie.Values("DBID")) And Trim(WorkCookie.Values("DBID")).Length <> 0 Then
                        DBID.Text = WorkCookie.Values("DBID")
                    End If
                    If Not IsNothing(WorkCookie.Values("ProjectID")) And Trim(WorkCookie.Values("ProjectID")).Length <> 0 Then
                        ProjectID.Text = WorkCookie.Values("ProjectID")
                    End If
                    If Not IsNothing(WorkCookie.Values("ProjectName")) And Trim(WorkCookie.Values("ProjectName")).Length <> 0 Then
                        ProjectName.Text = WorkCookie.Values("ProjectName")
                    End If
                    If Not IsNothing(WorkCookie.Values("Status_Value")) And Trim(WorkCookie.Values("Status_Value")).Length <> 0 Then
                        ' NameValueCollection lookups ignore case, so "Status_value" finds the
                        ' "Status_Value" key written earlier. Selection is by value, which works
                        ' only because the Status list was filled above.
                        Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(WorkCookie.Values("Status_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Location")) And Trim(WorkCookie.Values("Location")).Length <> 0 Then
                        Location.Text = WorkCookie.Values("Location")
                    End If
                    If Not IsNothing(WorkCookie.Values("Impact_Value")) And Trim(WorkCookie.Values("Impact_Value")).Length <> 0 Then
                        Impact.SelectedIndex = Impact.Items.IndexOf(Impact.Items.FindByValue(WorkCookie.Values("Impact_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Priority_Value")) And Trim(WorkCookie.Values("Priority_Value")).Length <> 0 Then
                        Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(WorkCookie.Values("Priority_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Owner_Value")) And Trim(WorkCookie.Values("Owner_Value")).Length <> 0 Then
                        Owner.SelectedIndex = Owner.Items.IndexOf(Owner.Items.FindByValue(WorkCookie.Values("Owner_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Manager_Value")) And Trim(WorkCookie.Values("Manager_Value")).Length <> 0 Then
                        Manager.SelectedIndex = Manager.Items.IndexOf(Manager.Items.FindByValue(WorkCookie.Values("Manager_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Commitee_Value")) And Trim(WorkCookie.Values("Commitee_Value")).Length <> 0 Then
                        ' The Commitee list is restored by GroupID value. If that group has been
                        ' removed since, nothing is selected.
                        Commitee.SelectedIndex = Commitee.Items.IndexOf(Commitee.Items.FindByValue(WorkCookie.Values("Commitee_value")))
                    End If
                    If Not IsNothing(WorkCookie.Values("Members_Value")) And Trim(WorkCookie.Values("Members_Value")).Length <> 0 Then
                        Members.SelectedIndex = Members.Items.IndexOf(Members.Items.FindByValue(WorkCookie.Values("Members_value")))
                    End If

                    If Not IsNothing(WorkCookie.Values("ProposedStart")) And Trim(WorkCookie.Values("ProposedStart")).Length <> 0 Then
                        ProposedStart.Text = WorkCookie.Values("ProposedStart")
                    End If
                    If Not IsNothing(WorkCookie.Values("ActualStart")) And Trim(WorkCookie.Values("ActualStart")).Length <> 0 Then
                        ActualStart.Text = WorkCookie.Values("ActualStart")
                    End If
                    If Not IsNothing(WorkCookie.Values("ProposedEnd")) And Trim(WorkCookie.Values("ProposedEnd")).Length <> 0 Then
                        ProposedEnd.Text = WorkCookie.Values("ProposedEnd")
                    End If
                    If Not IsNothing(WorkCookie.Values("ActualEnd")) And Trim(WorkCookie.Values("ActualEnd")).Length <> 0 Then
                        ActualEnd.Text = WorkCookie.Values("ActualEnd")
                    End If
                    If Not IsNothing(WorkCookie.Values("Deadline")) And Trim(WorkCookie.Values("Deadline")).Length <> 0 Then
                        Deadline.Text = WorkCookie.Values("Deadline")
                    End If
                    If Not IsNothing(WorkCookie.Values("AuditDate")) And Trim(WorkCookie.Values("AuditDate")).Length <> 0 Then
                        AuditDate.Text = WorkCookie.Values("AuditDate")
                    End If
                    If Not IsNothing(WorkCookie.Values("AdvancedSearchCriteria")) And Trim(WorkCookie.Values("AdvancedSearchCriteria")).Length <> 0 Then
                        ' The advanced criteria text is restored exactly as it was saved, without
                        ' any checking.
                        AdvancedSearchCriteria.Text = WorkCookie.Values("AdvancedSearchCriteria")
                    End If
                    If Not IsNothing(WorkCookie.Values("SaveSrchCheckBox")) And Trim(WorkCookie.Values("SaveSrchCheckBox")) = "checked" Then
                        SaveSrchCheckBox.Checked = True
                    End If
                End If
            End If
        End If
        ' Remove followed by Add replaces any earlier InitialLoad value. It is set to "False"
        ' before PopulateTable is called, on every request.
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' Runs on every request, after the filters have been restored or saved. Anything it reads
        ' from the filter controls therefore sees the final values for this request.
        PopulateTable()

        If Not Page.IsPostBack Then

            ' The results timestamp is reset only on first load. Postbacks keep the time the
            ' search page was first opened.
            Session.Remove("ProjectSearchResultsTimestamp")
            Session.Add("ProjectSearchResultsTimestamp", Now())

        End If


        '*****************************************************************************************************
        'Check what the login view is and modify the page controls according to
        'contact/licensed user/no access
        '*****************************************************************************************************
        If Not Page.IsPostBack Then
            SetLoginView()
        End If

        ' With a project held in the session, the links to its related records are enabled. Their
        ' labels are filled in below.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            Resources.Enabled = True
            Items.Enabled = True
            Dependencies.Enabled = True
            Phases.Enabled = True
            Tracking.Enabled = True
            Associations.Enabled = True
            Attachments.Enabled = True
            Worklog.Enabled = True
        End If

        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            ' Stores the referring page on first load only. If there is no referrer, LastPage
            ' stays removed rather than keeping an old value.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        '*****************************************************************************************************
        'Find out if there is data in the related objects and enable/disable links for them
        '*****************************************************************************************************
        Dim dtsRelated As DataSet

        If Not IsNothing(Session("RecordLockProjectID")) Then

            ' The project id is concatenated straight into each filter string below, so it must be
            ' numeric before any of those queries run.
            If IsNumeric(Session("RecordLockProjectID")) Then

                dtsRelated = New DataSet
                BizObject = CreateObject("BizClass.NET")
                ' This object returns a DataSet, not an ADO recordset. Only the row count of its
                ' first table is used.
                dtsRelated = BizObject.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' With no rows, the link keeps its default text and style. With rows, it turns
                ' dark blue and bold and shows the count.
                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Worklog.ForeColor = Drawing.Color.DarkBlue
                    Worklog.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        ' The singular label is used for exactly one row, giving "1  Worklog",
                        ' while three rows give "3  Worklogs". Each related-object block below
                        ' follows the same pattern.
                        Worklog.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Worklog"
                    Else
                        Worklog.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Worklogs"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                'Find out if there are any resources for this project
                BizObject = CreateObject("BizClass.NET")
                dtsRelated = BizObject.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Resources.ForeColor = Drawing.Color.DarkBlue
                    Resources.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Resources.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Resource"
                    Else
                        Resources.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Resources"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                'Find out if there are any phases for this project
                BizObject = CreateObject("BizClass.NET")
                dtsRelated = BizObject.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Phases.ForeColor = Drawing.Color.DarkBlue
                    Phases.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Phases.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Phase"
                    Else
                        Phases.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Phases"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                'Find out if there are any items for this project
                BizObject = CreateObject("BizClass.NET")
                dtsRelated = BizObject.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Items.ForeColor = Drawing.Color.DarkBlue
                    Items.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Items.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Item"
                    Else
                        Items.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Items"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                'Find out if there are any attachments for this project
                BizObject = CreateObject("BizClass.NET")
                ' Attachments are shared across modules, so they are filtered by the module name
                ' "Project" as well as by the project id.
                dtsRelated = BizObject.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = Drawing.Color.DarkBlue
                    Attachments.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Attachment"
                    Else
                        Attachments.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Attachments"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                'Find out if there are any Associations for this project
                BizObject = CreateObject("BizClass.NET")
                ' Counts associations where this project is on either side, as the source or as
                ' the associated record. A link that names the project on both sides is still
                ' counted once, because the two conditions are joined with "or".
                dtsRelated = BizObject.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Drawing.Color.DarkBlue
                    Associations.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Associations.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Association"
                    Else
                        Associations.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Associations"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

                BizObject = CreateObject("BizClass.NET")
                ' Only dependencies recorded with this project as the owning module are counted.
                dtsRelated = BizObject.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If dtsRelated.Tables(0).Rows.Count > 0 Then
                    Dependencies.ForeColor = Drawing.Color.DarkBlue
                    Dependencies.Font.Bold = True

                    If dtsRelated.Tables(0).Rows.Count = 1 Then
                        Dependencies.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Dependency"
                    Else
                        Dependencies.Text = CStr(dtsRelated.Tables(0).Rows.Count) & "  Dependencies"
                    End If
                End If
                dtsRelated.Dispose()
                BizObject = Nothing

            End If
        End If

' The error handler jumps here. A normal run also falls through to this label, so it simply ends
' the method.
L0:
    End Sub

End Class
