Imports System.Web
Imports System.Web.UI

Partial Public Class PreDefinedServiceRequestSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request in a fixed order: it checks the login, fills any empty lists, then
    ''' saves or restores the search fields. Next it stores the grid's search criteria in session
    ''' and calls PopulateTable after those keys are set. SetLoginView and the read-permission check
    ''' come last.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' This works only when Tracing is exactly "False". Any error then jumps to L0, so the
            ' rest of the load is skipped without a message.
            On Error GoTo L0
        End If
        ' Contact and LDAP-Contact logins never use this page. They are sent to whatever page the
        ' ConsolePage session value names.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ErrorMessage.Text = ""
        ' Request's default indexer looks in the query string, form, cookies and server variables
        ' in turn, so the session cookie value is found here.
        CurrentSession = Request("ASP.NET_SessionID")
        ' A stored LCID of 0 is skipped and the session keeps its current locale. Any other stored
        ' value sets the culture used for dates and numbers in this session.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If
        ' A missing LoggedIn value sends the user to log in again. The query flag tells Login.aspx
        ' that the session timed out.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' StillLoggedIn checks Agents first and then LDAPLogin. Even when it returns False, an
        ' LDAP-Agent login stays on the page.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' Tooltips are assigned only on the first request, and only for English, by LoadToolTip.
        If Page.IsPostBack = False Then
            LoadToolTip()
        End If

        Dim objBizServer
        Dim RS As New ADODB.Recordset
        ' Unlike the tooltips in LoadToolTip, this one is set on every request and in English
        ' whatever the Language value is.
        StatusDropDownList.ToolTip = "Please select the Status"
        Dim SqlCriteriaString As String

        ' Each list below is filled only while it is empty, so it is queried once and kept across
        ' postbacks. Statuses for Incident, Change and Requisition are appended one after another.
        ' Each group starts with its own blank item, so the list ends with three blank entries.
        If StatusDropDownList.Items.Count < 1 Then
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getStatusList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            StatusDropDownList.Items.Add(" ")
            ' MoveFirst is called only when a row exists. On an empty recordset EOF is already
            ' true, and the loop adds nothing after the blank item.
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                ' Null statuses are skipped, so no empty entry appears apart from the blank
                ' separators.
                If IsDBNull(RS.Fields("Status").Value) = False Then
                    StatusDropDownList.Items.Add(RS.Fields("Status").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
            ' A fresh business object is created for each query after the previous one is
            ' released.
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getStatusList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            StatusDropDownList.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("Status").Value) = False Then
                    StatusDropDownList.Items.Add(RS.Fields("Status").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            StatusDropDownList.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("Status").Value) = False Then
                    StatusDropDownList.Items.Add(RS.Fields("Status").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If
        ' Priority holds the PriorityID values, with a blank first item for "any priority".
        If Priority.Items.Count < 1 Then
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getPriorityList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Priority.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("PriorityID").Value) = False Then
                    Priority.Items.Add(RS.Fields("PriorityID").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If
        If AssignedTo.Items.Count < 1 Then
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The agent recordset is sorted by AgentID before it is read, so the dropdown lists
            ' agents in ascending ID order.
            RS.Sort = "AgentID Asc"
            AssignedTo.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("AgentID").Value) = False Then
                    AssignedTo.Items.Add(RS.Fields("AgentID").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If
        ' Saved criteria include the ones owned by 'Global' plus the current login's own, for the
        ' Incident module only, up to 999 rows. The login ID is quote-escaped, so o'neil becomes
        ' AgentID = 'o''neil'.
        If PreSavedCriteria.Items.Count < 1 Then
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.EAGet("SearchCriteria", "Criteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And " & "EAModule = " & "'Incident'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("Criteria").Value) = False Then
                    PreSavedCriteria.Items.Add(RS.Fields("Criteria").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If
        If AssignToGroup.Items.Count < 1 Then
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Group names are sorted ascending on the recordset before the list is filled.
            RS.Sort = "GroupName Asc"
            AssignToGroup.Items.Add(" ")
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                If IsDBNull(RS.Fields("GroupName").Value) = False Then
                    AssignToGroup.Items.Add(RS.Fields("GroupName").Value)
                End If
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If
        ' Attribute names come from both PreDefinedAttribute and Attribute. UNION removes
        ' duplicates, so a name found in both tables appears once. The combined column takes the
        ' name AttributeName from the first SELECT, which is why that field is read below.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Incident' union select Distinct Attribute from Attribute WHERE EAModule = 'Incident'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = False Then
                RS.MoveFirst()
                While RS.EOF <> True
                    ' Each item uses the attribute name as both its text and its value.
                    AttributesList.Items.Add(New WebControls.ListItem(RS.Fields("AttributeName").Value, RS.Fields("AttributeName").Value))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            objBizServer = Nothing
        End If
        ' ValuesList starts with a single empty item. Unlike the other lists, it is not filled
        ' from the business layer here.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
        ' Products come from categorizations whose module is Incident, Change, empty or null. The
        ' "Group by Product" appended to the filter returns one row per product, up to 9999 rows.
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            objBizServer = CreateObject("EasyAccess.biz")
            RS = objBizServer.EAGet("Categorizations", "Product", "EAModule='Incident' or EAModule = 'Change' or EAModule = '' or EAModule is Null  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = False Then
                RS.MoveFirst()
            End If
            While RS.EOF <> True
                Product.Items.Add(RS.Fields("Product").Value)
                RS.MoveNext()
            End While
            RS.Close()
            objBizServer = Nothing
        End If

        ' On a postback the checkbox decides what happens to the EASrchInfo cookie. If it is
        ' checked, the cookie is created or updated. If it is unchecked, an existing cookie is
        ' expired.
        If IsPostBack Then
            Dim loginCookie As HttpCookie
            loginCookie = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked Then
                If loginCookie Is Nothing Then
                    ' Only fields with non-blank values are written to a new cookie. Expires at
                    ' DateTime.MaxValue keeps it across browser sessions.
                    loginCookie = New HttpCookie("EASrchInfo")
                    If Not IsNothing(IncidentID.Text) And Trim(IncidentID.Text) <> "" Then
                        loginCookie.Values.Add("IncidentID", IncidentID.Text)
                    End If
                    ' A dropdown that has items always has a selected item. Choosing the blank
                    ' first item gives " ", which trims to "" and is not stored.
                    If Not IsNothing(Priority.SelectedItem.Value) And Trim(Priority.SelectedItem.Value) <> "" Then
                        loginCookie.Values.Add("Priority", Priority.SelectedItem.Value)
                    End If
                    If Not IsNothing(AssignedTo.SelectedItem.Value) And Trim(AssignedTo.SelectedItem.Value) <> "" Then
                        loginCookie.Values.Add("AssignedTo", AssignedTo.SelectedItem.Value)
                    End If
                    If Not IsNothing(AssignToGroup.SelectedItem.Value) And Trim(AssignToGroup.SelectedItem.Value) <> "" Then
                        loginCookie.Values.Add("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                    End If
                    If Not IsNothing(StatusDropDownList.SelectedItem.Value) And Trim(StatusDropDownList.SelectedItem.Value) <> "" Then
                        loginCookie.Values.Add("Status", StatusDropDownList.SelectedItem.Value)
                    End If
                    ' PreSavedCriteria is stored by its text, and AndAlso avoids reading Text when
                    ' nothing is selected.
                    If Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                        loginCookie.Values.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                    End If
                    If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
                        loginCookie.Values.Add("AdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    loginCookie.Expires = DateTime.MaxValue
                    Response.Cookies.Add(loginCookie)
                Else
                    ' For an existing cookie, each key is set when its field has a value and
                    ' removed when it is blank. Clearing a field on the page therefore clears it
                    ' from the cookie as well.
                    If IsNothing(IncidentID.Text) Or Trim(IncidentID.Text) = "" Then
                        loginCookie.Values.Remove("IncidentID")
                    Else
                        loginCookie.Values.Set("IncidentID", IncidentID.Text)
                    End If
                    If IsNothing(Priority.SelectedItem.Value) Or Trim(Priority.SelectedItem.Value) = "" Then
                        loginCookie.Values.Remove("Priority")
                    Else
                        loginCookie.Values.Set("Priority", Priority.SelectedItem.Value)
                    End If
                    If IsNothing(AssignedTo.SelectedItem.Value) Or Trim(AssignedTo.SelectedItem.Value) = "" Then
                        loginCookie.Values.Remove("AssignedTo")
                    Else
                        loginCookie.Values.Set("AssignedTo", AssignedTo.SelectedItem.Value)
                    End If
                    If IsNothing(AssignToGroup.SelectedItem.Value) Or Trim(AssignToGroup.SelectedItem.Value) = "" Then
                        loginCookie.Values.Remove("AssignedToGroup")
                    Else
                        loginCookie.Values.Set("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                    End If
                    If IsNothing(StatusDropDownList.SelectedItem.Value) Or Trim(StatusDropDownList.SelectedItem.Value) = "" Then
                        loginCookie.Values.Remove("Status")
                    Else
                        loginCookie.Values.Set("Status", StatusDropDownList.SelectedItem.Value)
                    End If
                    If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
                        loginCookie.Values.Remove("AdvCriteria")
                    Else
                        loginCookie.Values.Set("AdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                        loginCookie.Values.Remove("PreSavedCriteria")
                    Else
                        loginCookie.Values.Set("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                    End If
                    loginCookie.Expires = DateTime.MaxValue
                    ' Set replaces any cookie of the same name already in the response instead of
                    ' adding a second one.
                    Response.Cookies.Set(loginCookie)
                End If
            Else
                If (Not loginCookie Is Nothing) Then
                    ' An expiry of the current time makes the browser discard the stored search
                    ' when saving is turned off.
                    loginCookie.Expires = Now
                    Response.Cookies.Set(loginCookie)
                End If
            End If
        ElseIf Session("GoneOut") = "True" Then
            ' When GoneOut is "True", the fields are restored from session values instead of the
            ' cookie. A value no longer in a list gives an IndexOf of -1, which clears that list's
            ' selection. The group uses the session key AssignToGroup, while the cookie uses
            ' AssignedToGroup.
            IncidentID.Text = Session("IncidentID")
            Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
            AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(Session("AssignedTo")))
            AssignToGroup.SelectedIndex = AssignToGroup.Items.IndexOf(AssignToGroup.Items.FindByValue(Session("AssignToGroup")))
            StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(Session("Status")))
            AdvancedSearchCriteria.Text = Session("Advanced")
            ' The grid returns to the page it showed before GoneOut was set.
            DataGrid1.CurrentPageIndex = Session("PreDefinedServiceRequestSearchDatagridPage")
        Else
            ' On a first request without GoneOut, the saved cookie alone decides whether the
            ' checkbox starts ticked.
            Dim loginCookie As HttpCookie
            loginCookie = Request.Cookies("EASrchInfo")
            If Not loginCookie Is Nothing Then
                SaveSrchCheckBox.Checked = True
                ' Each stored key refills its field only when present and non-blank. For example,
                ' a cookie holding Priority=2 selects the list item whose value is "2".
                If (Not loginCookie.Values("IncidentID") Is Nothing) And Trim(loginCookie.Values("IncidentID")) <> "" Then
                    IncidentID.Text = loginCookie.Values("IncidentID")
                End If
                If (Not loginCookie.Values("Priority") Is Nothing) And Trim(loginCookie.Values("Priority")) <> "" Then
                    Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(loginCookie.Values("Priority")))
                End If
                If (Not loginCookie.Values("AssignedTo") Is Nothing) And Trim(loginCookie.Values("AssignedTo")) <> "" Then
                    AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(loginCookie.Values("AssignedTo")))
                End If
                If (Not loginCookie.Values("AssignedToGroup") Is Nothing) And Trim(loginCookie.Values("AssignedToGroup")) <> "" Then
                    AssignToGroup.SelectedIndex = AssignToGroup.Items.IndexOf(AssignToGroup.Items.FindByValue(loginCookie.Values("AssignedToGroup")))
                End If
                If (Not loginCookie.Values("Status") Is Nothing) And Trim(loginCookie.Values("Status")) <> "" Then
                    StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(loginCookie.Values("Status")))
                End If
                If (Not loginCookie.Values("AdvCriteria") Is Nothing) And Trim(loginCookie.Values("AdvCriteria")) <> "" Then
                    AdvancedSearchCriteria.Text = loginCookie.Values("AdvCriteria")
                End If
                If (Not loginCookie.Values("PreSavedCriteria") Is Nothing) And Trim(loginCookie.Values("PreSavedCriteria")) <> "" Then
                    ' PreSavedCriteria is matched by item text, unlike the other lists, which are
                    ' matched by value, because its text was stored.
                    PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(loginCookie.Values("PreSavedCriteria")))
                End If
            Else
                SaveSrchCheckBox.Checked = False
            End If
        End If

        ' For "My Open Incidents", an agent sees incidents assigned to them, and any other login
        ' type sees incidents where it is the contact. Closed and Resolved incidents are excluded
        ' in both cases. For login jdoe as an agent, the criteria become AssignedTo = 'jdoe' And
        ' (Status <> 'Closed' and Status <> 'Resolved').
        If Session("OpenIncidentRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SqlCriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                SqlCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            ' Binding to Nothing empties the grid and resets it to page 0, then a stored page
            ' index is put back if one exists.
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            If Not IsNothing(Session("PreDefinedServiceRequestSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("PreDefinedServiceRequestSearchDatagridPage")
            End If
            Session.Remove("Priority1Redirect")
            ' Setting Priority1Redirect to "False" keeps the block below from overwriting these
            ' criteria in the same request.
            Session.Add("Priority1Redirect", "False")
            Session.Remove("gbl_IncidentIncidentSearchCriteriaString")
            Session.Add("gbl_IncidentSearchCriteriaString", SqlCriteriaString)
            Session.Remove("gbl_IncidentSortByField")
            Session.Add("gbl_IncidentSortByField", "IncidentID")
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If
        ' Agents get every open priority-1 incident, not only their own. Other logins are also
        ' limited to incidents where they are the contact.
        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SqlCriteriaString = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                SqlCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            If Not IsNothing(Session("PreDefinedServiceRequestSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = Session("PreDefinedServiceRequestSearchDatagridPage")
            End If
            Session.Remove("OpenIncidentRedirect")
            ' This mirrors the block above: OpenIncidentRedirect is set to "False", and results
            ' are sorted by IncidentID descending.
            Session.Add("OpenIncidentRedirect", "False")
            Session.Remove("gbl_IncidentSearchCriteriaString")
            Session.Add("gbl_IncidentSearchCriteriaString", SqlCriteriaString)
            Session.Remove("gbl_IncidentSortByField")
            Session.Add("gbl_IncidentSortByField", "IncidentID")
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If
        Session.Remove("GoneOut")
        ' GoneOut is reset on every load, so the session restore above happens only on the first
        ' load after it was set to "True".
        Session.Add("GoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        ' When no criteria exist yet, "1=2" is stored. It is never true, so the search returns no
        ' rows until the user chooses criteria.
        If IsNothing(Session("gbl_IncidentSearchCriteriaString")) Then
            Session.Remove("gbl_IncidentSearchCriteriaString")
            Session.Add("gbl_IncidentSearchCriteriaString", "1=2")
            Session.Remove("gbl_IncidentSortByField")
            Session.Add("gbl_IncidentSortByField", "IncidentID")
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If

        ' PopulateTable is called only after the criteria and sort keys are stored in session.
        PopulateTable()

        If Page.IsPostBack = False Then
            ' The results timestamp is refreshed only on a first request, not on postbacks.
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now)

        End If
        SetLoginView()

        ' LastPage records the referring URL only on a first request, so a postback does not
        ' replace it.
        If Page.IsPostBack = False And IsNothing(Request.UrlReferrer) = False Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        ' Without Read permission on Incident, the error label holds a VBScript MsgBox. Its text
        ' is the translated message and its title comes from MsgBoxTitle, and it shows when the
        ' page renders.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' English keeps its markup captions. Other languages are translated only on the first
            ' request and only when the read check passed.
            If Session("Language") <> "English" And Not Page.IsPostBack Then
                Translate()
            End If
        End If
L0:
    End Sub

End Class
