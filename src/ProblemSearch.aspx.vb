Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

''' <summary>
''' Search page for problem records. Page_Load checks access and fills the filter drop-downs.
''' QuickSearch_Click turns the chosen filters into a SQL condition string stored in Session.
''' BindData runs that string and rebuilds the result grid. Session keys carry the criteria, sort
''' column, page index and saved form entries between requests and to the pages this one redirects
''' to.
''' </summary>
Public Class ProblemSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the request item named ASP.NET_SessionID, read in Page_Load. DataGrid1_Click compares
    ''' it with the application-wide ProblemSubmitterSessionID to decide whether out-of-date results
    ''' must be refreshed before a problem is opened.
    ''' </summary>
    Private CurrentSession As String


    ''' <summary>
    ''' Only calls InitializeComponent, whose body is empty, so no controls or events are wired up
    ''' here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included. The order is: access checks, filling empty
    ''' drop-downs, applying redirect flags, validating dates, defaulting the criteria, and finally
    ''' binding the grid. The access checks have to come first because each failing check redirects
    ''' and ends the request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim sPageCriteria As String 'holds the search criteria

        ' When Tracing is exactly "False", any runtime error jumps to ErrorHandler and the rest of
        ' the load is silently skipped. Any other value lets errors surface, so tracing mode
        ' exposes failures that would otherwise vanish.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact logins never see this page. They are sent to their own console page before
        ' anything is loaded, and the redirect ends the request so none of the checks below run
        ' for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Clears any MsgBox script left from an earlier postback, so a validation message is shown
        ' once and not repeated on the next request.
        ErrorMessage.Text = ""
        ' A stored locale ID of zero counts as unset. Any other stored value becomes the session's
        ' locale, which is the locale later date checks such as IsDate and CDate run under.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Captured on each request because the field does not survive between requests.
        ' DataGrid1_Click relies on it being set here first.
        CurrentSession = Request.Item("ASP.NET_SessionID")
        ' A missing LoggedIn entry means the session has expired or was never started. The login
        ' redirect carries SessionTimeout=True so the login page can tell this case apart from a
        ' plain logout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' For agent logins, StillLoggedIn checks the stored status in the database. An agent
        ' marked as logged out there is sent to the login page even though the web session is
        ' still alive.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            If StillLoggedIn() = False Then
                Response.Redirect("Login.aspx")
            End If
        End If

        ' Read permission on the Incident module is required to view this page. Single quotes in
        ' the login ID are doubled first so the ID stays inside the quoted SQL literal that the
        ' permission lookup builds.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Tooltips are set only on the first load. Control properties such as ToolTip are kept in
        ' ViewState, so postbacks keep them without repeating the work.
        If Not Page.IsPostBack Then
            LoadToolTip()
        End If

        ' Every drop-down below is filled only while it is empty. List items persist in ViewState
        ' across postbacks, so the business component is called on the first request and the
        ' user's selection survives later postbacks.
        Dim bizObject As Object
        Dim objRS2 As New ADODB.Recordset
        If Product.Items.Count < 1 Then
            'add blank entry to allow for blank selection
            Product.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' The filter accepts rows whose EAModule is Incident, empty or null. It ends with a
            ' Group by Product clause, so a product stored on several rows appears only once; 9999
            ' is the row limit passed to the component.
            objRS2 = bizObject.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is called only when a record exists, because moving on an empty ADO
            ' recordset raises an error. With tracing off, that error would end Page_Load early.
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                Product.Items.Add(objRS2.Fields("Product").Value)
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        If Priority.Items.Count < 1 Then
            'Fill the Priority drop-down list
            'add blank entry to allow for blank selection
            Priority.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' Priorities for the Problem module are re-sorted on the client through the
            ' Recordset's Sort property, so the list order does not depend on what order the
            ' component returns.
            objRS2 = bizObject.getPriorityList("Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRS2.Sort = "PriorityID Asc"
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                ' The PriorityID serves as both item text and value. QuickSearch_Click passes it
                ' through Val into an unquoted numeric comparison, so it has to be numeric text.
                Priority.Items.Add(New System.Web.UI.WebControls.ListItem(objRS2.Fields("PriorityID").Value))
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        'get group(s) for the ID that matches who is logged in
        If AssignedToGroup.Items.Count < 2 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            objRS2 = bizObject.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRS2.Sort = "GroupName Asc"
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                AssignedToGroup.Items.Add(objRS2.Fields("GroupName").Value)
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        'get the Agents that can be Problem Managers
        If ProblemManager.Items.Count < 1 Then
            ProblemManager.Items.Clear()
            ProblemManager.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' Fills the Problem Manager choices from the same agent list component. Unlike the
            ' other lists, the MoveFirst and the loop both sit inside the EOF check, so an empty
            ' result just leaves the single blank entry.
            objRS2 = bizObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRS2.Sort = "AgentID Asc"
            If objRS2.EOF = False Then
                objRS2.MoveFirst()
                Do While objRS2.EOF = False
                    ProblemManager.Items.Add(objRS2.Fields("AgentID").Value)
                    objRS2.MoveNext()
                Loop
            End If
            objRS2.Close()
            bizObject = Nothing
        End If

        'get list of urgencies
        If Urgency.Items.Count < 1 Then
            'add blank entry to allow for blank selection
            Urgency.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' Only urgencies tagged with EAModule 'Problem' are offered. Each one becomes a
            ' ListItem whose text and value are the same, and QuickSearch_Click quotes that value
            ' into the filter.
            objRS2 = bizObject.eaget("Urgency", "Urgency", "EAModule='Problem'", 9999, "Urgency Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                Urgency.Items.Add(New System.Web.UI.WebControls.ListItem(objRS2.Fields("Urgency").Value))
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        'get the SLAs
        If SLA.Items.Count < 1 Then
            'add blank entry to allow for blank selection
            SLA.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' Lists the short form of the SLAs for the Problem module by name. QuickSearch_Click
            ' matches the selected name against the SLAName column.
            objRS2 = bizObject.getSLAShortList("Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)

            objRS2.Sort = "SLAName Asc"
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                SLA.Items.Add(objRS2.Fields("SLAName").Value)
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If


        'get the Products
        If Product.Items.Count < 1 Then
            'add blank entry to allow for blank selection
            Product.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' Fills Product from the Incident product list when Product is still empty, sorted by
            ' product name on the client.
            objRS2 = bizObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            objRS2.Sort = "Product Asc"
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                Product.Items.Add(objRS2.Fields("Product").Value)
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        'get the impacts
        If Impact.Items.Count < 1 Then
            'add blank entry to allow for blank selection
            Impact.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' Offers only impacts tagged for the Problem module. The selected value is later
            ' compared as a quoted string against the Impact column.
            objRS2 = bizObject.EAGet("Impact", "Impact", "EAModule='Problem'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                Impact.Items.Add(New System.Web.UI.WebControls.ListItem(objRS2.Fields("Impact").Value))
                objRS2.MoveNext()
            Loop
            objRS2.Close()
            bizObject = Nothing
        End If

        'add blank entry to allow for blank selection
        'if there is an Agent in the database that has a NULL AgentID, it will not be shown!
        If AssignedTo.Items.Count < 1 Then

            bizObject = CreateObject("EasyAccess.biz")
            ' The blank entry is added after the query but before the loop, so it still ends up as
            ' item 0, matching the other lists.
            objRS2 = bizObject.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)

            AssignedTo.Items.Add(" ")

            objRS2.Sort = "AgentID Asc"
            If objRS2.EOF = False Then objRS2.MoveFirst()
            Do While objRS2.EOF = False
                ' A null AgentID cannot be converted to item text, and with tracing off the
                ' conversion error would abandon the rest of Page_Load. Skipping the row lets
                ' loading continue.
                If Not IsDBNull(objRS2.Fields("AgentID").Value) Then
                    'Compensate for a possible DB corruption (this have to be investigate again ...)
                    AssignedTo.Items.Add(objRS2.Fields("AgentID").Value)
                End If
                objRS2.MoveNext()
            Loop
            objRS2.Close()

            bizObject = Nothing
        End If

        ' SortBy and SortOrder are fixed lists built once. Index 5 selects ProblemID and index 0
        ' selects Descending, which matches the ProblemID Desc default used elsewhere in Session.
        If SortBy.Items.Count < 1 Then

            'Fill the Sort By drop-down list
            SortBy.Items.Add("AssignedTo")
            SortBy.Items.Add("AssignedToGroup")
            SortBy.Items.Add("ContactManager")
            SortBy.Items.Add("SLA")
            SortBy.Items.Add("Impact")
            SortBy.Items.Add("ProblemID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Urgency")
            SortBy.SelectedIndex = 5

            'Fill the Sort Order drop-down list
            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        ' Set by LinkButton2_Click. Agents see problems assigned to them and contacts see problems
        ' they raised, excluding Closed and Resolved. The flag is not cleared here, so every
        ' request re-applies these criteria until QuickSearch_Click sets it back to False.
        If Session("OpenProblemRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                sPageCriteria = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And " & _
                    "(Status <> 'Closed' and Status <> 'Resolved')"
            Else
                sPageCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            ' Empties the grid and drops the stored page index before the criteria change, so
            ' results from the previous criteria are not shown on a page number that may no longer
            ' exist.
            DataGrid1.DataSource = Nothing
            Session.Remove("ProblemSearchDatagridPage")
            DataGrid1.DataBind()
            Session.Remove("gbl_ProblemSearchCriteriaString")
            ' Replaces the search criteria with the open-problem condition. The sort field and
            ' order are reset under their gbl_ keys at the same time.
            Session.Add("gbl_ProblemSearchCriteriaString", sPageCriteria)
            Session.Remove("gbl_ProblemSortByField")
            Session.Add("gbl_ProblemSortByField", "ProblemID")
            Session.Remove("gbl_ProblemSortByOrder")
            Session.Add("gbl_ProblemSortByOrder", "Desc")

        End If

        ' The date boxes are checked on every request. An unreadable date puts a VBScript MsgBox
        ' into ErrorMessage and leaves before BindData, so the grid is not rebuilt on that
        ' request.
        If SDate.Text <> "" And IsDate(SDate.Text) = False Then
            ' Message texts are looked up in Application under the language name, a space, then
            ' the English sentence. With Language "French", for example, the key starts "French
            ' The Start Date".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If EDate.Text <> "" And IsDate(EDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The flag is set back to "False" right after it is read, so it acts on one request only.
        ' LinkButton1_Click sets it before moving to Search.aspx.
        If Session("OpenIncidentRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                sPageCriteria = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And " & _
                    "(Status <> 'Closed' and Status <> 'Resolved')"
            Else
                sPageCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
        End If


        ' Like the flag above, this one is cleared as soon as it is read, so the condition applies
        ' to a single request.
        If Session("Priority1Redirect") = "True" Then
            'they are trying to see Priority 1 incidents
            If Session("LoginType") = "Agent" Then
                sPageCriteria = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                sPageCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And " & _
                    "(Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If

        ' GoneOut and InitialLoad are reset to "False" on each load. GoneOut() sets GoneOut to
        ' "True" just before a problem is opened from the grid.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' Enables or disables the record tabs depending on whether a problem is currently selected
        ' for locking.
        SetLoginView()

        ' The referrer is stored only on the first load. Any old value is removed first, so a
        ' visit with no referrer leaves no stale LastPage behind.
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' With no criteria yet, "1=2" matches no row, so a first visit shows an empty grid.
        ' BindData recognises the "1=2" prefix and shows no "No Search Results" message in that
        ' case.
        If IsNothing(Session("gbl_ProblemSearchCriteriaString")) = True Then
            Session.Remove("gbl_ProblemSearchCriteriaString")
            Session.Add("gbl_ProblemSearchCriteriaString", "1=2")
            Session.Remove("gbl_ProblemSortByField")
            Session.Add("gbl_ProblemSortByField", "ProblemID")
            Session.Remove("gbl_ProblemSortByOrder")
            Session.Add("gbl_ProblemSortByOrder", "Desc")
        End If

        ' Binds on every request, postbacks included, so the grid already reflects the stored
        ' criteria when click handlers run. Handlers that change criteria, paging or sort bind
        ' again afterwards.
        BindData()
        ' Marks when the results were first loaded. DataGrid1_Click compares this with the
        ' application-wide database timestamp to detect stale results.
        If Not Page.IsPostBack Then
            Session.Remove("ProblemSearchResultsTimestamp")
            Session.Add("ProblemSearchResultsTimestamp", Now)
        End If

        ' English texts are already in the markup, so the lookups run only for other languages.
        If Session("Language") <> "English" Then
            Translate()
        End If

        Exit Sub

' Errors trapped while Tracing is "False" end the load with no message, leaving any controls that
' were already filled as they are.
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets each caption from Application using the key "&lt;Language&gt; &lt;English text&gt;". A
    ''' key with no entry yields Nothing, which leaves that control without text.
    ''' </summary>
    Private Sub Translate()

        Me.Problem.Text = Application.Item(Session.Item("Language") & " Problem")
        Me.Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        Me.Categorizationlabel.Text = Application.Item(Session.Item("Language") & " Categorization")
        Me.ClassificationLabel.Text = Application.Item(Session.Item("Language") & " Classification")
        Me.Assignmentlabel.Text = Application.Item(Session.Item("Language") & " Assignment")
        Me.StartNewProblem.Text = Application.Item(Session.Item("Language") & " New Problem Request")
        Me.QuickSearchLabel.Text = Application.Item(Session.Item("Language") & " Problem Search")
        Me.SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Me.ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
        Me.Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Me.Resolution.Text = Application.Item(Session.Item("Language") & " Resolution")
        Me.Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        ' The four category levels are shown as Tier 1 to 4. Product, Version, Platform and
        ' Database map to the Tier1 to Tier4 columns in QuickSearch_Click.
        Me.ProductLabel.Text = Application.Item(Session.Item("Language") & " Tier 1")
        Me.VersionLabel.Text = Application.Item(Session.Item("Language") & " Tier 2")
        Me.Platformlabel.Text = Application.Item(Session.Item("Language") & " Tier 3")
        Me.DatabaseLabel.Text = Application.Item(Session.Item("Language") & " Tier 4")
        Me.AssignedToLabel.Text = Application.Item(Session.Item("Language") & " Assigned To")
        Me.Assign.Text = Application.Item(Session.Item("Language") & " Problem Group")
        Me.ProblemManagerLabel.Text = Application.Item(Session.Item("Language") & " Problem Manager")
        Me.PriorityLabel.Text = Application.Item(Session.Item("Language") & " Priority")
        Me.UrgencyLabel.Text = Application.Item(Session.Item("Language") & " Urgency")
        Me.ImpactLabel.Text = Application.Item(Session.Item("Language") & " Impact")
        Me.SortByLabel.Text = Application.Item(Session.Item("Language") & " Sort By")
        Me.SortOrderLabel.Text = Application.Item(Session.Item("Language") & " Sort Order")
        Me.StartDateLabel.Text = Application.Item(Session.Item("Language") & " Start Date")
        Me.EndDateLabel.Text = Application.Item(Session.Item("Language") & " End Date")
        Me.MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session.Item("Language") & " Incident Console")
        Me.HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ' LinkButton2 reloads this page with the open-problem criteria, and LinkButton1 moves to
        ' Search.aspx. Each caption here is looked up with its own key, separate from those
        ' handlers.
        Me.LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        Me.LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        Me.ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Me.Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        Me.QuickSearch.Text = Application.Item(Session.Item("Language") & " Problem Request Search")
        Me.ClearButton.Text = Application.Item(Session.Item("Language") & " Clear")

    End Sub
    ''' <summary>
    ''' Builds the search criteria from the filters and the date range, stores them in Session,
    ''' resets paging to the first page and rebinds. Invalid dates stop the search before any
    ''' Session value changes.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        Dim dFormattedStartDate As Date
        Dim dFormattedEndDate As Date
        Dim sFormattedStartDate As String
        Dim goodDate As Boolean
        Dim sFormattedEndDate As String
        Dim sCreateDateString As String
        Dim sStartDateString As String
        Dim sEndDateString As String
        Dim sDropdownString As String

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler



        ' sDropdownString collects clauses such as " Tier1 = 'x'". Only the first clause has no "
        ' And" in front. For example, Tier1 "Server" plus priority "2" gives " Tier1 = 'Server'
        ' And Priority = 2".
        sDropdownString = ""
        goodDate = True

        If IsNothing(Product.SelectedItem) = False Then
            ' The blank entry's text is a single space, which Trim reduces to "". Choosing blank
            ' therefore adds no condition for that field.
            If Not Trim(Product.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Version.SelectedItem) = False Then
            ' This block tests the item's Value rather than its Text. For items added from plain
            ' strings both are the same, so a blank choice is still skipped.
            If Not Trim(Version.SelectedItem.Value) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Platform.SelectedItem) = False Then
            If Not Trim(Platform.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Database.SelectedItem) = False Then
            If Not Trim(Database.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Priority.SelectedItem) = False Then
            If Not Trim(Priority.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    ' Priority is compared as a number. Val turns text that is not numeric into 0,
                    ' so the clause then becomes "Priority = 0".
                    sDropdownString = sDropdownString & " Priority = " & Val(Priority.SelectedItem.Value)
                Else
                    sDropdownString = sDropdownString & " And Priority = " & Val(Priority.SelectedItem.Value)
                End If
            End If
        End If

        If IsNothing(Urgency.SelectedItem) = False Then
            If Not Trim(Urgency.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Urgency = '" & Replace(Urgency.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Urgency = '" & Replace(Urgency.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Impact.SelectedItem) = False Then
            If Not Trim(Impact.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(SLA.SelectedItem) = False Then
            If Not Trim(SLA.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " SLAName = '" & Replace(SLA.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And SLAName = '" & Replace(SLA.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            If Not Trim(AssignedToGroup.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " AssignedToGroup = '" & _
                    Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And AssignedToGroup = '" & _
                        Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(AssignedTo.SelectedItem) = False Then
            If Not Trim(AssignedTo.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " AssignedTo = '" & _
                    Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And AssignedTo = '" & _
                        Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(ProblemManager.SelectedItem) = False Then
            If Not Trim(ProblemManager.SelectedItem.Text) = "" Then
                If sDropdownString = "" Then
                    sDropdownString = sDropdownString & " ProblemManager = '" & _
                    Replace(ProblemManager.SelectedItem.Value, "'", "''") & "'"
                Else
                    sDropdownString = sDropdownString & " And ProblemManager = '" & _
                        Replace(ProblemManager.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        ' Repeats the date checks already made in Page_Load, because this handler builds the range
        ' from the same boxes. An empty box passes and is replaced by a default bound below.
        If IsNothing(SDate) = False Then

            If Not IsDate(SDate.Text) And Not SDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If IsNothing(EDate) = False Then
            If Not IsDate(EDate.Text) And Not EDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' An empty end date is replaced by a fixed far-future bound, and an empty start date by a
        ' fixed early bound. Leaving either box blank therefore leaves that side of the range
        ' open.
        If IsNothing(EDate) = True Then
            sEndDateString = "2039-12-31 00:00:01"
        ElseIf EDate.Text = "" Then
            sEndDateString = "2039-12-31 00:00:01"
        Else
            sEndDateString = EDate.Text
        End If

        If IsNothing(SDate) = True Then
            sStartDateString = "1990-01-01 23:59:59:"
        ElseIf SDate.Text = "" Then
            sStartDateString = "1990-01-01 23:59:59"
        Else
            sStartDateString = SDate.Text
        End If

        'parse start date into yyyy-mm-dd format
        dFormattedStartDate = CDate(sStartDateString)
        sFormattedStartDate = CStr(Year(dFormattedStartDate))
        sFormattedStartDate = sFormattedStartDate & "-" & Month(dFormattedStartDate)
        sFormattedStartDate = sFormattedStartDate & "-" & Day(dFormattedStartDate)
        sFormattedStartDate = sFormattedStartDate & " 00:00:01" 'add time so that records on the "limit date" are included in the result
        sStartDateString = sFormattedStartDate

        'parse end date into yyyy-mm-dd format
        dFormattedEndDate = CDate(sEndDateString)
        ' The end date is rebuilt the same way and then given the last second of the day.
        sFormattedEndDate = CStr(Year(dFormattedEndDate))
        sFormattedEndDate = sFormattedEndDate & "-" & Month(dFormattedEndDate)
        sFormattedEndDate = sFormattedEndDate & "-" & Day(dFormattedEndDate)
        sFormattedEndDate = sFormattedEndDate & " 23:59:59" 'add time so that records on the "limit date" are included in the result
        sEndDateString = sFormattedEndDate

        ' With no filter clauses, the date condition stands alone. Otherwise it is joined with "
        ' and", giving for example " Tier1 = 'x' and CreateDate >= '...'".
        If sDropdownString = "" Or sDropdownString = "Not " Then
            sCreateDateString = sDropdownString & "CreateDate >= '" & _
            sStartDateString & "' and CreateDate <= '" & sEndDateString & "'"
        Else
            sCreateDateString = sDropdownString & " and CreateDate >= '" & _
            sStartDateString & "' And CreateDate <= '" & sEndDateString & "'"
        End If

        ' Running a search clears OpenProblemRedirect, so Page_Load stops replacing these criteria
        ' with the open-problem condition on later requests.
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "False")

        ' The criteria go into Session because BindData reads them from there. Paging is reset to
        ' 0 in both Session and the grid, so new results start on the first page.
        Session.Remove("gbl_ProblemSearchCriteriaString")
        Session.Add("gbl_ProblemSearchCriteriaString", sCreateDateString)
        Session.Remove("ProblemSearchDatagridPage")
        Session.Add("ProblemSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()

        Exit Sub

ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Repeats the permission check and shows a MsgBox when it fails. It converts a stored sort
    ''' order of "Ascending" or "Descending" to "Asc" or "Desc", leaves any other value unchanged,
    ''' then binds.
    ''' </summary>
    Public Sub PopulateTable()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Because CheckPermissions returns False on a trapped error, a failed permission lookup is
        ' treated the same as a denial here.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have permission to read Problem Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If

        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If

        BindData()
        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Tooltips exist only for English; other languages get none. Where a control is assigned twice
    ''' below, the later text is the one shown.
    ''' </summary>
    Private Sub LoadToolTip()

        If Session("Language") = "English" Then
            Me.QuickSearch.ToolTip = "Click here to perform the Search"
            Me.SearchButton.ToolTip = "Current Page - Search Problems"
            Me.ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            Me.SortBy.ToolTip = "Select which field the Search Results will sort by"
            Me.SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            Me.SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            Me.SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            Me.PriorityLabel.ToolTip = "Please select the Priority to search for"
            Me.AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
            Me.StartDateLabel.ToolTip = "Please select the Start date to search for"
            Me.EndDateLabel.ToolTip = "Please select the End date to search for "
            Me.SDate.ToolTip = "Please select the Start date to search for"
            Me.EDate.ToolTip = "Please select the End date to search for"
            Me.SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            Me.SearchButton.ToolTip = "Click here to Search for Problems."
            Me.Problem.ToolTip = "Click here to Create/View/Modify/Delete Problems."
            Me.ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            Me.Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Problem."
            Me.Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Problem."
            Me.Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Problem."
            Me.Attachments.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Problem."
            Me.Audit.ToolTip = "Click here to View the Audit history for this Problem."
            Me.ProductLabel.ToolTip = "Click here to select the Tier1 for a Problem"
            Me.VersionLabel.ToolTip = "Click here to select the Tier2 for a Problem"
            Me.Platformlabel.ToolTip = "Click here to select the Tier3 for a Problem"
            Me.DatabaseLabel.ToolTip = "Click here to select the Tier4 for a Problem"
            Me.UrgencyLabel.ToolTip = "Click here to select the Urgency for a Problem"
            Me.ImpactLabel.ToolTip = "Click here to select the Impact for a Problem"
            Me.PriorityLabel.ToolTip = "Click here to select the Priority for a Problem"
            Me.SLALabel.ToolTip = "Click here to select the SLA for a Problem"
            Me.AssignedToLabel.ToolTip = "Click here to select the Assigned To for a Problem"
            Me.Assign.ToolTip = "Click here to select the Assigned Group for a Problem"
            Me.EndDateLabel.ToolTip = "Click here to enter a Resolution Date"
            Me.StartDateLabel.ToolTip = "lick here to enter a Start Date"
        End If

    End Sub

    ''' <summary>
    ''' Resets every filter to index 0, the blank entry, and sets that item's text to "".
    ''' QuickSearch_Click's Trim test still treats an empty text as no filter.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If IsNothing(Priority.SelectedItem) = False Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = ""
        End If

        If IsNothing(Urgency.SelectedItem) = False Then
            Urgency.SelectedIndex = 0
            Urgency.SelectedItem.Text = ""
        End If

        If IsNothing(Impact.SelectedItem) = False Then
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = ""
        End If

        If IsNothing(Product.SelectedItem) = False Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = ""
        End If

        If IsNothing(Version.SelectedItem) = False Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = ""
        End If

        If IsNothing(Database.SelectedItem) = False Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = ""
        End If

        If IsNothing(Platform.SelectedItem) = False Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = ""
        End If

        If IsNothing(AssignedTo.SelectedItem) = False Then
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = ""
        End If

        If IsNothing(SLA.SelectedItem) = False Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = ""
        End If

        If IsNothing(ProblemManager.SelectedItem) = False Then
            ProblemManager.SelectedIndex = 0
            ProblemManager.SelectedItem.Text = ""
        End If

        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = ""
        End If

        ' Also resets sort, dates and the result grid, and removes the saved form entries and
        ' criteria. Because the criteria key is gone, the next Page_Load sets "1=2" again and the
        ' grid stays empty.
        SaveSrchCheckBox.Checked = False 'no need to save search parameters, there are no parameters to save!
        SortBy.SelectedIndex = 0
        SortOrder.SelectedIndex = 0
        SDate.Text = ""
        EDate.Text = ""
        ' The grid is emptied, sent back to page 0 and hidden, and the paging and count labels are
        ' cleared, so nothing from the old results is shown.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("ProblemSearchImpact")
        Session.Remove("ProblemSearchUrgency")
        Session.Remove("ProblemSearchProblemManager")
        Session.Remove("ProblemSearchPriority")
        Session.Remove("ProblemSearchStatus")
        Session.Remove("ProblemSearchSLA")
        Session.Remove("ProblemSearchProduct")
        Session.Remove("ProblemSearchVersion")
        Session.Remove("ProblemSearchPlatform")
        Session.Remove("ProblemSearchDatabase")
        Session.Remove("ProblemSearchAssignedToGroup")
        Session.Remove("ProblemSearchAssignedTo")
        Session.Remove("gbl_ProblemSearchCriteriaString")
        Session.Remove("ProblemSearchDatagridPage")
        Exit Sub

ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Asks the business component whether the given ID holds the permission type for the module.
    ''' LDAP logins are checked under the shared IDs "LDAP-Agent" or "LDAP-Contact", not the
    ''' individual login. A trapped error returns the Boolean default, False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim bPermission As Boolean

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler



        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        ' set a reference to the component we're using
        Dim bizObject = CreateObject("EasyAccess.biz")

        ' do the work by calling a function inside the component
        bPermission = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' return information to caller

        CheckPermissions = bPermission

        ' clean up memory
        bizObject = Nothing

        Exit Function

ErrorHandler:
        Exit Function

    End Function


    ''' <summary>
    ''' The related-record tabs are enabled only when RecordLockProblemID holds a problem. The
    ''' Problem tab stays enabled in both cases so a new problem can still be started.
    ''' </summary>
    Public Function SetLoginView()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("RecordLockProblemID") Is Nothing Then
            Me.ImpactedAreas.Enabled = False
            Me.Problem.Enabled = True
            Me.Resolution.Enabled = False
            Me.Finances.Enabled = False
            Me.Associations.Enabled = False
            Me.Attachments.Enabled = False
            Me.Worklogs.Enabled = False
            Me.ImpactedAreas.Enabled = False
            Me.Audit.Enabled = False
        Else
            Me.Problem.Enabled = True
            Me.ImpactedAreas.Enabled = True
            Me.Resolution.Enabled = True
            Me.Finances.Enabled = True
            Me.Associations.Enabled = True
            Me.Attachments.Enabled = True
            Me.Worklogs.Enabled = True
            Me.Audit.Enabled = True
        End If

        Exit Function

ErrorHandler:
        Exit Function

    End Function

    ''' <summary>
    ''' Clicking the column that is already the sort column flips the order between Asc and Desc.
    ''' Clicking a different column keeps the current order and just switches column.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("ProblemSearchSortColumn") = e.SortExpression Then
            If Session("ProblemSearchSortOrder") = "Desc" Then
                Session.Remove("ProblemSearchSortOrder")
                Session.Add("ProblemSearchSortOrder", "Asc")
            Else
                Session.Remove("ProblemSearchSortOrder")
                Session.Add("ProblemSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("ProblemSearchSortColumn")
        Session.Add("ProblemSearchSortColumn", e.SortExpression)
        ' The number selects which grid column BindData shades as sorted. A sort expression not
        ' listed below leaves no number, and BindData then falls back to 0.
        Session.Remove("ProblemSearchSortColumnNumber")

        If Session("ProblemSearchSortColumn") = "ProblemID" Then
            Session.Add("ProblemSearchSortColumnNumber", 0)
        End If
        If Session("ProblemSearchSortColumn") = "Status" Then
            Session.Add("ProblemSearchSortColumnNumber", 1)
        End If
        If Session("ProblemSearchSortColumn") = "ContactID" Then
            Session.Add("ProblemSearchSortColumnNumber", 2)
        End If
        If Session("ProblemSearchSortColumn") = "Impact" Then
            Session.Add("ProblemSearchSortColumnNumber", 3)
        End If
        If Session("ProblemSearchSortColumn") = "Priority" Then
            Session.Add("ProblemSearchSortColumnNumber", 4)
        End If
        If Session("ProblemSearchSortColumn") = "AssignedToGroup" Then
            Session.Add("ProblemSearchSortColumnNumber", 5)
        End If
        If Session("ProblemSearchSortColumn") = "AssignedTo" Then
            Session.Add("ProblemSearchSortColumnNumber", 6)
        End If

        BindData()

        Exit Sub
ErrorHandler:
        Exit Sub


    End Sub

    ''' <summary>
    ''' The new page index is kept in Session because BindData reads it from there on every request.
    ''' BindData also pulls an index that is past the last page back onto the last page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex 'allows for next and previous pages for the datagrid
        Session.Remove("ProblemSearchDatagridPage")
        Session.Add("ProblemSearchDatagridPage", DataGrid1.CurrentPageIndex)

        BindData()
    End Sub

    ''' <summary>
    ''' Opens the clicked problem in Problem.aspx. Before that, it checks whether the database has
    ''' changed since the results were loaded. If so, and another session made the change, it
    ''' refreshes the grid and asks the user to choose again instead of opening a row that may have
    ''' moved.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'Handle click events
        Dim dProblemDBTimestamp As Date

        ' This read happens before the error trap is set. If no timestamp is stored, Nothing
        ' converts to the earliest Date, so the results never count as stale.
        dProblemDBTimestamp = Application("ProblemDBTimestamp")

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' DateDiff is negative when the results are older than the database stamp. For example,
        ' results stamped 5 seconds before the last database change give -5, so they are treated
        ' as stale.
        If e.CommandName = "ProblemID_Click" Then
            Dim sProblemID As String
            'check for out of date search results here
            If DateDiff(DateInterval.Second, dProblemDBTimestamp, Session("ProblemSearchResultsTimestamp")) < 0 Then
                'the data on the datagrid is older than the data in the db
                'refresh datagrid with data from db
                If CurrentSession.Equals(Application("ProblemSubmitterSessionID")) = False Then
                    BindData()
                    Session.Remove("ProblemSearchResultsTimestamp")
                    Session.Add("ProblemSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                ' Saves the current filters, dates, sort and page into Session before leaving, so
                ' they can be used when the user returns.
                GoneOut()
                ' DataKeys is indexed by the row's position on the current page, so ItemIndex
                ' finds the key of the clicked row whatever page is shown.
                sProblemID = DataGrid1.DataKeys(e.Item.ItemIndex) 'problemid is in the one cell that holds the datakey

                ' Clears any unsaved problem edits held by bizClass, so Problem.aspx opens the
                ' selected record and not leftover changes.
                ClearDirtyData()

                ' Any incident lock request is dropped, so only the problem is pending. The same
                ' ID goes under a second key that asks Problem.aspx to try to take the lock.
                Session.Remove("RecordLockIncidentID")
                Session.Remove("RecordLockProblemID")
                Session.Add("RecordLockProblemID", sProblemID)
                Session.Remove("RecordLockProblemIDTryAndGetLock")
                Session.Add("RecordLockProblemIDTryAndGetLock", sProblemID)
                Response.Redirect("Problem.aspx")

        End If
        Exit Sub

ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Runs the stored criteria through the data component and rebuilds the grid's columns and
    ''' paging text. It then applies highlighting for the sort column, for priority 1 rows, and for
    ''' closed or open statuses. Several handlers call it after changing criteria, sort or page.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim column1, column2, column3, column4, column5, column6, column7 As BoundColumn
        Dim dsResults As New System.Data.DataSet
        Dim btnColumn As System.Web.UI.WebControls.ButtonColumn
        Dim iRows As Integer
        Dim sLeftPartOfCriteriaString As String
        Dim bizObject As Object
        Dim i As Integer
        Dim FirstRow As Integer
        Dim LastRow As Integer
        Dim maxrows_string As Object

        ' Missing or empty criteria become "1=1", which matches every row. This happens, for
        ' example, right after ClearButton removes the key, if BindData runs before Page_Load sets
        ' "1=2".
        If Not IsNothing(Session("gbl_ProblemSearchCriteriaString")) And Session("gbl_ProblemSearchCriteriaString") <> "" Then
            sLeftPartOfCriteriaString = Session("gbl_ProblemSearchCriteriaString")
        Else
            sLeftPartOfCriteriaString = "1=1"
        End If

        ' The sort defaults are ProblemID, Desc and column 0. They are added only when missing, so
        ' a choice made through SortResults persists across requests.
        If IsNothing(Session("ProblemSearchSortOrder")) = True Then
            Session.Add("ProblemSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("ProblemSearchSortColumn")) = True Then
            Session.Add("ProblemSearchSortColumn", "ProblemID")
        End If
        If IsNothing(Session("ProblemSearchSortColumnNumber")) = True Then
            Session.Add("ProblemSearchSortColumnNumber", 0)
        End If

        ' Non-admin agents without Global View are limited to three kinds of problem: those
        ' assigned to them, those with no group and no assignee, and those whose group contains
        ' them in GroupMembers. Contacts are not narrowed here.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False And Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Incident") Then
            sLeftPartOfCriteriaString = sLeftPartOfCriteriaString & " and ((AssignedTo = '" & _
                    Replace(Session("LoginID"), "'", "''") & "') or " & _
                    "((AssignedToGroup = '' or AssignedToGroup is Null) and " & _
                    "(AssignedTo = '' or AssignedTo is Null)) or " & _
                    "(AssignedToGroup in (select GroupName from Groups where " & _
                    "GroupID in (Select GroupID from GroupMembers where AgentID = '" & _
                    Replace(Session("LoginID"), "'", "''") & "'))))"
        End If

        maxrows_string = Session("MaxRows")

        ' This lookup uses a different component from the drop-downs and returns a DataSet instead
        ' of an ADO Recordset. Only its first table is used.
        bizObject = CreateObject("BizClass.NET")
        ' The sort argument joins column and order with a space, for example "Priority Asc".
        ' MaxRows from Session caps how many rows come back.
        dsResults = bizObject.EAGet("Problem", "*", sLeftPartOfCriteriaString, maxrows_string, Session("ProblemSearchSortColumn") & " " & Session("ProblemSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        iRows = dsResults.Tables(0).Rows.Count

        'set up the columns for the datagrid
        DataGrid1.Columns.Clear()

        'create the columns and add them to the columns collection of the datagrid

        btnColumn = New System.Web.UI.WebControls.ButtonColumn
        btnColumn.HeaderText = Application.Item(Session.Item("Language") & " ProblemID")
        btnColumn.DataTextField = "ProblemID"
        btnColumn.SortExpression = "ProblemID"
        ' This command name is what DataGrid1_Click checks before opening a problem.
        btnColumn.CommandName = "ProblemID_Click"
        btnColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(btnColumn)

        column1 = New BoundColumn
        column1.HeaderText = Application.Item(Session.Item("Language") & " ContactID")
        column1.DataField = "ContactID"
        column1.SortExpression = "ContactID"
        DataGrid1.Columns.Add(column1)

        column2 = New BoundColumn
        column2.HeaderText = Application.Item(Session.Item("Language") & " Impact")
        column2.DataField = "Impact"
        column2.SortExpression = "Impact"
        DataGrid1.Columns.Add(column2)

        column3 = New BoundColumn
        column3.HeaderText = Application.Item(Session.Item("Language") & " Status")
        column3.DataField = "Status"
        column3.SortExpression = "Status"
        DataGrid1.Columns.Add(column3)

        column4 = New BoundColumn
        column4.HeaderText = Application.Item(Session.Item("Language") & " Priority")
        column4.DataField = "Priority"
        column4.SortExpression = "Priority"
        DataGrid1.Columns.Add(column4)

        column5 = New BoundColumn
        column5.HeaderText = Application.Item(Session.Item("Language") & " Assigned To Group")
        column5.DataField = "AssignedToGroup"
        column5.SortExpression = "AssignedToGroup"
        DataGrid1.Columns.Add(column5)

        column6 = New BoundColumn
        column6.HeaderText = Application.Item(Session.Item("Language") & " Assigned To")
        column6.DataField = "AssignedTo"
        column6.SortExpression = "AssignedTo"
        DataGrid1.Columns.Add(column6)

        column7 = New BoundColumn
        column7.HeaderText = Application.Item(Session.Item("Language") & " Summary")
        column7.DataField = "Summary"
        ' The Summary column gets no SortExpression, so it is the only column whose header cannot
        ' be clicked to sort.
        DataGrid1.Columns.Add(column7)

        If Not IsNothing(Session("ProblemSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("ProblemSearchDatagridPage")
        End If
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(iRows) Then
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(iRows) - 1) \ DataGrid1.PageSize)
        End If
        DataGrid1.DataSource = dsResults.Tables(0)
        DataGrid1.DataBind()

        ' When there are no results, the grid and page label are hidden. The "1=2" prefix tells
        ' "not searched yet" (no message) apart from a real search that found nothing.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_ProblemSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' Page numbers are shown starting from 1, and PageCount comes from the grid's own
            ' paging.
            PageLabel1.Text = "Viewing Page " & CStr(DataGrid1.CurrentPageIndex + 1) & " of " & CStr(DataGrid1.PageCount)
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The row range is worked out with a fixed 20 rows per page. For page index 2 with 5
            ' rows shown, FirstRow = 3*20-19 = 41 and LastRow = 45, giving "41-45".
            FirstRow = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastRow = FirstRow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & FirstRow & _
            "-" & LastRow & " " & Application.Item(Session.Item("Language") & " Of") & _
            " " & iRows
            NumFoundLabel.ForeColor = Color.White
        End If

        ' The DataSet is disposed only after DataBind, when the grid has already built its items
        ' from it.
        dsResults.Dispose()
        bizObject = Nothing

        'highlight the sort column here
        DataGrid1.Columns(Session("ProblemSearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("ProblemSearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro

        For i = 0 To DataGrid1.Items.Count - 1

            'apply formatting to Priority 1 incidents
            If DataGrid1.Items(i).Cells(4).Text = "1" Then
                DataGrid1.Items(i).Cells(0).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(4).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(4).Font.Bold = True
            End If

            'apply formatting to closed or cancelled incidents
            If (DataGrid1.Items(i).Cells(3).Text = Application.Item(Session.Item("Language") & " Closed")) Or _
                (DataGrid1.Items(i).Cells(3).Text = Application.Item(Session.Item("Language") & " Cancelled")) Then
                DataGrid1.Items(i).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(0).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(4).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(4).Font.Bold = False
            End If
            'apply formatting to open or new incidents
            If (DataGrid1.Items(i).Cells(3).Text = Application.Item(Session.Item("Language") & " Open")) Or _
                (DataGrid1.Items(i).Cells(3).Text = Application.Item(Session.Item("Language") & " New")) Then
                DataGrid1.Items(i).ForeColor = Color.DarkGreen

            End If
        Next

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub


    ''' <summary>
    ''' Marks the user as having left for a problem and copies the current filters, dates, sort,
    ''' save flag and page into Session. If a drop-down has no selection, the error trap skips the
    ''' rest of the copy.
    ''' </summary>
    Sub GoneOut()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")

        Session.Remove("ProblemID")
        Session.Remove("Priority")
        Session.Add("Priority", Me.Priority.SelectedItem.Text)
        Session.Remove("AssignedTo")
        Session.Add("AssignedTo", Me.AssignedTo.SelectedItem.Text)
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Remove("Sdate")
        Session.Add("Sdate", Me.SDate.Text)
        Session.Remove("Edate")
        Session.Add("Edate", Me.EDate.Text)
        Session.Remove("Advanced")
        Session.Remove("SortBy")
        Session.Add("SortBy", Me.SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", Me.SortOrder.SelectedIndex)
        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", Me.SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", Me.DataGrid1.CurrentPageIndex)

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub


    ''' <summary>
    ''' Abandoning the session drops every Session value, including LoggedIn, so any later request
    ''' is sent back to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'no need to update the db - if they have pressed F5 then we don't need to do anything
        'just need to send them to the Login screen

        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Looks up the login's status in Agents first, then in LDAPLogin if no agent row exists. A
    ''' status of "Logged Out" gives False. A null status gives False for agents but True for LDAP
    ''' logins. A trapped error also returns False, which makes Page_Load redirect to login.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        Dim strLogin As String
        Dim bizObject As Object
        Dim objRS As ADODB.Recordset

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        strLogin = Replace(Session("LoginID"), "'", "''")

        bizObject = CreateObject("EasyAccess.biz")
        objRS = bizObject.EAGet("Agents", "Status", "AgentID ='" & strLogin & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If objRS.EOF = True Then
            'might be LDAP Agent
            StillLoggedIn = False
            ' The first recordset and component are released before the LDAP lookup, so the Close
            ' at the end acts on whichever recordset was opened last.
            objRS.Close()
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz")
            objRS = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLogin & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRS.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(objRS.Fields("Status").Value) AndAlso objRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else

            ' Only one row is requested, so moving to the first row reads that agent's status.
            objRS.MoveFirst()
            If IsDBNull(objRS.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If objRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        objRS.Close()
        bizObject = Nothing


        Exit Function

ErrorHandler:
        Exit Function

    End Function

    ''' <summary>
    ''' Like the other navigation handlers, it saves the current filter choices to Session before
    ''' redirecting. The redirect ends the request, so the code after it does not run.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("Console.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'response.redirect will not return control to the calling program once it is called, if the fields are not dirty!
        SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemImpactedAreas.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemWorklog.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemFinance.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Changing Product resets Version, Platform and Database to just their blank entry, since
    ''' their old values belonged to the previous product. Versions are loaded only when a real
    ''' product is chosen, not the single-space blank.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        Dim bizObject As Object
        Dim objRS As New ADODB.Recordset
        Dim vRecord(4)
        Dim sTemp As String

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        sTemp = Product.SelectedItem.Text
        Me.Version.Items.Clear()
        Me.Version.Items.Add(" ")
        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")
        If sTemp <> " " Then
            'add blank entry to allow for blank selection

            bizObject = CreateObject("EasyAccess.biz")
            objRS = bizObject.getVersionList("Incident", sTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRS.EOF = False Then objRS.MoveFirst()
            Do While objRS.EOF = False
                Me.Version.Items.Add(objRS.Fields("Version").Value)
                objRS.MoveNext()
            Loop
            objRS.Close()
            bizObject = Nothing
        End If

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sends the chosen product and version to the platform lookup in a five-slot array, with
    ''' quotes doubled. A blank choice leaves that slot empty, and slots 2 and 3 get a single space.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        Dim bizObject As Object
        Dim objRS As New ADODB.Recordset
        Dim vRecord(4)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Me.Product.SelectedItem.Text <> " " Then
            vRecord(0) = Replace(Me.Product.SelectedItem.Text, "'", "''")
        End If
        If Me.Version.SelectedItem.Text <> " " Then
            vRecord(1) = Replace(Me.Version.SelectedItem.Text, "'", "''")
        End If
        vRecord(2) = " "
        vRecord(3) = " "

        bizObject = CreateObject("EasyAccess.biz")
        objRS = bizObject.getPlatformList("Incident", vRecord, Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Following bullet proofs the list to make sure the methods worked OK
        If objRS.EOF = True Then
            Me.Platform.Items.Clear()
            Me.Platform.Items.Add(" ")
            Me.Database.Items.Clear()
            Me.Database.Items.Add(" ")
            objRS.Close()
            bizObject = Nothing
            Exit Sub
        End If

        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If objRS.EOF = False Then objRS.MoveFirst()

        Do While objRS.EOF = False
            Me.Platform.Items.Add(objRS.Fields("Platform").Value)
            objRS.MoveNext()
        Loop

        objRS.Close()
        bizObject = Nothing

        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Loads the Tier 4 choices for the chosen product, version and platform. The three texts go
    ''' into the array as they are, with an empty string in slot 3.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        Dim bizObject As Object
        Dim objRS As New ADODB.Recordset
        Dim vRecord(4)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        vRecord(0) = Product.SelectedItem.Text
        vRecord(1) = Version.SelectedItem.Text
        vRecord(2) = Platform.SelectedItem.Text
        vRecord(3) = ""
        bizObject = CreateObject("EasyAccess.biz")
        objRS = bizObject.getDatabaseList("Incident", vRecord, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Following bullet proofs the list to make sure the methods worked OK
        If objRS.EOF = True Then
            Me.Database.Items.Clear()
            Me.Database.Items.Add(" ")
            objRS.Close()
            bizObject = Nothing
            Exit Sub
        End If
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If objRS.EOF = False Then objRS.MoveFirst()

        Do While objRS.EOF = False
            ' Each Tier 4 entry is read from the recordset's DB field.
            Me.Database.Items.Add(objRS.Fields("DB").Value)
            objRS.MoveNext()
        Loop

        objRS.Close()
        bizObject = Nothing
        Exit Sub
ErrorHandler:
        Exit Sub

    End Sub

    Private Sub Problem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Problem.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'response.redirect will not return control to the calling program once it is called, if the fields are not dirty!
        SaveDirtyData()
        ' Passing True ends the response right away, the same as the one-argument form used
        ' elsewhere.
        Response.Redirect("Problem.aspx", True)
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProblemResolution.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Contacts go to their own console page, while agents go to the incident console.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        'response.redirect will not return control to the calling program once it is called, if the fields are not dirty!

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the filters, sets OpenProblemRedirect and clears the stored page, then reloads this
    ''' page, so Page_Load builds the open-problem criteria and shows page 0.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("ProblemSearchDatagridPage")
        Response.Redirect("ProblemSearch.aspx")

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears any unsaved problem edits and sets StartNewProblem, so Problem.aspx can start an
    ''' empty record.
    ''' </summary>
    Private Sub StartNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewProblem.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        Response.Redirect("Problem.aspx")
        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Hands the clearing of unsaved problem edits to bizClass.ClearProblemDirtyData.
    ''' </summary>
    Private Sub ClearDirtyData()
        Dim objBizfy As New bizClass

        objBizfy.ClearProblemDirtyData()
        objBizfy = Nothing

    End Sub

    ''' <summary>
    ''' Stores the text of each selected filter under a ProblemSearch key. ClearButton_Click removes
    ''' the same keys. Lists with no selection keep whatever value was stored before.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' this sub should store away the entries the user has made in the form, so that they can be restored later

        If IsNothing(Priority.SelectedItem) = False Then
            Session.Remove("ProblemSearchPriority")
            Session.Add("ProblemSearchPriority", Priority.SelectedItem.Text)
        End If
        If IsNothing(Urgency.SelectedItem) = False Then
            Session.Remove("ProblemSearchUrgency")
            Session.Add("ProblemSearchUrgency", Urgency.SelectedItem.Text)
        End If
        If IsNothing(Impact.SelectedItem) = False Then
            Session.Remove("ProblemSearchImpact")
            Session.Add("ProblemSearchImpact", Impact.SelectedItem.Text)
        End If
        If IsNothing(SLA.SelectedItem) = False Then
            Session.Remove("ProblemSearchSLA")
            Session.Add("ProblemSearchSLA", SLA.SelectedItem.Text)
        End If
        If IsNothing(Product.SelectedItem) = False Then
            Session.Remove("ProblemSearchProduct")
            Session.Add("ProblemSearchProduct", Product.SelectedItem.Text)
        End If
        If IsNothing(Version.SelectedItem) = False Then
            Session.Remove("ProblemSearchVersion")
            Session.Add("ProblemSearchVersion", Version.SelectedItem.Text)
        End If
        If IsNothing(Platform.SelectedItem) = False Then
            Session.Remove("ProblemSearchPlatform")
            Session.Add("ProblemSearchPlatform", Platform.SelectedItem.Text)
        End If
        If IsNothing(Database.SelectedItem) = False Then
            Session.Remove("ProblemSearchDatabase")
            Session.Add("ProblemSearchDatabase", Database.SelectedItem.Text)
        End If
        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            Session.Remove("ProblemSearchAssignedToGroup")
            Session.Add("ProblemSearchAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If IsNothing(AssignedTo.SelectedItem) = False Then
            Session.Remove("ProblemSearchAssignedTo")
            Session.Add("ProblemSearchAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If IsNothing(ProblemManager.SelectedItem) = False Then
            Session.Remove("ProblemSearchProblemManager")
            Session.Add("ProblemSearchProblemManager", ProblemManager.SelectedItem.Text)
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Does not select a matching item. Instead it writes each saved text into item 0, adding a
    ''' blank item first if the list is empty. Because that item's value falls back to its text,
    ''' QuickSearch_Click would filter on the restored text.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' this sub should restore the dirty form the user has made in the form
        If IsNothing(Session("ProblemSearchPriority")) = False Then
            If Me.Priority.Items.Count < 1 Then
                Me.Priority.Items.Add(" ")
            End If
            Me.Priority.SelectedIndex = 0
            Me.Priority.SelectedItem.Text = Session("ProblemSearchPriority")
        End If
        If IsNothing(Session("ProblemSearchSLA")) = False Then
            If Me.SLA.Items.Count < 1 Then
                Me.SLA.Items.Add(" ")
            End If
            Me.SLA.SelectedIndex = 0
            Me.SLA.SelectedItem.Text = Session("ProblemSearchSLA")
        End If
        If IsNothing(Session("ProblemSearchProduct")) = False Then
            If Me.Product.Items.Count < 1 Then
                Me.Product.Items.Add(" ")
            End If
            Me.Product.SelectedIndex = 0
            Me.Product.SelectedItem.Text = Session("ProblemSearchProduct")
        End If
        If IsNothing(Session("ProblemSearchVersion")) = False Then
            If Me.Version.Items.Count < 1 Then
                Me.Version.Items.Add(" ")
            End If
            Me.Version.SelectedIndex = 0
            Me.Version.SelectedItem.Text = Session("ProblemSearchVersion")
        End If
        If IsNothing(Session("ProblemSearchPlatform")) = False Then
            If Me.Platform.Items.Count < 1 Then
                Me.Platform.Items.Add(" ")
            End If
            Me.Platform.SelectedIndex = 0
            Me.Platform.SelectedItem.Text = Session("ProblemSearchPlatform")
        End If
        If IsNothing(Session("ProblemSearchDatabase")) = False Then
            If Me.Database.Items.Count < 1 Then
                Me.Database.Items.Add(" ")
            End If
            Me.Database.SelectedIndex = 0
            Me.Database.SelectedItem.Text = Session("ProblemSearchDatabase")
        End If
        If IsNothing(Session("ProblemSearchAssignedToGroup")) = False Then
            If Me.AssignedToGroup.Items.Count < 1 Then
                Me.AssignedToGroup.Items.Add(" ")
            End If
            Me.AssignedToGroup.SelectedIndex = 0
            Me.AssignedToGroup.SelectedItem.Text = Session("ProblemSearchAssignedToGroup")
        End If
        If IsNothing(Session("ProblemSearchAssignedTo")) = False Then
            If Me.AssignedTo.Items.Count < 1 Then
                Me.AssignedTo.Items.Add(" ")
            End If
            Me.AssignedTo.SelectedIndex = 0
            Me.AssignedTo.SelectedItem.Text = Session("ProblemSearchAssignedTo")
        End If
        If IsNothing(Session("ProblemSearchImpact")) = False Then
            If Me.Impact.Items.Count < 1 Then
                Me.Impact.Items.Add(" ")
            End If
            Me.Impact.SelectedIndex = 0
            Me.Impact.SelectedItem.Text = Session("ProblemSearchImpact")
        End If
        If IsNothing(Session("ProblemSearchUrgency")) = False Then
            If Me.Urgency.Items.Count < 1 Then
                Me.Urgency.Items.Add(" ")
            End If
            Me.Urgency.SelectedIndex = 0
            Me.Urgency.SelectedItem.Text = Session("ProblemSearchUrgency")
        End If

        If IsNothing(Session("ProblemSearchProblemManager")) = False Then
            If Me.ProblemManager.Items.Count < 1 Then
                Me.ProblemManager.Items.Add(" ")
            End If
            Me.ProblemManager.SelectedIndex = 0
            Me.ProblemManager.SelectedItem.Text = Session("ProblemSearchProblemManager")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the filters, sets OpenIncidentRedirect, clears Priority1Redirect and the stored page
    ''' of Search.aspx, then moves to Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Unlike the other navigation handlers, this one redirects without saving the filter choices.
    ''' </summary>
    Private Sub HelpLink_Click(sender As System.Object, e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
