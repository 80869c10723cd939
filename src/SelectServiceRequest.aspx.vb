' Lists Incident, Requisition and Change rows whose IDs are negative in a sortable, paged grid,
' and lets the user open one on ServiceRequest.aspx or, for administrators, delete one. Page_Load
' restores the grid page and highlighted row from session state and calls BindData. BindData
' queries through the EasyAccess.Biz component and rebuilds the grid columns. Page_Load then
' applies the highlight and the permission-based button states. Grid clicks, sort commands, paging
' and the delete confirmation store their choices in session keys, and most of them redirect so
' that the next Page_Load picks them up.
Option Strict Off

Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class SelectServiceRequest
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Runs on every request, postback or not. When session Tracing is "False", any runtime error
    ''' jumps to L0 and the rest of the load is skipped silently; otherwise errors propagate. The
    ''' page index must be set before BindData so the right page is bound, and the highlight comes
    ''' after binding because it indexes the bound page's Items.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Applies the stored culture only when one is present and nonzero.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ErrorMessage.Text = ""

        ' With no LoggedIn key the session has expired; Redirect ends the request here, so nothing
        ' below runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Two session keys can set the page index; SelectServiceRequestPageIndex, written by
        ' DataGrid1_Paged, is read later and wins when both exist.
        If Not IsNothing(Session("QuickTicketDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("QuickTicketDatagridPage"))

        End If
        If Session("Language") <> "English" Then
            Translate()
        End If

        SetLoginView()

        ' Records the referrer only on a first load, so postbacks don't overwrite it with this
        ' page's own URL.
        If Not (Page.IsPostBack) And IsNothing(Request.UrlReferrer) = False Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' Delete controls are shown only to administrators; Delete is enabled only once a row is
        ' highlighted, and Yes/No only after Delete is pressed.
        If Session("IsAdmin") = True Then
            DeletePreSavedCriteria.Visible = True
            Yes.Visible = True
            No.Visible = True
            Panel103.Visible = True
        End If

        If Not IsNothing(Session("SelectServiceRequestPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("SelectServiceRequestPageIndex"))

        End If

        BindData()

        ' HighlightedQuickTicketID holds a row position within the page, set by Delete_Click, not
        ' a record ID. The bound check skips the highlight when the page is shorter, e.g. index 5
        ' on a page of 3 items.
        If Not IsNothing(Session("HighlightedQuickTicketID")) AndAlso CInt(Session("HighlightedQuickTicketID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = CInt(Session("HighlightedQuickTicketID"))
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeletePreSavedCriteria.Enabled = True

        End If

        ' Starting a request from scratch is blocked when the user is forced to use common
        ' requests in any one of the three modules.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Incident") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Change") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Requisition") Then
            ServiceRequestButton.Enabled = False

        End If

L0:
    End Sub

    ''' <summary>
    ''' Each caption is read from Application state under the key "&lt;Language&gt;
    ''' &lt;caption&gt;", so the keys must exist for every language other than English.
    ''' </summary>
    Private Sub Translate()

        MainConsole.Text = Application(Session("Language") & " Main Console")
        StartNewIncident.Text = Application(Session("Language") & " Clear Incident")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Knowledgebase.Text = Application(Session("Language") & " Search Knowledgebase")
        Logout.Text = Application(Session("Language") & " Logout")
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")

    End Sub

    '********************************************************************************************************
    '*******************              Procedure Code             ************************************************
    '********************************************************************************************************

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' Returns the verdict of the EasyAccess.biz component; callers double single quotes in the
        ' login ID first. If Tracing is "False" and the call fails, control jumps to L0 and the
        ' function returns its default, False, which denies the permission.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' LDAP logins are checked under a shared identity named after the login type, so every
        ' LDAP agent, or every LDAP contact, gets the same permissions.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"

        End If

        Dim objAccess
        Dim biz2 As Boolean
        objAccess = CreateObject("EasyAccess.biz")
        biz2 = objAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = biz2
        objAccess = Nothing

L0:
    End Function

    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoginType") = "Contact" Then

        End If
        ' Without Incident read permission the Incident control and the search button are
        ' disabled; otherwise their state is left unchanged.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then

            Incident.Enabled = False
            SearchButton.Enabled = False

        End If

L0:
    End Function

    Sub SortResults(ByVal sender As Object, _
                  ByVal e As DataGridSortCommandEventArgs)
        ' Clicking the column that is already sorted flips its order; clicking another column
        ' keeps the current order and only switches the column. Example: from C1 Desc, clicking C3
        ' gives C3 Desc, and clicking C3 again gives C3 Asc.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("PreDefinedRequestSortColumn") = e.SortExpression Then
            If Session("PreDefinedRequestSortOrder") = "Desc" Then
                Session.Remove("PreDefinedRequestSortOrder")
                Session.Add("PreDefinedRequestSortOrder", "Asc")
            Else
                Session.Remove("PreDefinedRequestSortOrder")
                Session.Add("PreDefinedRequestSortOrder", "Desc")
            End If
        End If

        Session.Remove("PreDefinedRequestSortColumn")
        Session.Add("PreDefinedRequestSortColumn", e.SortExpression)

        ' The key is removed first, so a column with no mapping here, such as C1 or Summary, gets
        ' the default 0 from BindData, which means no shading.
        Session.Remove("PreDefinedRequestSortColumnNumber")
        If Session("PreDefinedRequestSortColumn") = "C2" Then
            Session.Add("PreDefinedRequestSortColumnNumber", 0)

        End If
        If Session("PreDefinedRequestSortColumn") = "C3" Then
            Session.Add("PreDefinedRequestSortColumnNumber", 1)

        End If
        If Session("PreDefinedRequestSortColumn") = "C4" Then
            Session.Add("PreDefinedRequestSortColumnNumber", 2)

        End If
        If Session("PreDefinedRequestSortColumn") = "C5" Then
            Session.Add("PreDefinedRequestSortColumnNumber", 3)

        End If
        If Session("PreDefinedRequestSortColumn") = "C6" Then
            Session.Add("PreDefinedSortColumnNumber", 4)

        End If

        ' Rebinding applies the new sort on this same postback.
        BindData()

L0:
    End Sub

    ''' <summary>
    ''' Stores the new page in session because Page_Load restores the page index from it on every
    ''' later request.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("HighlightedSelectServiceRequestID")

        Session.Remove("SelectServiceRequestPageIndex")
        Session.Add("SelectServiceRequestPageIndex", DataGrid1.CurrentPageIndex)

        BindData()

    End Sub

    ''' <summary>
    ''' Dispatches on CommandName. IncidentID_Click, from the Request Type column, hands the row's
    ''' data key to ServiceRequest.aspx. Delete_Click, from the admin column, marks the row for
    ''' deletion and reloads this page.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If e.CommandName = "IncidentID_Click" Then
            Dim IncidentID As String
            IncidentID = DataGrid1.DataKeys(e.Item.ItemIndex)

            ' Clears leftover incident edits, worklog selection and redirect flags, so the next
            ' page starts from the chosen row rather than from a previous record.
            ClearDirtyData()

            Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
            Session.Add("RecordLockServiceRequestIDTryAndGetLock", IncidentID)


            Session.Remove("IncidentLocked")

            Session.Remove("HighlightedWorklogEntry")

            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")

            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")

            ' These flags and the lock ID are all set before the redirect, which ends this
            ' request.
            Session.Add("QuickTicket", True)
            Session.Remove("CommonRequest")
            Session.Add("CommonRequest", True)

            Session.Remove("RecordLockPreDefinedServiceRequestType")
            ' Cells(0) is the hidden column bound to C1, so the stored type is text such as
            ' "Change Request" or "Incident Request".
            Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)

            Response.Redirect("ServiceRequest.aspx")

        End If
        If e.CommandName = "Delete_Click" Then
            Dim QuickTicketID As String
            QuickTicketID = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedQuickTicketID")
            ' The item index, not the ID, is stored because Page_Load uses it as
            ' DataGrid1.SelectedIndex.
            Session.Add("HighlightedQuickTicketID", e.Item.ItemIndex)

            Session.Remove("RecordLockQuickTicketID")
            Session.Add("RecordLockQuickTicketID", QuickTicketID)

            Session.Remove("ServiceRequestPageIndex")
            Session.Add("ServiceRequestPageIndex", DataGrid1.CurrentPageIndex)

            ' Reloading runs Page_Load again, which highlights the row and enables Delete.
            Response.Redirect("SelectServiceRequest.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Queries the rows, sorts them, rebuilds every grid column, binds the data and updates the
    ''' count and page labels. The columns are recreated on every call, so the column indexes below
    ''' always follow the order built here.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim rs As New ADODB.Recordset
        Dim Search As String = Session("gbl_SearchCriteriaString")
        Dim sSQL As String
        Dim eaObj As Object
        Dim RecordCount As Object
        Dim MaxRows = Session("MaxRows")
        Dim SortByField = Session("gbl_SortByField")
        Dim SortByOrder = Session("gbl_SortByOrder")


        ' Search becomes the filter passed for the Change branch. Adding 1=2, which is never true,
        ' empties the branch when the user can't create changes.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then
            Search = " (ChangeID < 0 and 1=2) "
        Else
            Search = "ChangeID < 0"

        End If

        eaObj = CreateObject("EasyAccess.Biz")

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            ' Each branch returns the same aliases, C1 to C9 plus Summary, so the UNION lines up.
            ' Incident and Requisition put Product, Version, Platform and DB where Change puts
            ' Tier1 to Tier4, and Summary is cut to varchar(512) so every branch yields the same
            ' string type.
            sSQL = "'Incident Request' as C1, IncidentID as C2, Product as C3, Version as C4, Platform as C5, DB as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary, 'Delete' as C9 from Incident where (IncidentID < 0 and Inbound = 'ServiceRequest' and 1=2) "
        Else
            sSQL = "'Incident Request' as C1, IncidentID as C2, Product as C3, Version as C4, Platform as C5, DB as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary, 'Delete' as C9 from Incident where IncidentID < 0 and Inbound = 'ServiceRequest' "
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Requisition") = False Then
            sSQL = sSQL & " Union Select 'Requisition Request' as C1, RequisitionID as C2, Product as C3, Version as C4, Platform as C5, DB as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary, 'Delete' as C9 from Requisition where (RequisitionID < 0 and 1=2) "
        Else
            sSQL = sSQL & " Union Select 'Requisition Request' as C1, RequisitionID as C2, Product as C3, Version as C4, Platform as C5, DB as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary, 'Delete' as C9 from Requisition where RequisitionID < 0 "
        End If

        ' The Change branch has no FROM or WHERE in this text. EAGet receives the "Change" name
        ' and the Search filter alongside it, and is asked for at most MaxRows rows ordered by C1,
        ' C2.
        sSQL = sSQL & " Union select 'Change Request' as C1, ChangeID as C2, Tier1 as C3, Tier2 as C4, Tier3 as C5, Tier4 as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary, 'Delete' as C9"
        rs = eaObj.EAGet("Change", sSQL, Search, MaxRows, "C1, C2", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Total row count, shown after "of" in NumFoundLabel.
        RecordCount = rs.RecordCount


        ' Defaults on a first visit: C1 descending, with no shaded column.
        If IsNothing(Session("PreDefinedRequestSortOrder")) Then
            Session.Add("PreDefinedRequestSortOrder", "Desc")
        End If

        If IsNothing(Session("PreDefinedRequestSortColumn")) Then
            Session.Add("PreDefinedRequestSortColumn", "C1")
        End If

        If IsNothing(Session("PreDefinedRequestSortColumnNumber")) Then
            Session.Add("PreDefinedRequestSortColumnNumber", 0)
        End If

        ' ADO's Sort takes "column direction", e.g. "C3 Asc", and reorders the recordset before it
        ' is copied into the DataSet.
        rs.Sort = Session("PreDefinedRequestSortColumn") & " " & Session("PreDefinedRequestSortOrder")

        Dim myDataAdapter As New OleDb.OleDbDataAdapter
        Dim myDataSet As New DataSet
        ' Copies the recordset into a DataTable named Results, the only table, so Tables(0) below
        ' refers to it.
        myDataAdapter.Fill(myDataSet, rs, "Results")

        ' After this the column order is fixed: 0 is the hidden C1, 1 the Request Type button, 2
        ' Summary, 3 to 6 Tier 1 to 4 (C3 to C6), and 7 Delete for admins.
        DataGrid1.Columns.Clear()

        Dim HiddenColumn As BoundColumn
        HiddenColumn = New BoundColumn
        HiddenColumn.HeaderText = "Request Type"
        HiddenColumn.DataField = "C1"
        HiddenColumn.Visible = False
        DataGrid1.Columns.Add(HiddenColumn)

        ' Clicking the request type raises IncidentID_Click in DataGrid1_Click.
        Dim Field0 As New ButtonColumn
        Field0.HeaderText = "Request Type"
        Field0.DataTextField = "C1"
        Field0.CommandName = "IncidentID_Click"
        Field0.SortExpression = "C1"
        Field0.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Field0)


        Dim Field1 As New BoundColumn
        Field1.HeaderText = Application(Session("Language") & " Summary")
        Field1.DataField = "Summary"
        Field1.SortExpression = "Summary"
        DataGrid1.Columns.Add(Field1)

        Dim Field2 As New BoundColumn
        Field2.HeaderText = Application(Session("Language") & " Tier 1")
        Field2.DataField = "C3"
        Field2.SortExpression = "C3"
        DataGrid1.Columns.Add(Field2)

        Dim Field3 As New BoundColumn
        Field3.HeaderText = Application(Session("Language") & " Tier 2")
        Field3.DataField = "C4"
        Field3.SortExpression = "C4"
        DataGrid1.Columns.Add(Field3)

        Dim Field4 As New BoundColumn
        Field4.HeaderText = Application(Session("Language") & " Tier 3")
        Field4.DataField = "C5"
        Field4.SortExpression = "C5"
        DataGrid1.Columns.Add(Field4)

        Dim Field5 As New BoundColumn
        Field5.HeaderText = Application(Session("Language") & " Tier 4")
        Field5.DataField = "C6"
        Field5.SortExpression = "C6"
        DataGrid1.Columns.Add(Field5)

        ' The Delete column shows the constant text from C9 and exists only for administrators.
        If Session("IsAdmin") = True Then

            Dim Field6 As New ButtonColumn
            Field6.HeaderText = Application(Session("Language") & " Delete?")
            Field6.DataTextField = "C9"
            Field6.CommandName = "Delete_Click"
            Field6.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(Field6)

        End If

        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()
        ' With no rows, the grid and page label are hidden. A criteria string starting with 1=2
        ' leaves the count label blank instead of reporting no results.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If (Left(Session("gbl_SearchCriteriaString"), 3) = "1=2") Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim CurrentLow As Integer, CurrentHigh As Integer
            ' Row numbers are based on 20 rows per page. Page index 2 gives (3*20)-19 = 41, and
            ' with 15 items the label reads 41-55 of the total.
            CurrentLow = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            CurrentHigh = CurrentLow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & CurrentLow & "-" & CurrentHigh & " " & Application(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        myDataAdapter.Dispose()
        eaObj = Nothing

        If Not IsNothing(Session("QuickTicketDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("QuickTicketDatagridPage"))

        End If

        ' 0 means no shading; any other value shades that index of the rebuilt columns, e.g. 3
        ' grays the Tier 1 header and cells.
        If Session("PreDefinedRequestSortColumnNumber") <> 0 Then
            DataGrid1.Columns(CInt(Session("PreDefinedRequestSortColumnNumber"))).HeaderStyle.BackColor = Drawing.Color.Gainsboro
            DataGrid1.Columns(CInt(Session("PreDefinedRequestSortColumnNumber"))).ItemStyle.BackColor = Drawing.Color.Gainsboro


        End If

L0:
    End Sub

    '********************************************************************************************************
    '*******************              Event Code                 ************************************************
    '********************************************************************************************************

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Logout.Click
        ' Abandoning drops every session key, so later pages that lack LoggedIn send the user back
        ' to login.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")
L0:
    End Sub

    Function StillLoggedIn() As Boolean
        ' Looks up Status for the login ID in Agents and, only when no agent row exists, in
        ' LDAPLogin. The result is False when no row is found or Status is "Logged Out". A null
        ' Status gives False for an agent but True for an LDAP login. Quotes are doubled because
        ' the ID goes inside a quoted literal.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim LoginID As String = Replace(Session("LoginID"), "'", "''")
        Dim objAccess
        Dim rs As New ADODB.Recordset
        Dim bStillLoggedIn As Boolean

        objAccess = CreateObject("EasyAccess.biz")

        rs = objAccess.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rs.EOF Then
            bStillLoggedIn = False
            rs.Close()
            'Try the LDAP table

            objAccess = Nothing
            objAccess = CreateObject("EasyAccess.biz")

            rs = objAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rs.EOF Then
                bStillLoggedIn = False

            Else
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    bStillLoggedIn = False
                Else

                    bStillLoggedIn = True

                End If

            End If

        Else
            rs.MoveFirst()

            If IsDBNull(rs.Fields("Status").Value) Then
                bStillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    bStillLoggedIn = False
                Else

                    bStillLoggedIn = True

                End If

            End If

        End If

        rs.Close()
        objAccess = Nothing

        StillLoggedIn = bStillLoggedIn

L0:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeSettings.Click

        ' Contacts, LDAP or not, have their own profile page; everyone else goes to the agent
        ' profile page.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click

        ' Sets one redirect flag and removes the other, so at most one of them is present when the
        ' search page loads.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")

        Response.Redirect("ServiceRequestSearch.aspx")

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton1.Click

        ' Mirror of LinkButton2_Click, with the flags swapped.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("OpenIncidentRedirect")

        Response.Redirect("ServiceRequestSearch.aspx")

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartNewIncident.Click
        ' Reloads this page as a fresh request, discarding postback state.
        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainConsole.Click
        ' Returns to whichever console page the session recorded.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Sub ClearDirtyData()
        ' Errors are ignored, so a failure here never blocks the redirect that follows in
        ' DataGrid1_Click.
        On Error Resume Next

        Dim objClass As New bizClass()

        objClass.ClearIncidentDirtyData()
        objClass = Nothing

    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Knowledgebase.Click

        ' Copies the current incident's four tiers into the knowledgebase search. Each key is
        ' removed first, so a missing incident value doesn't leave an old one behind.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If

        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

    End Sub

    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeletePreSavedCriteria.Click

        ' First step of a two-step delete: the button disables itself and Yes/No become active;
        ' Yes_Click deletes and No_Click cancels.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")

        Yes.Enabled = True
        No.Enabled = True

    End Sub


    Private Sub Yes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Yes.Click
        ' Deletes the Incident row whose ID Delete_Click stored in RecordLockQuickTicketID. It
        ' then deletes that ID's Attribute rows for the Incident module, each through a fresh
        ' EasyAccess.Biz object.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim owner As String
        Dim rs As New ADODB.Recordset


        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Service Request"
        Yes.Enabled = False
        No.Enabled = False

        'Need to delete all details as well!
        Dim objAccess

        objAccess = CreateObject("EasyAccess.Biz")

        Dim biz2 = objAccess.EADelete("Incident", "IncidentID = " & Session("RecordLockQuickTicketID"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        objAccess = Nothing

        objAccess = CreateObject("EasyAccess.Biz")

        Dim biz = objAccess.EADelete("Attribute", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockQuickTicketID"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        objAccess = Nothing

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Service Request"
        Yes.Enabled = False
        No.Enabled = False

        ' Resets the selection and paging, so the reloaded list starts on page 0 with nothing
        ' highlighted.
        Session.Remove("RecordLockQuickTicketID")
        Session.Remove("HighlightedQuickTicketID")
        Session.Remove("QuickTicketDatagridPage")
        Session.Add("QuickTicketDatagridPage", 0)

        DataGrid1.CurrentPageIndex = 0

        Response.Redirect("SelectServiceRequest.aspx")

L0:
    End Sub

    Private Sub No_Click(ByVal sender As Object, ByVal e As EventArgs) Handles No.Click
        ' Cancels the pending delete by restoring the button and disabling Yes/No; the highlighted
        ' row and stored ID are kept.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Service Request"
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ClearButton.Click

        ' Dropping the highlight and stored ID keeps Delete disabled after the reload.
        Session.Remove("RecordLockQuickTicketID")
        Session.Remove("HighlightedQuickTicketID")

        Session.Remove("QuickTicketDatagridPage")
        DataGrid1.CurrentPageIndex = 0

        Yes.Enabled = False
        No.Enabled = False
        DeletePreSavedCriteria.Enabled = False

        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IncidentConsole.Click
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub ServiceRequestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ServiceRequestButton.Click

        ' Marks a blank new request, unlike DataGrid1_Click, which passes a chosen row.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("ServiceRequest.aspx")
    End Sub

    Private Sub ServiceConsole_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ServiceConsole.Click
        Response.Redirect("ServiceRequestConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
