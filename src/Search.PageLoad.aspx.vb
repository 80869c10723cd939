' Builds the incident search page on each request: it turns away contact logins and expired
' sessions, then fills the filter dropdowns from the database only while they are still empty. On
' a postback it writes the current filter choices into the persistent "EASrchInfo" cookie or
' expires that cookie, depending on SaveSrchCheckBox. On a first load it restores the choices from
' session values (after a return to the page) or from that cookie. Redirect flags in session then
' pick a canned where clause and sort order, which are placed in session before PopulateTable
' runs. Translation and admin-only buttons are handled last, and only when the user may read
' incidents.
Option Strict Off
Imports System.Collections.Generic
Imports System.Reflection.Assembly
Imports ADODB
Imports System.data.sqlclient
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class Search
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on first loads and postbacks alike, and its order matters: the lists must be filled
    ''' before selections are restored or saved, and the session where clause must be settled before
    ''' PopulateTable is called.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reused as the loop variable for every DataSet walked below.
        Dim Inp_Row As DataRow
        '###########################################################################
        'This is used to keep people that shouldn't be in here out.
        If Session("Tracing") = "False" Then
            ' When Session("Tracing") holds the string "False", any runtime error jumps to GetOut
            ' at the end and the rest of the load is abandoned without a message. With any other
            ' value, errors are raised normally.
            On Error GoTo GetOut
        End If
        ' Contact logins, plain or LDAP, are sent to the page named in Session("ConsolePage"), and
        ' a one-argument Response.Redirect ends the response, so none of the code below runs for
        ' them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        '##########################################################################
        CurrentSession = Request.Item("ASP.NET_SessionID")
        ' Only a stored nonzero LCID is applied, so culture-dependent parsing and formatting (such
        ' as the SDate and EDate text) follows the user's setting. A missing or zero value leaves
        ' the session culture unchanged.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If
        ' A missing LoggedIn value is treated as an expired session, and the login page is told so
        ' through the SessionTimeout query flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Tooltips are loaded only on the first request of a visit to the page.
        If Not Page.IsPostBack Then
            LoadToolTip()
        End If
        Statusdropdownlist.ToolTip = "Please select the Status"
        ' Each list below is filled only while it has no items, so a list that already came back
        ' with its items on a postback is not queried again. Most lists start with a blank entry,
        ' which is selected by default and stands for "no filter" when the choices are saved to
        ' the cookie.
        If Statusdropdownlist.Items.Count < 1 Then
            Statusdropdownlist.Items.Add("")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' Statuses come from the Incident module. Each row's Status becomes both the text and
            ' the value of an item, because Items.Add(String) uses the string for both.
            ds = TempObj.EAGet("Status", "Status", "EAModule='Incident'", 9999, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                Statusdropdownlist.Items.Add(Inp_Row("Status").ToString)
            Next
            ' The DataSet is disposed and the late-bound COM reference is dropped before the next
            ' list creates its own object.
            ds.Dispose()
            TempObj = Nothing
        End If
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' Priorities are listed by PriorityID in ascending order, and the ID itself is the
            ' text shown.
            ds = TempObj.EAGet("Priority", "PriorityID", "EAModule='Incident'", 9999, "PriorityID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                Priority.Items.Add(Inp_Row("PriorityID").ToString)
            Next
            ds.Dispose()
            TempObj = Nothing
        End If
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add("")
            ' Admins, and users with "Global View" on Incident, see every agent; everyone else
            ' sees only agents who share a group with them. Or is not short-circuit, so
            ' CheckPermissions runs even for admins. The login ID has its single quotes doubled
            ' before it is used, so a'b becomes a''b.
            If Session("IsAdmin") = True Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Incident") Then
                Dim TempObj As Object
                TempObj = CreateObject("BizClass.NET")
                Dim ds As DataSet
                ds = TempObj.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each Inp_Row In ds.Tables(0).Rows
                    AssignedTo.Items.Add(Inp_Row("AgentID").ToString)
                Next
                ds.Dispose()
                TempObj = Nothing
            Else
                Dim TempObj As Object
                TempObj = CreateObject("BizClass.NET")
                Dim ds As DataSet
                ' The subquery returns the user's own groups, and the outer query returns every
                ' member of those groups, including the user. Distinct keeps an agent who shares
                ' several groups from appearing twice. A user in no group gets only the blank
                ' entry.
                ds = TempObj.EASelect("Select Distinct AgentID From GroupMembers Where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each Inp_Row In ds.Tables(0).Rows
                    AssignedTo.Items.Add(Inp_Row("AgentID").ToString)
                Next
                ds.Dispose()
                TempObj = Nothing
            End If
        End If
        If CompanyDropDown.Items.Count < 1 Then
            CompanyDropDown.Items.Add("")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' Every company is listed by name, in ascending order.
            ds = TempObj.EAGet("Company", "CompanyName", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                CompanyDropDown.Items.Add(Inp_Row("CompanyName").ToString)
            Next
            ds.Dispose()
            TempObj = Nothing
        End If
        If ContactName.Items.Count < 1 Then
            ContactName.Items.Add("")
            ' The LDAP server names are compared case-insensitively after trimming. When both
            ' names match and ContactViaLDAP is "Enabled", names are taken from distinct first and
            ' last name pairs already recorded on incidents. Otherwise they come from the Contact
            ' table. Both branches are capped by Session("MaxRows").
            If UCase(Trim(Session("LDAPServer"))) = UCase(Trim(Session("LDAPAuthenticationServer"))) And Session("ContactViaLDAP") = "Enabled" Then
                Dim TempObj As Object
                TempObj = CreateObject("BizClass.NET")
                Dim ds As DataSet
                ds = TempObj.EAGet("Incident", "FirstName, LastName", "IncidentID > 0 Group by FirstName, LastName ", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each Inp_Row In ds.Tables(0).Rows
                    ' The item value is "First Last" joined by one space, so any later FindByValue
                    ' on this list must supply that same combined string.
                    ContactName.Items.Add(Inp_Row("FirstName").ToString & " " & Inp_Row("LastName").ToString)
                Next
                ds.Dispose()
                TempObj = Nothing
            Else
                Dim TempObj As Object
                TempObj = CreateObject("BizClass.NET")
                Dim ds As DataSet
                ds = TempObj.EAGet("Contact", "FirstName, LastName", "1=1", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each Inp_Row In ds.Tables(0).Rows
                    ContactName.Items.Add(Inp_Row("FirstName").ToString & " " & Inp_Row("LastName").ToString)
                Next
                ds.Dispose()
                TempObj = Nothing
            End If
        End If
        If AssignToGroup.Items.Count < 1 Then
            AssignToGroup.Items.Add("")
            ' Admins and Global View users get every active group through the DataSet path. Other
            ' users get their own group list through an ADODB Recordset from a second COM object.
            If Session("IsAdmin") = True Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Incident") Then
                Dim TempObj As Object
                TempObj = CreateObject("BizClass.NET")
                Dim ds As DataSet
                ds = TempObj.EAGet("Groups", "GroupName", "GroupStatus = 'Active'", Session("MaxRows"), "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each Inp_Row In ds.Tables(0).Rows
                    AssignToGroup.Items.Add(Inp_Row("GroupName").ToString)
                Next
                ds.Dispose()
                TempObj = Nothing
            Else
                Dim RS As New Recordset
                Dim IDValue As String
                IDValue = Replace(Session("LoginID"), "'", "''")
                Dim TempObj As Object
                TempObj = CreateObject("EasyAccess.biz")
                RS = TempObj.getAgentGroupList(IDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The EOF check skips the loop when the recordset is empty. MoveFirst then starts
                ' the walk from the first row.
                If Not RS.EOF Then
                    RS.MoveFirst()
                    Do While Not RS.EOF
                        AssignToGroup.Items.Add(RS.Fields("GroupName").Value)
                        RS.MoveNext()
                    Loop
                End If
                ' The recordset is closed even when it had no rows.
                RS.Close()
                TempObj = Nothing
            End If
        End If
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Add(" ")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' UNION merges the predefined and the ad-hoc attribute names for Incident and removes
            ' duplicates across both tables. The ORDER BY sorts the combined result, and both text
            ' and value are set explicitly from the first column's name.
            ds = TempObj.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Incident' union select Distinct Attribute from Attribute WHERE EAModule = 'Incident'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                AttributesList.Items.Add(New ListItem(Inp_Row("AttributeName").ToString, Inp_Row("AttributeName").ToString))
            Next
            ds.Dispose()
            TempObj = Nothing
        End If
        If ValuesList.Items.Count < 1 Then
            ' This list gets only its blank entry here.
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' The products include categorizations for Incident and those with an empty or null
            ' module. Grouping by Product lists each product once.
            ds = TempObj.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                Product.Items.Add(Inp_Row("Product").ToString)
            Next
            ds.Dispose()
            TempObj = Nothing
        End If
        If PreSavedCriteria.Items.Count < 1 Then
            PreSavedCriteria.Items.Add("")
            Dim TempObj As Object
            TempObj = CreateObject("BizClass.NET")
            Dim ds As DataSet
            ' The saved criteria are the ones stored under AgentID 'Global' plus the user's own,
            ' capped at 999 rows.
            ds = TempObj.EAGet("SearchCriteria", "Criteria", "AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Inp_Row In ds.Tables(0).Rows
                PreSavedCriteria.Items.Add(Inp_Row("Criteria").ToString)
            Next
            ds.Dispose()
            TempObj = Nothing
        End If

   

        ' On a postback, the checkbox decides what happens to the cookie. Checked creates or
        ' updates it with the current filters; unchecked expires any existing cookie.
        If IsPostBack Then
            Dim cookie As HttpCookie
            cookie = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked = True Then
                If cookie Is Nothing Then
                    ' A new cookie stores only the fields that are not blank after trimming. VB's
                    ' Trim returns "" for Nothing, so the non-short-circuit And does not fail on a
                    ' null string.
                    cookie = New HttpCookie("EASrchInfo")
                    If (Not IsNothing(IncidentID.Text) And Trim(IncidentID.Text) <> "") = True Then
                    End If
                    If (Not IsNothing(Priority.SelectedItem.Value) And Trim(Priority.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("Priority", Priority.SelectedItem.Value)
                    End If
                    If (Not IsNothing(AssignedTo.SelectedItem.Value) And Trim(AssignedTo.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("AssignedTo", AssignedTo.SelectedItem.Value)
                    End If
                    If (Not IsNothing(CompanyDropDown.SelectedItem.Value) And Trim(CompanyDropDown.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("Company", CompanyDropDown.SelectedItem.Value)
                    End If
                    If (Not IsNothing(ContactName.SelectedItem.Value) And Trim(ContactName.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("ContactName", ContactName.SelectedItem.Value)
                    End If
                    If (Not IsNothing(AssignToGroup.SelectedItem.Value) And Trim(AssignToGroup.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                    End If
                    If (Not IsNothing(Statusdropdownlist.SelectedItem.Value) And Trim(Statusdropdownlist.SelectedItem.Value) <> "") = True Then
                        cookie.Values.Add("Status", Statusdropdownlist.SelectedItem.Value)
                    End If
                    ' The saved criterion is stored by its Text, and AndAlso skips the Text read
                    ' when nothing is selected.
                    If (Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "") = True Then
                        cookie.Values.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                    End If
                    If (Not IsNothing(SDate.Text) And Trim(SDate.Text) <> "") = True Then
                        cookie.Values.Add("SDate", SDate.Text)
                    End If
                    If (Not IsNothing(EDate.Text) And Trim(EDate.Text) <> "") = True Then
                        cookie.Values.Add("EDate", EDate.Text)
                    End If
                    If (Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "") = True Then
                        cookie.Values.Add("AdvCriteria", AdvancedSearchCriteria.Text)
                    End If

                    ' DateTime.MaxValue turns this into a persistent cookie that the browser keeps
                    ' between sessions.
                    cookie.Expires = DateTime.MaxValue
                    Response.Cookies.Add(cookie)
                Else
                    ' An existing cookie is updated field by field: non-blank fields are Set
                    ' (overwritten) and blank ones are Removed. Clearing a field on the form
                    ' therefore also drops it from the cookie, instead of leaving the old value
                    ' behind.
                    If IsNothing(IncidentID.Text) Or Trim(IncidentID.Text) = "" Then
                        cookie.Values.Remove("IncidentID")
                    Else
                        cookie.Values.Set("IncidentID", IncidentID.Text)
                    End If
                    If IsNothing(Priority.SelectedItem.Value) Or Trim(Priority.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("Priority")
                    Else
                        cookie.Values.Set("Priority", Priority.SelectedItem.Value)
                    End If
                    If IsNothing(AssignedTo.SelectedItem.Value) Or Trim(AssignedTo.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("AssignedTo")
                    Else
                        cookie.Values.Set("AssignedTo", AssignedTo.SelectedItem.Value)
                    End If
                    If IsNothing(CompanyDropDown.SelectedItem.Value) Or Trim(CompanyDropDown.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("Company")
                    Else
                        cookie.Values.Set("Company", CompanyDropDown.SelectedItem.Value)
                    End If
                    If IsNothing(ContactName.SelectedItem.Value) Or Trim(ContactName.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("ContactName")
                    Else
                        cookie.Values.Set("ContactName", ContactName.SelectedItem.Value)
                    End If
                    If IsNothing(AssignToGroup.SelectedItem.Value) Or Trim(AssignToGroup.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("AssignedToGroup")
                    Else
                        cookie.Values.Set("AssignedToGroup", AssignToGroup.SelectedItem.Value)
                    End If
                    If IsNothing(Statusdropdownlist.SelectedItem.Value) Or Trim(Statusdropdownlist.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("Status")
                    Else
                        cookie.Values.Set("Status", Statusdropdownlist.SelectedItem.Value)
                    End If
                    If IsNothing(SDate.Text) Or Trim(SDate.Text) = "" Then
                        cookie.Values.Remove("SDate")
                    Else
                        cookie.Values.Set("SDate", SDate.Text)
                    End If
                    If IsNothing(EDate.Text) Or Trim(EDate.Text) = "" Then
                        cookie.Values.Remove("EDate")
                    Else
                        cookie.Values.Set("EDate", EDate.Text)
                    End If
                    If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
                        cookie.Values.Remove("AdvCriteria")
                    Else
                        cookie.Values.Set("AdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                        cookie.Values.Remove("PreSavedCriteria")
                    Else
                        cookie.Values.Set("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
                    End If


                    ' Browsers do not send an expiry date with a cookie, so this cookie, read from
                    ' the request, has none. The expiry must be set again here, or the updated
                    ' cookie would last only for the browser session.
                    cookie.Expires = DateTime.MaxValue
                    Response.Cookies.Set(cookie)

                End If
            Else
                If Not cookie Is Nothing Then
                    ' Expiring the existing cookie at the current time makes the browser delete
                    ' it, so unchecking the box also forgets the saved search.
                    cookie.Expires = Now
                    Response.Cookies.Set(cookie)
                End If
            End If
        Else
            'This is used to preserve the search fields when the page has been brought back up.
            If Session("GoneOut") = "True" Then
                ' When the user returns to the page, the selections come from session values.
                ' FindByValue returns Nothing for an unknown value, IndexOf then gives -1, and
                ' setting SelectedIndex to -1 clears the selection, so a stale value leaves the
                ' default first item selected. The contact and group keys here ("Contact",
                ' "AssignToGroup") differ from the cookie keys.
                Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
                AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(Session("AssignedTo")))
                CompanyDropDown.SelectedIndex = CompanyDropDown.Items.IndexOf(CompanyDropDown.Items.FindByValue(Session("Company")))
                ContactName.SelectedIndex = ContactName.Items.IndexOf(ContactName.Items.FindByValue(Session("Contact")))
                AssignToGroup.SelectedIndex = AssignToGroup.Items.IndexOf(AssignToGroup.Items.FindByValue(Session("AssignToGroup")))

                Statusdropdownlist.SelectedIndex = Statusdropdownlist.Items.IndexOf(Statusdropdownlist.Items.FindByValue(Session("Status")))
                SDate.Text = Session("SDate")
                EDate.Text = Session("EDate")
                AdvancedSearchCriteria.Text = Session("Advanced")
                ' Under Option Strict Off, the session value is converted implicitly to Boolean
                ' for the checkbox and to Integer for the grid page.
                SaveSrchCheckBox.Checked = Session("SaveSrch")
                DataGrid1.CurrentPageIndex = Session("PageNum")
            Else
                Dim cookie As HttpCookie
                cookie = Request.Cookies("EASrchInfo")
                ' With no return from another page, the mere presence of the cookie re-checks the
                ' save box and brings back each non-blank stored filter. This works because the
                ' lists were filled above, so FindByValue can match the stored values.
                If Not cookie Is Nothing Then
                    SaveSrchCheckBox.Checked = True
                    If (Not (cookie.Values("IncidentID") Is Nothing) And Trim(cookie.Values("IncidentID")) <> "") = True Then
                    End If
                    If (Not (cookie.Values("Priority") Is Nothing) And Trim(cookie.Values("Priority")) <> "") = True Then
                        Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(cookie.Values("Priority")))
                    End If
                    If (Not (cookie.Values("AssignedTo") Is Nothing) And Trim(cookie.Values("AssignedTo")) <> "") = True Then
                        AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByValue(cookie.Values("AssignedTo")))
                    End If
                    If (Not (cookie.Values("Company") Is Nothing) And Trim(cookie.Values("Company")) <> "") = True Then
                        CompanyDropDown.SelectedIndex = CompanyDropDown.Items.IndexOf(CompanyDropDown.Items.FindByValue(cookie.Values("Company")))
                    End If
                    If (Not (cookie.Values("ContactName") Is Nothing) And Trim(cookie.Values("ContactName")) <> "") = True Then
                        ContactName.SelectedIndex = ContactName.Items.IndexOf(ContactName.Items.FindByValue(cookie.Values("ContactName")))
                    End If
                    If (Not (cookie.Values("AssignedToGroup") Is Nothing) And Trim(cookie.Values("AssignedToGroup")) <> "") = True Then
                        AssignToGroup.SelectedIndex = AssignToGroup.Items.IndexOf(AssignToGroup.Items.FindByValue(cookie.Values("AssignedToGroup")))
                    End If
                    If (Not (cookie.Values("Status") Is Nothing) And Trim(cookie.Values("Status")) <> "") = True Then
                        Statusdropdownlist.SelectedIndex = Statusdropdownlist.Items.IndexOf(Statusdropdownlist.Items.FindByValue(cookie.Values("Status")))
                    End If
                    If (Not (cookie.Values("SDate") Is Nothing) And Trim(cookie.Values("SDate")) <> "") = True Then
                        SDate.Text = cookie.Values("SDate")
                    End If
                    If (Not (cookie.Values("EDate") Is Nothing) And Trim(cookie.Values("EDate")) <> "") = True Then
                        EDate.Text = cookie.Values("EDate")
                    End If


                Else
                    ' With no cookie, the save box starts unchecked, so the next postback expires
                    ' nothing and saves nothing.
                    SaveSrchCheckBox.Checked = False
                End If
            End If
        End If

        '#########################################################################################################################
        If Session("OpenIncidentRedirect") = "True" Then
            ' For an agent, the open-incident view lists incidents assigned to them whose status
            ' is neither Closed nor Resolved. The grid is cleared and rebound at page 0, then
            ' moved to any page stored in SearchDatagridPage.
            If Session("LoginType") = "Agent" Then
                Dim SearchCriteriaString As String
                'Redfining the where clause based arround the search results that were sent to this page from the Agent Console.
                SearchCriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
                DataGrid1.DataSource = Nothing
                DataGrid1.CurrentPageIndex = 0
                DataGrid1.DataBind()
                If IsNothing(Session("SearchDatagridPage")) <> True Then
                    DataGrid1.CurrentPageIndex = Session("SearchDatagridPage")
                End If

                Session.Remove("Priority1Redirect")
                ' Priority1Redirect is set to "False" here, so when both flags arrive as "True",
                ' this block wins and the priority-1 block below is skipped.
                Session.Add("Priority1Redirect", "False")

                Session.Remove("gbl_IncidentIncidentSearchCriteriaString")
                Session.Add("gbl_IncidentSearchCriteriaString", SearchCriteriaString)
                Session.Remove("gbl_IncidentSortByField")
                ' Redirected views are sorted by IncidentID descending, so the newest incidents
                ' come first.
                Session.Add("gbl_IncidentSortByField", "IncidentID")
                Session.Remove("gbl_IncidentSortByOrder")
                Session.Add("gbl_IncidentSortByOrder", "Desc")

            Else 'Contacts
                Dim SearchCriteriaString As String
                'Redfining the where clause based arround the search results that were sent to this page from the login page.
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
                DataGrid1.DataSource = Nothing
                DataGrid1.CurrentPageIndex = 0
                DataGrid1.DataBind()
                If IsNothing(Session("SearchDatagridPage")) <> True Then
                    DataGrid1.CurrentPageIndex = Session("SearchDatagridPage")
                End If

                Session.Remove("Priority1Redirect")
                Session.Add("Priority1Redirect", "False")

                Session.Remove("gbl_IncidentSearchCriteriaString")
                Session.Add("gbl_IncidentSearchCriteriaString", SearchCriteriaString)
                Session.Remove("gbl_IncidentSortByField")
                Session.Add("gbl_IncidentSortByField", "IncidentID")
                Session.Remove("gbl_IncidentSortByOrder")
                Session.Add("gbl_IncidentSortByOrder", "Desc")
            End If

        End If
        '########################################################################################################################
        If Session("Priority1Redirect") = "True" Then
            ' For an agent, the priority-1 view shows every open priority-1 incident, not only the
            ' agent's own.
            If Session("LoginType") = "Agent" Then
                Dim SearchCriteriaString As String
                'Redfining the where clause based arround the search results that were sent to this page from the Agent Console.
                SearchCriteriaString = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
                DataGrid1.DataSource = Nothing
                DataGrid1.CurrentPageIndex = 0
                DataGrid1.DataBind()
                If IsNothing(Session("SearchDatagridPage")) <> True Then
                    DataGrid1.CurrentPageIndex = Session("SearchDatagridPage")
                End If

                Session.Remove("OpenIncidentRedirect")
                ' OpenIncidentRedirect is cleared so that the open-incident view does not take
                ' over on the next load.
                Session.Add("OpenIncidentRedirect", "False")

                Session.Remove("gbl_IncidentSearchCriteriaString")
                Session.Add("gbl_IncidentSearchCriteriaString", SearchCriteriaString)
                Session.Remove("gbl_IncidentSortByField")
                Session.Add("gbl_IncidentSortByField", "IncidentID")
                Session.Remove("gbl_IncidentSortByOrder")
                Session.Add("gbl_IncidentSortByOrder", "Desc")

            Else 'Contacts
                Dim SearchCriteriaString As String
                'Redfining the where clause based arround the search results that were sent to this page from the login page.
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
                DataGrid1.DataSource = Nothing
                DataGrid1.CurrentPageIndex = 0
                DataGrid1.DataBind()
                If IsNothing(Session("SearchDatagridPage")) <> True Then
                    DataGrid1.CurrentPageIndex = Session("SearchDatagridPage")
                End If

                Session.Remove("OpenIncidentRedirect")
                Session.Add("OpenIncidentRedirect", "False")

                Session.Remove("gbl_IncidentSearchCriteriaString")
                Session.Add("gbl_IncidentSearchCriteriaString", SearchCriteriaString)
                Session.Remove("gbl_IncidentSortByField")
                Session.Add("gbl_IncidentSortByField", "IncidentID")
                Session.Remove("gbl_IncidentSortByOrder")
                Session.Add("gbl_IncidentSortByOrder", "Desc")
            End If

        End If

        Session.Remove("GoneOut")
        ' GoneOut is reset after use, so a session restore happens only on the first load after
        ' returning to the page. Later fresh loads fall back to the cookie.
        Session.Add("GoneOut", "False")

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        If IsNothing(Session("gbl_IncidentSearchCriteriaString")) Then
            Session.Remove("gbl_IncidentSearchCriteriaString")
            ' When no where clause has been set, "1=2" is used. It never matches, so the grid
            ' shows no rows until a search sets a real clause.
            Session.Add("gbl_IncidentSearchCriteriaString", "1=2")
            Session.Remove("gbl_IncidentSortByField")
            Session.Add("gbl_IncidentSortByField", "IncidentID")
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If

        'This Checks the permissions on a users login
        Dim CanReadIncidents As Boolean
        ' The read permission decides both whether the table is populated and whether the denial
        ' message is shown below.
        CanReadIncidents = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")

        'This puts the data onto the screen
        If CanReadIncidents Then
            PopulateTable()
        End If
        If Not Page.IsPostBack Then
            Session.Remove("IncidentSearchResultsTimestamp")
            ' The results timestamp is set only on a first load, so postbacks keep the time of the
            ' original visit.
            Session.Add("IncidentSearchResultsTimestamp", Now)
        End If


        SetLoginView()
        ' The referrer is recorded only on a first load, because on a postback the browser reports
        ' this page itself as the referrer.
        If Not Page.IsPostBack AndAlso Request.UrlReferrer IsNot Nothing Then
            'This is used as the return page for the right side menu.
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        'This Checks the permissions on a users login
        If CanReadIncidents = False Then
            ' The denial is written as a VBScript MsgBox block into the ErrorMessage label. Its
            ' text is looked up in Application state under a key built from the language name and
            ' the English sentence, and the box title comes from Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Leaving here skips translation and the admin button setup for users who cannot read
            ' incidents.
            Exit Sub
        End If
        '##################################################################################################################################
        'Translate Section
        If Session("Language") <> "English" And Page.IsPostBack <> True Then
            ' Translation runs only on a first load, and only for a language other than English.
            Translate()
        End If
        '####################################################################################################################################
        'Role Based Administration
        If Session("IsAdmin") = True Then
            ' Admins get the save and delete criteria buttons enabled. Nothing here disables them
            ' for other users, so for them the buttons stay as the page already set them.
            SaveCriteria.Enabled = True
            DeletePreSavedCriteria.Enabled = True
        End If
        '##################################################################################################################################
GetOut:
    End Sub

End Class
