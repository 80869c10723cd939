Imports ADODB
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class ChangeSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, both first load and postback, in this order: checks that can redirect
    ''' away, filling of empty dropdowns, saving or restoring search filters through a cookie or
    ''' session values, search criteria set by redirect flags, grid binding, and finally, when a
    ''' change is held open, relabeling of the navigation links with record counts. The checks have
    ''' to stay first because each Response.Redirect ends the request and nothing after it runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With Tracing "False", any runtime error jumps to PageError, which puts the error text in
        ' ErrorMessage. With any other value, errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' Contact logins of either kind go back to the console page stored in session and never
        ' reach the search page. Or evaluates both comparisons, which is harmless here.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))

            Exit Sub
        End If

        ' Clearing the label first means only text set during this request is shown.
        ErrorMessage.Text = ""
        ' The HttpRequest indexer looks the name up across query string, form, cookies and server
        ' variables, so the value can come from the session cookie.
        CurrentSession = Request("ASP.NET_SessionID")

        ' A stored nonzero locale ID is copied to Session.LCID. That controls how
        ' culture-dependent values such as dates are formatted and parsed for this session.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        'If we got here from the Login page, get rid of the return url, otherwise set it to what page we came from
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value is treated as a session timeout, and the query flag passes
            ' that on to the login page.
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If
        ' When StillLoggedIn returns False, the user goes to the login page without the timeout
        ' flag.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
            Exit Sub
        End If

        ' The referrer is stored only on first load. On a postback the referrer would be this page
        ' itself, and LastPage would then point back here.
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        'See if the user has access to this page
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ' Without Read permission on the Change module the user is sent to the console page.
            ' Quotes in the login are doubled before the check.
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If

        If Not Page.IsPostBack Then
            ' Tooltips are loaded only on first load.
            LoadToolTip()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Translation runs only on first load and only for languages other than English.
            Translate()
        End If

        Dim oData As DataSet
        Dim oResource As Object
        ' This new recordset is only a starting value. Each lookup below replaces it with the
        ' recordset returned by the business object.
        Dim oRecordset As New ADODB.Recordset
        Dim sSearchCriteria As String
        Dim oDataRow As DataRow
        Dim oCookies As HttpCookie
        Dim oCookie As HttpCookie


        ' The dropdowns below are filled only while they are empty, so a list that still holds its
        ' items on a postback is not fetched again. Each gets a blank first entry, so the search
        ' can leave that field unset.
        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.getPriorityList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The recordset is sorted in place before reading, so PriorityID values come out in
            ' ascending order whatever order the lookup returned.
            oRecordset.Sort = "PriorityID Asc"
            ' MoveFirst is guarded because calling it on an empty recordset raises an error. The
            ' same guard appears in each lookup below.
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                Priority.Items.Add(New ListItem(oRecordset.Fields("PriorityID").Value))
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        ' This test is < 2 rather than < 1, so a list holding only its blank entry is cleared and
        ' fetched again. For example, one item means a refill, and two or more items are left
        ' alone.
        If AssignedToGroup.Items.Count < 2 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            oRecordset.Sort = "GroupName Asc"
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                AssignedToGroup.Items.Add(oRecordset.Fields("GroupName").Value)
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        'Add Manager name to dropdown list
        If ChangeManager.Items.Count < 1 Then
            ' Clear empties a list that the count test has already found empty, so it changes
            ' nothing.
            ChangeManager.Items.Clear()
            ChangeManager.Items.Add(" ")

            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            oRecordset.Sort = "AgentID Asc"

            ' Here the EOF test wraps both MoveFirst and the loop. An empty recordset skips
            ' straight to Close, which is the same result as the one-line guards elsewhere.
            If Not oRecordset.EOF Then
                oRecordset.MoveFirst()
                While Not oRecordset.EOF
                    ChangeManager.Items.Add(oRecordset.Fields("AgentID").Value)
                    oRecordset.MoveNext()
                End While
            End If

            oRecordset.Close()
            oResource = Nothing
        End If

        If Risk.Items.Count < 1 Then
            Risk.Items.Add(" ")
            oResource = CreateObject("EasyAccess.biz")
            ' Risk values come only from rows whose EAModule is 'Change', in ascending order, and
            ' no extra in-memory Sort is applied.
            oRecordset = oResource.EAGet("Risk", "Risk", "EAModule='Change'", 9999, "Risk Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                Risk.Items.Add(New ListItem(oRecordset.Fields("Risk").Value))
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.getSLAShortList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oRecordset.Sort = "SLAName Asc"
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                SLA.Items.Add(oRecordset.Fields("SLAName").Value)
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            oResource = CreateObject("EasyAccess.biz")
            ' The filter keeps products for the Change module or with no module. It also keeps
            ' products with no company or whose company is a group name the login belongs to. The
            ' trailing Group by inside the filter gives one row per product. Quotes in the login
            ' are doubled, so a'b becomes a''b.
            oRecordset = oResource.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oRecordset.Sort = "Product Asc"
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                Product.Items.Add(oRecordset.Fields("Product").Value)
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")

            oResource = CreateObject("EasyAccess.biz")
            ' The method name is written in lowercase here. Late binding on Object resolves names
            ' case-insensitively, so this calls the same EAGet as the other lookups.
            oRecordset = oResource.eaget("Impact", "Impact", "EAModule='Change'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oRecordset.Sort = "Impact Asc"
            If Not oRecordset.EOF Then oRecordset.MoveFirst()
            While Not oRecordset.EOF
                Impact.Items.Add(New ListItem(oRecordset.Fields("Impact").Value))
                oRecordset.MoveNext()
            End While
            oRecordset.Close()
            oResource = Nothing
        End If

        ' The recordset is fetched before the blank entry is added. If the fetch fails, the list
        ' stays empty, so the next request tries again.
        If AssignedTo.Items.Count < 1 Then
            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)

            AssignedTo.Items.Add(" ")
            oRecordset.Sort = "AgentID Asc"

            If Not oRecordset.EOF Then oRecordset.MoveFirst()

            While Not oRecordset.EOF
                ' Rows with a null AgentID are skipped, so no empty agent entries appear after the
                ' blank one.
                If Not IsDBNull(oRecordset.Fields("AgentID").Value) Then
                    AssignedTo.Items.Add(oRecordset.Fields("AgentID").Value)
                End If
                oRecordset.MoveNext()
            End While

            oRecordset.Close()
            oResource = Nothing
        End If
        ' This tooltip is set on every request, not only on first load.
        StatusDropDownList.ToolTip = "Please select the Status"

        If StatusDropDownList.Items.Count < 1 Then
            ' Unlike the other lists, the placeholder here is "" rather than " ".
            StatusDropDownList.Items.Add("")
            oResource = CreateObject("EasyAccess.biz")
            oRecordset = oResource.EAGet("Status", "Status", "EAModule='Change'", 9999, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            oRecordset.Sort = "Status Asc"
            If Not oRecordset.EOF Then oRecordset.MoveFirst()

            While Not oRecordset.EOF
                ' Null statuses are skipped, the same way as null agent IDs above.
                If Not IsDBNull(oRecordset.Fields("Status").Value) Then
                    StatusDropDownList.Items.Add(oRecordset.Fields("Status").Value)
                End If
                oRecordset.MoveNext()
            End While

            oRecordset.Close()

            oResource = Nothing
        End If

        ' This new DataSet is replaced by the EAGet result in whichever branch below runs.
        oData = New DataSet

        If ContactName.Items.Count < 1 Then
            ContactName.Items.Add("")

            'If the user uses LDAP/AD then we display the Contact names that have tickets assigned to them
            If UCase(Trim(Session("LDAPServer"))) = UCase(Trim(Session("LDAPAuthenticationServer"))) And Session("ContactViaLDAP") = "Enabled" Then
                oResource = CreateObject("BizClass.NET")
                ' The Group by in the filter gives one row per FirstName and LastName pair among
                ' incidents with a positive ID. The row limit comes from the session setting
                ' MaxRows.
                oData = oResource.EAGet("Incident", "FirstName, LastName", "IncidentID > 0 Group by FirstName, LastName ", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each oDataRow In oData.Tables(0).Rows
                    ' Each name is built as first name, a space, then last name. A null part gives
                    ' an empty string from ToString, so a row with only a last name gives a name
                    ' with a leading space.
                    ContactName.Items.Add(oDataRow.Item("FirstName").ToString & " " & oDataRow.Item("LastName").ToString)
                Next
                oData.Dispose()
                oResource = Nothing
            Else
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("Contact", "FirstName, LastName", "1=1", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each oDataRow In oData.Tables(0).Rows
                    ContactName.Items.Add(oDataRow.Item("FirstName").ToString & " " & oDataRow.Item("LastName").ToString)
                Next
                oData.Dispose()
                oResource = Nothing

            End If



        End If


        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Add(" ")

            oResource = CreateObject("BizClass.NET")
            ' UNION merges predefined attribute names with names already used on changes and drops
            ' duplicates. The combined column takes its name from the first SELECT, which is why
            ' the loop reads AttributeName even for rows from the Attribute table.
            oData = oResource.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Change' union select Distinct Attribute from Attribute WHERE EAModule = 'Change' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each oDataRow In oData.Tables(0).Rows
                AttributesList.Items.Add(New ListItem(oDataRow("AttributeName").ToString, oDataRow("AttributeName").ToString))

            Next

            oData.Dispose()
            oResource = Nothing
        End If

        ' ValuesList holds only a blank entry until an attribute is chosen. The attribute
        ' selection handler then fills it with that attribute's values.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' Index 5 is ChangeID and SortOrder index 0 is Descending, so the default sort is ChangeID
        ' descending. The cookie stores these lists by index, not text, so reordering these Adds
        ' changes what saved cookies select.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("AssignedTo")
            SortBy.Items.Add("AssignedToGroup")
            SortBy.Items.Add("ContactManager")
            SortBy.Items.Add("SLA")
            SortBy.Items.Add("Impact")
            SortBy.Items.Add("ChangeID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Urgency")

            SortBy.SelectedIndex = 5

            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")

            SortOrder.SelectedIndex = 0
        End If

        ' On a postback the saved-search cookie is created, updated or expired, depending on the
        ' Save Search checkbox.
        If IsPostBack Then
            'Find the cookies for this form
            oCookies = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked = True Then
                ' For a new cookie, only non-blank filter values are added, while both sort
                ' indexes are always stored. An Expires of DateTime.MaxValue makes the browser
                ' keep the cookie.
                If oCookies Is Nothing Then
                    oCookie = New HttpCookie("EASrchInfo")
                    If (Not IsNothing(Priority.SelectedItem.Text) And Trim(Priority.SelectedItem.Text) <> "") Then
                        oCookie.Values.Add("Priority", Priority.SelectedItem.Text)
                    End If
                    If (Not IsNothing(AssignedTo.SelectedItem.Text) And Trim(AssignedTo.SelectedItem.Text) <> "") Then
                        oCookie.Values.Add("AssignedTo", AssignedTo.SelectedItem.Text)
                    End If
                    If (Not IsNothing(SDate.Text) And Trim(SDate.Text) <> "") Then
                        oCookie.Values.Add("SDate", SDate.Text)
                    End If
                    If (Not IsNothing(EDate.Text) And Trim(EDate.Text) <> "") Then
                        oCookie.Values.Add("EDate", EDate.Text)
                    End If
                    If (Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "") Then
                        oCookie.Values.Add("ChangeAdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    oCookie.Values.Add("SortBy", SortBy.SelectedIndex)
                    oCookie.Values.Add("SortOrder", SortOrder.SelectedIndex)
                    oCookie.Expires = DateTime.MaxValue
                    Response.Cookies.Add(oCookie)
                Else
                    ' For an existing cookie, a filter now blank is removed rather than left with
                    ' its old value. That way a cleared field is not restored on the next visit.
                    If IsNothing(Priority.SelectedItem.Text) Or Trim(Priority.SelectedItem.Text) = "" Then
                        oCookies.Values.Remove("Priority")
                    Else
                        oCookies.Values.Set("Priority", Priority.SelectedItem.Text)
                    End If
                    If IsNothing(AssignedTo.SelectedItem.Text) Or Trim(AssignedTo.SelectedItem.Text) = "" Then
                        oCookies.Values.Remove("AssignedTo")
                    Else
                        oCookies.Values.Set("AssignedTo", AssignedTo.SelectedItem.Text)
                    End If
                    If IsNothing(SDate.Text) Or Trim(SDate.Text) = "" Then
                        oCookies.Values.Remove("SDate")
                    Else
                        oCookies.Values.Set("SDate", SDate.Text)
                    End If
                    If IsNothing(EDate.Text) Or Trim(EDate.Text) = "" Then
                        oCookies.Values.Remove("EDate")
                    Else
                        oCookies.Values.Set("EDate", EDate.Text)
                    End If
                    If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
                        oCookies.Values.Remove("ChangeAdvCriteria")
                    Else
                        oCookies.Values.Set("ChangeAdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    oCookies.Values.Set("SortBy", SortBy.SelectedIndex)
                    oCookies.Values.Set("SortOrder", SortOrder.SelectedIndex)
                    oCookies.Expires = DateTime.MaxValue
                    ' Set sends the changed cookie back in the response. Without it, the edits to
                    ' the request cookie would never reach the browser.
                    Response.Cookies.Set(oCookies)
                End If
            Else
                ' With the box unchecked, an existing cookie gets an expiry of now, so the browser
                ' discards it. On the next first load no cookie is found and the box stays
                ' unchecked.
                If Not oCookies Is Nothing Then
                    oCookies.Expires = Now()
                    Response.Cookies.Set(oCookies)
                End If
            End If
        Else
            'First time in, Check to see if person was here before
            If Session("GoneOut") = "True" Then
                ' GoneOut "True" restores filters from session values instead of the cookie. When
                ' FindByText finds no matching item it returns Nothing, and IndexOf(Nothing) gives
                ' -1, so the selection is cleared rather than raising an error.
                Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByText(Session("Priority")))
                AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByText(Session("AssignedTo")))
                SDate.Text = Session("SDate")
                EDate.Text = Session("EDate")
                AdvancedSearchCriteria.Text = Session("Advanced")
                ' The session value is converted to Boolean. A missing value converts to False.
                SaveSrchCheckBox.Checked = Session("SaveSrch")
            Else
                'Find the cookies for this form
                oCookie = Request.Cookies("EASrchInfo")
                ' A cookie being present means a search was saved, so the box is checked again. A
                ' missing key returns Nothing, and Trim(Nothing) returns "", so each test safely
                ' skips absent values even though And evaluates both sides.
                If Not oCookie Is Nothing Then
                    SaveSrchCheckBox.Checked = True
                    If Not oCookie.Values("Priority") Is Nothing And Trim(oCookie.Values("Priority")) <> "" Then
                        Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByText(oCookie.Values("Priority")))
                    End If
                    If Not oCookie.Values("AssignedTo") Is Nothing And Trim(oCookie.Values("AssignedTo")) <> "" Then
                        AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByText(oCookie.Values("AssignedTo")))
                    End If
                    If Not oCookie.Values("SDate") Is Nothing And Trim(oCookie.Values("SDate")) <> "" Then
                        SDate.Text = oCookie.Values("SDate")
                    End If
                    If Not oCookie.Values("EDate") Is Nothing And Trim(oCookie.Values("EDate")) <> "" Then
                        EDate.Text = oCookie.Values("EDate")
                    End If
                    If Not oCookie.Values("ChangeAdvCriteria") Is Nothing And Trim(oCookie.Values("ChangeAdvCriteria")) <> "" Then
                        AdvancedSearchCriteria.Text = oCookie.Values("ChangeAdvCriteria")
                    End If
                    ' The string indexes are converted to Integer. Both keys are written whenever
                    ' the cookie is saved, with defaults of 5 and 0 for a first save.
                    SortBy.SelectedIndex = oCookie.Values("SortBy")
                    SortOrder.SelectedIndex = oCookie.Values("SortOrder")
                Else
                    SaveSrchCheckBox.Checked = False
                End If
            End If
        End If

        ' Agents see open changes assigned to them, and other logins see open changes whose
        ' ContactID is their login. Closed and Resolved count as not open. This flag is not reset
        ' here, so the same criteria are stored on every request while it stays "True".
        If Session("OpenChangeRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                sSearchCriteria = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                sSearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            ' The grid is emptied and sent back to page 0. A stored page index is then applied
            ' only if one exists, and the link that sets this flag removes that index first.
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            If Not IsNothing(Session("ChangeSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("ChangeSearchDatagridPage")
            End If
            Session.Remove("gbl_ChangeSearchCriteriaString")
            Session.Add("gbl_ChangeSearchCriteriaString", sSearchCriteria)
            Session.Remove("gbl_ChangeSortByField")
            Session.Add("gbl_ChangeSortByField", "IncidentID")
            Session.Remove("gbl_ChangeSortByOrder")
            Session.Add("gbl_ChangeSortByOrder", "Desc")
        End If

        ' Agents get all open priority 1 changes, while other logins get only their own. Resetting
        ' the flag afterwards makes this a one-time criteria change.
        If Session("ApprovalRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                sSearchCriteria = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                sSearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If

            Session.Remove("gbl_ChangeSearchCriteriaString")
            Session.Add("gbl_ChangeSearchCriteriaString", sSearchCriteria)

            Session.Remove("ApprovalRedirect")
            Session.Add("ApprovalRedirect", "False")
        End If

        ' GoneOut and InitialLoad are reset on every request that gets this far. The
        ' session-restore branch above therefore runs only if something sets GoneOut to "True"
        ' again before the next first load.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        SetLoginView()
        ' These steps repeat the referrer handling at the top of the method with the same inputs,
        ' so LastPage ends with the same value.
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        ' The stored page index is applied before BindData runs, so the grid binds at that page.
        If Not IsNothing(Session("ChangeSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("ChangeSearchDatagridPage")
        End If
        BindData()

        If Not Page.IsPostBack Then
            ' The timestamp is taken only on first load, so postbacks keep the time of the
            ' original visit.
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now())
        End If

        If Not IsNothing(Session("RecordLockChangeID")) Then
            ' The IsNumeric check guards the queries below, which put the ID straight into their
            ' filter strings. Each block counts one kind of related record, and when there are any
            ' it shows the link in bold dark blue with the count and a localized label. For
            ' example, three tasks with Language "English" read "3 " plus the Application value
            ' "English Tasks". A count of zero leaves the link unchanged.
            If IsNumeric(Session("RecordLockChangeID")) Then
                'Worklogs
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Worklogs.ForeColor = Drawing.Color.DarkBlue
                    Worklogs.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        ' Exactly one row picks the singular label key, and any higher count picks
                        ' the plural key.
                        Worklogs.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        Worklogs.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Impacted Areas
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
                    ImpactedAreas.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        ImpactedAreas.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
                    Else
                        ImpactedAreas.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Tasks
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Tasks.ForeColor = Drawing.Color.DarkBlue
                    Tasks.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Tasks.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Task")
                    Else
                        Tasks.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Tasks")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Approvals
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Approvals.ForeColor = Drawing.Color.DarkBlue
                    Approvals.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Approvals.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                    Else
                        Approvals.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Finance
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Finances.ForeColor = Drawing.Color.DarkBlue
                    Finances.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Finances.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                    Else
                        Finances.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Associations
                oResource = CreateObject("BizClass.NET")
                ' Associations are counted in both directions: those where this change is the
                ' source and those where it is the associated item.
                oData = oResource.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Drawing.Color.DarkBlue
                    Associations.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Associations.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                    Else
                        Associations.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                'Attachments
                oResource = CreateObject("BizClass.NET")
                oData = oResource.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = Drawing.Color.DarkBlue
                    Attachments.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                    Else
                        Attachments.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                oResource = CreateObject("BizClass.NET")
                ' Audit rows link to the change through the ID column rather than EAModuleID.
                oData = oResource.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Audit.ForeColor = Drawing.Color.DarkBlue
                    Audit.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Audit.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                    Else
                        Audit.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

                oResource = CreateObject("BizClass.NET")
                ' Attribute rows are counted here, but the link is labeled with the Request Field
                ' keys.
                oData = oResource.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oData.Tables(0).Rows.Count > 0 Then
                    Attributes.ForeColor = Drawing.Color.DarkBlue
                    Attributes.Font.Bold = True

                    If oData.Tables(0).Rows.Count = 1 Then
                        Attributes.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
                    Else
                        Attributes.Text = oData.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
                    End If
                End If
                oData.Dispose()
                oResource = Nothing

            End If
        End If

        Exit Sub
PageError:
        ' Response.Redirect ends the request by raising ThreadAbortException. That exception is
        ' skipped so a normal redirect does not show as an error message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Err.Description
    End Sub


End Class
