Partial Public Class KnownErrorSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load guards access, fills the search lists on first use, and restores or saves the
    ''' search criteria. It then settles the session criteria and sort before PopulateTable runs.
    ''' When Tracing is "False", any failure jumps to ErrorHandlingCode at the end, so every later
    ''' step, including PopulateTable, is skipped for that request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        Dim objBizTalk As Object
        Dim objRecordset As New ADODB.Recordset
        Dim SearchCriteria As String
        Dim MyCookie As HttpCookie
        Dim MyNewCookie As HttpCookie
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlingCode
        End If

        ' Contact logins never see this page and are sent back to their console page before
        ' anything else runs.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""
        ' Request("...") searches the query string, form, cookies and server variables, so
        ' CurrentSession takes the first match for ASP.NET_SessionID.
        CurrentSession = Request("ASP.NET_SessionID")
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            ' Setting Session.LCID changes the culture used for parsing and formatting. The IsDate
            ' checks on SDate and EDate below therefore follow the stored locale; for example,
            ' "13/02/2024" parses under a day-first locale but not under a month-first one.
            Session.LCID = Session("LCID")
        End If
        ' A missing LoggedIn key means the session has expired or never logged in, so the login
        ' page is told it was a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' StillLoggedIn reads the agent's Status from Agents or LDAPLogin. A "Logged Out" status
        ' or no row sends the user to login, except for LDAP-Agent logins, which this check never
        ' redirects.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If
        ' The login is quote-doubled before the permission check, the same way it is before being
        ' embedded in filters elsewhere in this class. Users without Read on Incident are sent to
        ' their console.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not Page.IsPostBack Then
            ' Tooltips are loaded only on the first request, since later postbacks keep the
            ' controls' state.
            Call LoadToolTip()
        End If

        ' Each list is filled only while it is empty, so the lookup runs once and later postbacks
        ' reuse the items kept by the control. Every list starts with a single-space item whose
        ' value trims to "", which the cookie code below treats as no filter.
        If Statusdropdownlist.Items.Count() < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            objRecordset = objBizTalk.getStatusList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Statusdropdownlist.Items.Add(" ")
            ' Sorting the recordset orders the rows before they are walked. The blank item was
            ' added first, so it stays at index 0.
            objRecordset.Sort = "Status Asc"
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                ' Null statuses are skipped, so the list holds only real values after the blank
                ' entry.
                If Not IsDBNull(objRecordset.Fields("Status").Value) Then Statusdropdownlist.Items.Add(objRecordset.Fields("Status").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If
        If Priority.Items.Count() < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            objRecordset = objBizTalk.getPriorityList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Priorities are listed in PriorityID order rather than alphabetically, and null IDs
            ' are skipped.
            objRecordset.Sort = "PriorityID Asc"
            Priority.Items.Add(" ")
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                If Not IsDBNull(objRecordset.Fields("PriorityID").Value) Then Priority.Items.Add(objRecordset.Fields("PriorityID").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If

        If AssignedTo.Items.Count() < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            ' AssignedTo is filled with AgentIDs from getAgents, while the Manager list below
            ' comes from getAgentList.
            objRecordset = objBizTalk.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRecordset.Sort = "AgentID Asc"
            AssignedTo.Items.Add(" ")
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                If Not IsDBNull(objRecordset.Fields("AgentID").Value) Then AssignedTo.Items.Add(objRecordset.Fields("AgentID").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If
        If CompanyDropDown.Items.Count() < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            ' The "1=1" filter places no restriction on the company names returned.
            objRecordset = objBizTalk.getCompanyNameList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRecordset.Sort = "CompanyName Asc"
            CompanyDropDown.Items.Add(" ")
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                If Not IsDBNull(objRecordset.Fields("CompanyName").Value) Then CompanyDropDown.Items.Add(objRecordset.Fields("CompanyName").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If
        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            objBizTalk = CreateObject("EasyAccess.biz")
            ' Impact is loaded only for rows whose EAModule is 'KnownError'. This list is not
            ' among the values GoneOut or the cookie save and restore.
            objRecordset = objBizTalk.eaget("Impact", "Impact", "EAModule='KnownError'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do Until objRecordset.EOF
                Impact.Items.Add(New ListItem(objRecordset.Fields("Impact").Value))
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If
        If Manager.Items.Count < 1 Then
            Manager.Items.Clear()
            Manager.Items.Add(" ")
            objBizTalk = CreateObject("EasyAccess.biz")
            ' The Manager selection is stored as "Contact" in the session by GoneOut, but as
            ' "Manager" in the cookie.
            objRecordset = objBizTalk.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRecordset.Sort = "AgentID Asc"
            If Not objRecordset.EOF Then
                objRecordset.MoveFirst()
                Do While Not objRecordset.EOF
                    Manager.Items.Add(objRecordset.Fields("AgentID").Value)
                    objRecordset.MoveNext()
                Loop
            End If
            objRecordset.Close()
            objBizTalk = Nothing
        End If

        If PreSavedCriteria.Items.Count() < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            ' The saved searches offered are the shared 'Global' ones plus the current agent's
            ' own, with the login quote-doubled inside the filter.
            objRecordset = objBizTalk.EAGet("SearchCriteria", "Criteria", "AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Add(" ")
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                If Not IsDBNull(objRecordset.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(objRecordset.Fields("Criteria").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If

        If AssignToGroup.Items.Count < 1 Then
            objBizTalk = CreateObject("EasyAccess.biz")
            objRecordset = objBizTalk.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRecordset.Sort = "GroupName Asc"
            AssignToGroup.Items.Add(" ")
            If Not objRecordset.EOF Then objRecordset.MoveFirst()
            Do While Not objRecordset.EOF
                If Not IsDBNull(objRecordset.Fields("GroupName").Value) Then AssignToGroup.Items.Add(objRecordset.Fields("GroupName").Value)
                objRecordset.MoveNext()
            Loop
            objRecordset.Close()
            objBizTalk = Nothing
        End If

        ' SortBy and SortOrder positions are saved as indexes, so this item order must stay fixed.
        ' Index 5 is "KnownErrorID" and SortOrder index 0 is "Descending", so a new search
        ' defaults to newest ID first.
        If SortBy.Items.Count() < 1 Then
            SortBy.Items.Add("AssignedTo")
            SortBy.Items.Add("AssignedToGroup")
            SortBy.Items.Add("ContactID")
            SortBy.Items.Add("ContactPhone")
            SortBy.Items.Add("CompanyName")
            SortBy.Items.Add("KnownErrorID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 5
            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Labels are translated only on the first load for non-English users, since postbacks
            ' keep the translated text.
            Call Translate()
        End If

        ' Validation stops the whole load on the first bad field, so no cookie is written and
        ' PopulateTable does not run. For example, an ID of "12a" shows the message and nothing
        ' else happens.
        If KnownErrorID.Text <> "" And Not IsNumeric(KnownErrorID.Text) Then
            ' The message text is looked up in Application state under the language plus the
            ' English text, then emitted as a client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The KB Known Error ID must be numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If SDate.Text <> "" And Not IsDate(SDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If EDate.Text <> "" And Not IsDate(EDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' On postback, the Save Search checkbox decides whether the cookie is created, updated or
        ' expired. First loads read it back instead.
        If IsPostBack Then
            MyCookie = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked = True Then
                If MyCookie Is Nothing Then
                    ' A new cookie gets only non-blank criteria, so a list left on its " " entry
                    ' adds no key. SortBy and SortOrder are always written.
                    MyCookie = New System.Web.HttpCookie("EASrchInfo")
                    With MyCookie
                        If Not IsNothing(KnownErrorID.Text) And Trim(KnownErrorID.Text) <> "" Then .Values.Add("KnownErrorID", KnownErrorID.Text)
                        If Not IsNothing(Priority.SelectedItem.Value) And Trim(Priority.SelectedItem.Value) <> "" Then .Values.Add("Priority", Priority.SelectedItem.Value)
                        If Not IsNothing(AssignedTo.SelectedItem.Value) And Trim(AssignedTo.SelectedItem.Value) <> "" Then .Values.Add("AssignedTo", AssignedTo.SelectedItem.Value)
                        If Not IsNothing(CompanyDropDown.SelectedItem.Value) And Trim(CompanyDropDown.SelectedItem.Value) <> "" Then .Values.Add("Company", CompanyDropDown.SelectedItem.Value)
                        If Not IsNothing(Manager.SelectedItem.Value) And Trim(Manager.SelectedItem.Value) <> "" Then .Values.Add("Manager", Manager.SelectedItem.Value)
                        If Not IsNothing(AssignToGroup.SelectedItem.Value) And Trim(AssignToGroup.SelectedItem.Value) <> "" Then .Values.Add("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                        If Not IsNothing(Statusdropdownlist.SelectedItem.Value) And Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then .Values.Add("Status", Statusdropdownlist.SelectedItem.Value)
                        ' AndAlso is used here because an unselected PreSavedCriteria has no
                        ' SelectedItem. The text, not the value, is saved, matching how it is
                        ' restored.
                        If Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then .Values.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                        If Not IsNothing(SDate.Text) And Trim(SDate.Text) <> "" Then .Values.Add("SDate", SDate.Text)
                        If Not IsNothing(EDate.Text) And Trim(EDate.Text) <> "" Then .Values.Add("EDate", EDate.Text)
                        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then .Values.Add("AdvCriteria", AdvancedSearchCriteria.Text)
                        .Values.Add("SortBy", SortBy.SelectedIndex)
                        .Values.Add("SortOrder", SortOrder.SelectedIndex)
                        ' Date.MaxValue makes the cookie persistent, so it survives browser
                        ' restarts.
                        .Expires = Date.MaxValue
                    End With
                    Response.Cookies.Add(MyCookie)
                Else
                    With MyCookie
                        ' For an existing cookie, each blank field removes its key instead of
                        ' leaving an old value. For example, clearing EDate drops "EDate", so the
                        ' next first load leaves EDate empty.
                        If IsNothing(KnownErrorID.Text) Or Trim(KnownErrorID.Text) = "" Then .Values.Remove("KnownErrorID") Else .Values.Set("KnownErrorID", KnownErrorID.Text)
                        If IsNothing(Priority.SelectedItem.Value) Or Trim(Priority.SelectedItem.Value) = "" Then .Values.Remove("Priority") Else .Values.Set("Priority", Priority.SelectedItem.Value)
                        If IsNothing(AssignedTo.SelectedItem.Value) Or Trim(AssignedTo.SelectedItem.Value) = "" Then .Values.Remove("AssignedTo") Else .Values.Set("AssignedTo", AssignedTo.SelectedItem.Value)
                        If IsNothing(CompanyDropDown.SelectedItem.Value) Or Trim(CompanyDropDown.SelectedItem.Value) = "" Then .Values.Remove("Company") Else .Values.Set("Company", CompanyDropDown.SelectedItem.Value)
                        If IsNothing(Manager.SelectedItem.Value) Or Trim(Manager.SelectedItem.Value) = "" Then .Values.Remove("Manager") Else .Values.Set("Manager", Manager.SelectedItem.Value)
                        If IsNothing(AssignToGroup.SelectedItem.Value) Or Trim(AssignToGroup.SelectedItem.Value) = "" Then .Values.Remove("AssignedToGroup") Else .Values.Set("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                        If IsNothing(Statusdropdownlist.SelectedItem.Value) Or Trim(Statusdropdownlist.SelectedItem.Value) = "" Then .Values.Remove("Status") Else .Values.Set("Status", Statusdropdownlist.SelectedItem.Value)
                        If IsNothing(SDate.Text) Or Trim(SDate.Text) = "" Then .Values.Remove("SDate") Else .Values.Set("SDate", SDate.Text)
                        If IsNothing(EDate.Text) Or Trim(EDate.Text) = "" Then .Values.Remove("EDate") Else .Values.Set("EDate", EDate.Text)
                        If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then .Values.Remove("AdvCriteria") Else .Values.Set("AdvCriteria", AdvancedSearchCriteria.Text)
                        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then .Values.Remove("PreSavedCriteria") Else .Values.Set("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                        .Values.Set("SortBy", SortBy.SelectedIndex)
                        .Values.Set("SortOrder", SortOrder.SelectedIndex)
                        .Expires = Date.MaxValue
                    End With
                    ' Set replaces any cookie already queued in the response under the same name.
                    Response.Cookies.Set(MyCookie)
                End If
            Else
                If Not MyCookie Is Nothing Then
                    ' When Save Search is unchecked, the cookie is expired immediately, so the
                    ' browser discards it and later first loads find no saved search.
                    MyCookie.Expires = Now()
                    Response.Cookies.Set(MyCookie)
                End If
            End If
        Else
            'Session("GoneOut") = "True" if we are "Browsing Back" Then Set the Search Criteria to what happened last time.
            If Session("GoneOut") = "True" Then
                ' The session values written by GoneOut are restored only on a first load while
                ' GoneOut is "True". Keys such as "Sdate" and "SDate" match because session keys
                ' ignore case.
                KnownErrorID.Text = Session("KnownErrorID")
                SelectListValue(Priority, Session("Priority"))
                SelectListValue(AssignedTo, Session("AssignedTo"))
                SelectListValue(CompanyDropDown, Session("Company"))
                SelectListValue(Manager, Session("Contact"))
                SelectListValue(AssignToGroup, Session("AssignToGroup"))
                SelectListValue(Statusdropdownlist, Session("Status"))
                SDate.Text = Session("SDate")
                EDate.Text = Session("EDate")
                AdvancedSearchCriteria.Text = Session("Advanced")
                ' These are list positions, not values, and rely on SortBy and SortOrder keeping
                ' the order filled above.
                SortBy.SelectedIndex = Session("SortBy")
                SortOrder.SelectedIndex = Session("SortOrder")
                SaveSrchCheckBox.Checked = Session("SaveSrch")
                ' If the saved text is not in the list, FindByText returns Nothing and IndexOf
                ' gives -1, which clears the selection.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("PreSavedCriteria")))
            Else
                MyNewCookie = Request.Cookies("EASrchInfo")
                If Not MyNewCookie Is Nothing Then
                    ' Finding the cookie ticks Save Search, so the next postback keeps updating
                    ' the same cookie.
                    SaveSrchCheckBox.Checked = True
                    With MyNewCookie
                        If Not .Values("KnownErrorID") Is Nothing And Trim(.Values("KnownErrorID")) <> "" Then KnownErrorID.Text = .Values("KnownErrorID")
                        If Not .Values("Priority") Is Nothing And Trim(.Values("Priority")) <> "" Then SelectListValue(Priority, .Values("Priority"))
                        If Not .Values("AssignedTo") Is Nothing And Trim(.Values("AssignedTo")) <> "" Then SelectListValue(AssignedTo, .Values("AssignedTo"))
                        If Not .Values("Company") Is Nothing And Trim(.Values("Company")) <> "" Then SelectListValue(CompanyDropDown, .Values("Company"))
                        If Not .Values("Manager") Is Nothing And Trim(.Values("Manager")) <> "" Then SelectListValue(Manager, .Values("Manager"))
                        If Not .Values("AssignedToGroup") Is Nothing And Trim(.Values("AssignedToGroup")) <> "" Then SelectListValue(AssignToGroup, .Values("AssignedToGroup"))
                        If Not .Values("Status") Is Nothing And Trim(.Values("Status")) <> "" Then SelectListValue(Statusdropdownlist, .Values("Status"))
                        If Not .Values("SDate") Is Nothing And Trim(.Values("SDate")) <> "" Then SDate.Text = .Values("SDate")
                        If Not .Values("EDate") Is Nothing And Trim(.Values("EDate")) <> "" Then EDate.Text = .Values("EDate")
                        If Not .Values("AdvCriteria") Is Nothing And Trim(.Values("AdvCriteria")) <> "" Then AdvancedSearchCriteria.Text = .Values("AdvCriteria")
                        If Not .Values("PreSavedCriteria") Is Nothing And Trim(.Values("PreSavedCriteria")) <> "" Then PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(.Values("PreSavedCriteria")))
                        ' The cookie stores the indexes as strings, and they are converted back to
                        ' integers on assignment.
                        SortBy.SelectedIndex = .Values("SortBy")
                        SortOrder.SelectedIndex = .Values("SortOrder")
                    End With
                Else
                    SaveSrchCheckBox.Checked = False
                End If
            End If
        End If
        ' While OpenKnownErrorRedirect is "True", every load rebuilds the open-items criteria.
        ' Agents match AssignedTo against their login, and others match ContactID. Closed and
        ' Resolved rows are excluded.
        If Session("OpenKnownErrorRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SearchCriteria = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                'Contact
                SearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            ' The grid is unbound and reset to page 0 before a stored page number is applied.
            ' LinkButton2_Click removes that key, so the list reached from that link starts on
            ' page 0.
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            If Not IsNothing(Session("KnownErrorSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("KnownErrorSearchDatagridPage")
            End If
            ' Priority1Redirect is set to "False" so the Priority 1 block below does not also run
            ' and overwrite these criteria.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
            Session.Remove("gbl_KnownErrorSearchCriteriaString")
            ' The criteria, sort field and sort order are kept in session and are set before
            ' PopulateTable is called.
            Session.Add("gbl_KnownErrorSearchCriteriaString", SearchCriteria)
            Session.Remove("gbl_KnownErrorSortByField")
            Session.Add("gbl_KnownErrorSortByField", "KnownErrorID")
            Session.Remove("gbl_KnownErrorSortByOrder")
            Session.Add("gbl_KnownErrorSortByOrder", "Desc")
        End If
        ' Agents see every open Priority 1 item, while other logins see only their own open
        ' Priority 1 items by ContactID.
        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SearchCriteria = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                'Contact
                SearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            If Not IsNothing(Session("KnownErrorSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("KnownErrorSearchDatagridPage")
            End If
            ' OpenKnownErrorRedirect is set to "False" so the two modes stay mutually exclusive on
            ' later loads.
            Session.Remove("OpenKnownErrorRedirect")
            Session.Add("OpenKnownErrorRedirect", "False")
            Session.Remove("gbl_KnownErrorSearchCriteriaString")
            Session.Add("gbl_KnownErrorSearchCriteriaString", SearchCriteria)
            Session.Remove("gbl_KnownErrorSortByField")
            Session.Add("gbl_KnownErrorSortByField", "KnownErrorID")
            Session.Remove("gbl_KnownErrorSortByOrder")
            Session.Add("gbl_KnownErrorSortByOrder", "Desc")
        End If

        ' GoneOut is cleared on every completed load, so criteria are restored from the session
        ' only on the first load after GoneOut was called.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' With no criteria yet in session, "1=2" matches no rows, so the grid starts empty until a
        ' search is run.
        If IsNothing(Session("gbl_KnownErrorSearchCriteriaString")) Then
            Session.Remove("gbl_KnownErrorSearchCriteriaString")
            Session.Add("gbl_KnownErrorSearchCriteriaString", "1=2")
            Session.Remove("gbl_KnownErrorSortByField")
            Session.Add("gbl_KnownErrorSortByField", "KnownErrorID")
            Session.Remove("gbl_KnownErrorSortByOrder")
            Session.Add("gbl_KnownErrorSortByOrder", "Desc")
        End If
        Call PopulateTable()

        If Not Page.IsPostBack Then
            Session.Remove("KnownErrorSearchResultsTimestamp")
            ' The results timestamp is taken only on the first load, not on postbacks such as
            ' paging or sorting.
            Session.Add("KnownErrorSearchResultsTimestamp", Now())
        End If

        SetLoginView()
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            ' LastPage is removed and then set from the referrer only if there is one, so a direct
            ' visit leaves it empty.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If
' This is the error-trap target, so a failure anywhere above simply ends the load without a
' message.
ErrorHandlingCode:
    End Sub

    ''' <summary>
    ''' SelectListValue selects the item whose value matches the text of Value. If no item matches,
    ''' the current selection is left unchanged; for example, a stored Priority of "7" that is no
    ''' longer in the list keeps the blank entry.
    ''' </summary>
    Private Sub SelectListValue(ByVal List As ListControl, ByVal Value As Object)
        Dim Item As ListItem = List.Items.FindByValue(CStr(Value))
        If Not Item Is Nothing Then List.SelectedIndex = List.Items.IndexOf(Item)
    End Sub

End Class
