Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Public Class PreDefinedComponent
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the session ID read from the request in Page_Load. DataGrid1_Click compares it with
    ''' the application-level ComponentSubmitterSessionID to tell whether the latest component
    ''' change came from this session.
    ''' </summary>
    Private CurrentSession As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Status As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The grid's columns are rebuilt in code by every BindData call. The "Displaying x-y"
    ''' arithmetic there assumes 20 rows per page.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Component As System.Web.UI.WebControls.Button
    Protected WithEvents Asset As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewComponent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Works with Yes and No as a two-step delete. Page_Load enables it once a row is highlighted.
    ''' Clicking it arms Yes and No, Yes performs the delete, and No disarms them again.
    ''' </summary>
    Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs its checks in a fixed order: redirect contacts, check the session, check the agent's
    ''' status, check read permission. Only then does it bind the grid. Each Response.Redirect ends
    ''' the request, so a failed check stops everything below it. First-load-only work (tooltips,
    ''' translation, timestamp, login view, referrer) is skipped on postbacks, because control state
    ''' is kept in view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here

        If Session("Tracing") = "False" Then
            ' When Session("Tracing") is exactly "False", any runtime error jumps to the empty
            ' PageError label, silently ending the rest of the load. Any other value, including a
            ' missing entry, lets errors propagate.
            On Error GoTo PageError
        End If

        If Session("LoginType") = "Contact" Or _
           Session("LoginType") = "LDAP-Contact" Then

            Response.Redirect(Session("ConsolePage"))
        End If

        ' Request(name) searches the query string, form, cookies and server variables in turn, so
        ' this normally picks up the session cookie's value.
        CurrentSession = Request("ASP.NET_SessionID")

        ErrorMessage.Text = ""

        ' A missing LoggedIn entry means the session has expired or never logged in. The query
        ' flag lets the login page know which of these applies.
        If Session("LoggedIn") Is Nothing Then

            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If

        ' StillLoggedIn reads the stored status from the database, so a logout recorded elsewhere
        ' forces a fresh login here on the next request.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        ' Single quotes are doubled before the ID is passed as AgentID. CheckPermissions also
        ' forwards the unaltered Session("LoginID") separately.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If


        ' Tooltips and translated captions persist in view state, so setting them on the first
        ' load is enough. English captions come from the markup, which is why Translate runs only
        ' for other languages.
        If Not (Page.IsPostBack) Then

            LoadTooltips()

        End If
        If Session("Language") <> "English" And Not (Page.IsPostBack) Then

            Translate()

        End If
        'Keep the Page # the same 
        If Not IsNothing(Session("PreDefinedComponentDatagridPage")) Then
            ' Restores the page the user last viewed before PopulateTable binds. BindData may
            ' still force page 0 when there are fewer than 20 records.
            DataGrid1.CurrentPageIndex = Session("PreDefinedComponentDatagridPage")
        End If


        ' Binds on every request, including postbacks. The grid's ButtonColumns exist only because
        ' BindData adds them, so they must be recreated before the sort, page and item-command
        ' events can be raised for them.
        PopulateTable()

        If Not (Page.IsPostBack) Then

            ' Marks when this list was read. DataGrid1_Click compares this time with the
            ' application's ComponentDBTimestamp to detect results made stale by another session's
            ' change. Postbacks keep the original time.
            Session.Remove("ComponentSearchResultsTimestamp")
            Session.Add("ComponentSearchResultsTimestamp", Now)

        End If

        If Not Page.IsPostBack Then

            SetLoginView()

        End If

        If Not Page.IsPostBack Then

            ' Removed first so that a visit without a referrer leaves no stale LastPage behind.
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If


        End If


        ' The stored value is a row index within the current grid page, set by the Delete_Click
        ' branch, not a component ID. This must run after PopulateTable, because SelectedItem
        ' exists only once the grid has bound items.
        If Not (IsNothing(Session("HighlightedPreDefinedComponentID"))) Then
            DataGrid1.SelectedIndex = CType(Session("HighlightedPreDefinedComponentID"), Int32)
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeletePreSavedCriteria.Enabled = True
        End If


PageError:

    End Sub

    ''' <summary>
    ''' Each caption is looked up in application state under the session language, a space and the
    ''' English phrase. For example, language "French" and " Search" give the key "French Search". A
    ''' missing key yields Nothing, which renders as empty text.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")


        Component.Text = Application.Item(Session("Language") & " Component")

        Asset.Text = Application.Item(Session("Language") & " Asset")

        Attributes.Text = Application.Item(Session("Language") & " Attributes")

        Finances.Text = Application.Item(Session("Language") & " Finances")

        Attachments.Text = Application.Item(Session("Language") & " Attachments")

        Associations.Text = Application.Item(Session("Language") & " Associations")

        Audit.Text = Application.Item(Session("Language") & " Audit")

        QuickSearchLabel.Text = Application.Item(Session("Language") & " Component Search")

        CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")

        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")

        HelpLink.Text = Application.Item(Session("Language") & " Help")


        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")

        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")

        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")

        Logout.Text = Application.Item(Session("Language") & " Logout")

        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")

        Yes.Text = Application.Item(Session("Language") & " Yes")

        No.Text = Application.Item(Session("Language") & " No")


    End Sub

    ''' <summary>
    ''' Only English sessions get tooltips; no other language receives any.
    ''' </summary>
    Private Sub LoadTooltips()

        If Session("Language") = "English" Then

            SearchButton.ToolTip = "Current Page - Search Components"
            Asset.ToolTip = "Click here to manage Assets"
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            DataGrid1.ToolTip = "Click on a Component ID to go to that Component"

        End If
    End Sub

    ''' <summary>
    ''' Repeats the read-permission check. On failure, it writes a client-side message box script
    ''' into the ErrorMessage literal and returns without binding. Otherwise it normalises the long
    ''' sort-order words before calling BindData.
    ''' </summary>
    Sub PopulateTable()

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ' The message text is an application-state lookup keyed by language, and the title
            ' comes from Session("MsgBoxTitle"). Both are placed inside a VBScript block that the
            ' browser runs when the literal renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Rewrites "Ascending" and "Descending" to "Asc" and "Desc", the form used in an ADO Sort
        ' clause. Any other value is left unchanged.
        If Session("gbl_ComponentSortByOrder") = "Ascending" Then
            Session.Remove("gbl_ComponentSortByOrder")
            Session.Add("gbl_ComponentSortByOrder", "Asc")
        End If

        If Session("gbl_ComponentSortByOrder") = "Descending" Then
            Session.Remove("gbl_ComponentSortByOrder")
            Session.Add("gbl_ComponentSortByOrder", "Desc")
        End If

        BindData()

PageError:

    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub Company_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub WhiteBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub KnowledgeBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        Response.Redirect("ComponentAsset.aspx")

    End Sub
    Private Sub Inventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentAttributes.aspx")
    End Sub

    ''' <summary>
    ''' Forgets the chosen row, its delete key and the saved page, so later loads restore none of
    ''' them. It also resets the confirmation buttons and rebinds the grid.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        Session.Remove("RecordLockPreDefinedComponentID")
        Session.Remove("HighlightedPreDefinedComponentID")
        Session.Remove("PreDefinedComponentDatagridPage")

        Session.Remove("PreDefinedComponentDatagridPage")

        DeletePreSavedCriteria.Text = "Delete"
        Yes.Enabled = False
        No.Enabled = False


        BindData()

    End Sub

    ''' <summary>
    ''' Delegates to the late-bound business object created by CreateObject and returns whatever it
    ''' reports. If an error is trapped, the function returns Boolean's default False. Every caller
    ''' tests for False, so an error is treated as no permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        Dim objbizClass As Object

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' LDAP logins pass their login type in place of an agent ID. The permission lookup for
        ' them is therefore by type rather than by individual user.
        If Session("LoginType") = "LDAP-Agent" Then

            AgentID = "LDAP-Agent"

        End If

        If Session("LoginType") = "LDAP-Contact" Then

            AgentID = "LDAP-Contact"

        End If


        objbizClass = CreateObject("EasyAccess.biz")

        CheckPermissions = objbizClass.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objbizClass = Nothing

' Reached both normally and after a trapped error. Exit Function keeps the value already assigned,
' or False if none was.
PageError:
        Exit Function

    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing; callers ignore the result. The
    ''' component lock test runs after the permission checks, so its setting of Asset.Enabled is the
    ''' one that stands.
    ''' </summary>
    Public Function SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoginType") = "Contact" Then


        End If

        ' Without read access to the Asset module, the search button is disabled.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then

            SearchButton.Enabled = False

        End If


        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then

            Asset.Enabled = False

        End If


        ' Tabs other than Component are enabled only while a RecordLockComponentID session entry
        ' exists. Session keys are case-insensitive, so CreateNewComponent's removal of
        ' "RecordlockComponentID" clears this same entry.
        If Session("RecordLockComponentID") Is Nothing Then


            Component.Enabled = True
            Attributes.Enabled = False
            Finances.Enabled = False
            Audit.Enabled = False
            Associations.Enabled = False
            Attachments.Enabled = False
            Asset.Enabled = False
        Else


            Component.Enabled = True
            Attributes.Enabled = True
            Finances.Enabled = True
            Audit.Enabled = True
            Associations.Enabled = True
            Attachments.Enabled = True

            Asset.Enabled = True


        End If

PageError:
    End Function

    ''' <summary>
    ''' Clicking the column that is already sorted flips Desc and Asc. Clicking a new column keeps
    ''' the current order. For example, from Component Desc, clicking Component gives Asc; clicking
    ''' Status next gives Status Asc. The column number, 0 to 3, matches the order BindData adds
    ''' columns and selects which column is shaded.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' On the first sort of a session, the column is unset, so the order stays at BindData's
        ' default Desc.
        If Session("PreDefinedComponentSortColumn") = e.SortExpression Then

            If Session("PreDefinedComponentSortOrder") = "Desc" Then
                Session.Remove("PreDefinedComponentSortOrder")
                Session.Add("PreDefinedComponentSortOrder", "Asc")
            Else
                Session.Remove("PreDefinedComponentSortOrder")
                Session.Add("PreDefinedComponentSortOrder", "Desc")
            End If

        End If

        Session.Remove("PreDefinedComponentSortColumn")
        Session.Add("PreDefinedComponentSortColumn", e.SortExpression)

        ' Removed before matching, so an unrecognised sort expression leaves no number and
        ' BindData falls back to column 0.
        Session.Remove("PreDefinedComponentSortColumnNumber")
        If Session("PreDefinedComponentSortColumn") = "Component" Then
            Session.Add("PreDefinedComponentSortColumnNumber", 0)
        End If

        If Session("PreDefinedComponentSortColumn") = "ComponentName" Then
            Session.Add("PreDefinedComponentSortColumnNumber", 1)
        End If

        If Session("PreDefinedComponentSortColumn") = "ComponentAssetID" Then
            Session.Add("PreDefinedComponentSortColumnNumber", 2)
        End If

        If Session("PreDefinedComponentSortColumn") = "Status" Then
            Session.Add("PreDefinedComponentSortColumnNumber", 3)
        End If

        BindData()

PageError:
    End Sub

    ''' <summary>
    ''' Saves the new page in session so Page_Load restores it on later requests. It also drops the
    ''' highlight, because that row index referred to the old page, and disarms the delete buttons.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PreDefinedComponentDatagridPage")
        Session.Add("PreDefinedComponentDatagridPage", DataGrid1.CurrentPageIndex)

        ' Leaving the highlight unset also stops Page_Load from re-enabling
        ' DeletePreSavedCriteria.
        Session.Remove("HighlightedPreDefinedComponentID")

        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")

        Yes.Enabled = False
        No.Enabled = False

        DeletePreSavedCriteria.Enabled = False

        BindData()

    End Sub

    ''' <summary>
    ''' Handles both button commands from the grid. ComponentID_Click comes from any of the first
    ''' four columns and opens the component. Delete_Click comes from the admin column and selects
    ''' the row for deletion.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim ComponentLastDBTimestamp As Date

        ' If the application entry is missing, the conversion to Date gives Date.MinValue. The
        ' staleness test below is then never negative.
        ComponentLastDBTimestamp = Application.Item("ComponentDBTimestamp")

        If e.CommandName = "ComponentID_Click" Then


            ' A negative difference means the results were read before the last recorded change.
            ' For example, a database stamp of 10:00:30 and a results stamp of 10:00:00 give -30,
            ' so the list is treated as stale.
            If DateDiff(DateInterval.Second, ComponentLastDBTimestamp, CType(Session("ComponentSearchResultsTimestamp"), Date)) < 0 Then 'older, check

                ' If another session made the change, the list is rebound and re-stamped, and the
                ' click is dropped. The user then sees current rows instead of opening whatever
                ' now sits at the clicked index. A change made by this session lets the click
                ' through.
                If Not (CurrentSession.Equals(Application.Item("ComponentSubmitterSessionID"))) Then

                    BindData()

                    Session.Remove("ComponentSearchResultsTimestamp")
                    Session.Add("ComponentSearchResultsTimestamp", Now)

                    Exit Sub

                End If

            End If

                Dim objbizClass As New bizClass

                objbizClass.ClearComponentDirtyData()

                objbizClass = Nothing


                Dim ComponentID As String


                ' DataKeys is indexed by the row's position on the current page and yields that
                ' row's key.
                ComponentID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                ' HighlightedComponentID receives the row index, while the other keys below
                ' receive the component ID itself. PreDefinedComponent marks that the redirect to
                ' Component.aspx came from this list.
                Session.Remove("HighlightedComponentID")

                Session.Add("HighlightedComponentID", e.Item.ItemIndex)


                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", ComponentID)


                Session.Remove("CurrentComponent")
                Session.Add("CurrentComponent", ComponentID)

                Session.Remove("PreDefinedComponent")
                Session.Add("PreDefinedComponent", True)


                Response.Redirect("Component.aspx")

        End If


        If e.CommandName = "Delete_Click" Then

            Dim ComponentID As String

            ComponentID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            ' Stores the row index for Page_Load to shade. It also stores the component ID under
            ' RecordLockPreDefinedComponentID, which Yes_Click uses in its delete filter.
            Session.Remove("HighlightedPreDefinedComponentID")

            Session.Add("HighlightedPreDefinedComponentID", e.Item.ItemIndex)


            Session.Remove("RecordLockPreDefinedComponentID")
            Session.Add("RecordLockPreDefinedComponentID", ComponentID)

            Session.Remove("PreDefinedComponentIDPageIndex")
            Session.Add("PreDefinedComponentIDPageIndex", DataGrid1.CurrentPageIndex)

            ' Redirecting to this same page produces a fresh GET. Page_Load then runs its
            ' first-load steps again, applies the highlight and enables DeletePreSavedCriteria.
            Response.Redirect("PreDefinedComponent.aspx")


        End If

    End Sub


    ''' <summary>
    ''' Fetches rows through the late-bound EAGet call and sorts the ADO recordset locally. It
    ''' copies the rows into a DataTable, rebuilds every grid column, binds, then sets the page and
    ''' count labels and shades the sorted column.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim rstComponent As New ADODB.Recordset
        Dim objbizClass As Object
        Dim ControlField As ButtonColumn
        Dim ControlField1 As ButtonColumn
        Dim ControlFieldID As ButtonColumn
        Dim ControlFieldStatus As ButtonColumn
        Dim Expense As ButtonColumn
        Dim dadComponent As OleDbDataAdapter
        Dim DatasetComponent As DataSet
        Dim Predicate As String
        Dim RecCount As Object

        Dim lngFrom As Integer
        Dim lngTo As Integer

        ' Selects only rows whose ComponentID is negative.
        Predicate = "ComponentID < 0"

        objbizClass = CreateObject("EasyAccess.biz")
        ' The extra computed column C1 gives each row the same text, which becomes the caption of
        ' the admin delete button.
        rstComponent = objbizClass.EAGet("Component", "*, 'Delete' as C1", Predicate, 9999, "Component Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The count is taken from the whole recordset, not the current page. It feeds the "Of n"
        ' total and the under-20 page reset.
        RecCount = rstComponent.RecordCount

        ' Defaults used when no sort has been chosen this session: column Component (number 0),
        ' descending.
        If IsNothing(Session("PreDefinedComponentSortOrder")) Then
            Session.Add("PreDefinedComponentSortOrder", "Desc")
        End If

        If IsNothing(Session("PreDefinedComponentSortColumn")) Then
            Session.Add("PreDefinedComponentSortColumn", "Component")
        End If


        If IsNothing(Session("PreDefinedComponentSortColumnNumber")) Then
            Session.Add("PreDefinedComponentSortColumnNumber", 0)
        End If


        ' Builds an ADO sort clause such as "ComponentName Asc". This overrides the "Component
        ' Asc" order requested from EAGet.
        rstComponent.Sort = Session("PreDefinedComponentSortColumn") & " " & Session("PreDefinedComponentSortOrder")

        dadComponent = New OleDbDataAdapter
        DatasetComponent = New DataSet

        ' This OleDbDataAdapter.Fill overload copies an ADO Recordset into a new DataTable named
        ' "Results" inside the DataSet.
        dadComponent.Fill(DatasetComponent, rstComponent, "Results")

        ' Columns are rebuilt on every bind, so headers follow the current language and the delete
        ' column follows admin status. The order of the first four columns must stay aligned with
        ' the numbers set in SortResults.
        DataGrid1.Columns.Clear()


        ' The first four columns share the ComponentID_Click command, so clicking any row text
        ' opens that component.
        ControlField = New ButtonColumn
        ControlField.HeaderText = Application.Item(Session("Language") & " Component")
        ControlField.DataTextField = "Component"
        ControlField.CommandName = "ComponentID_Click"
        ControlField.ItemStyle.ForeColor = System.Drawing.Color.Blue

        ControlField.SortExpression = "Component"


        DataGrid1.Columns.Add(ControlField)


        ControlField1 = New ButtonColumn
        ControlField1.HeaderText = Application.Item(Session("Language") & " Name")
        ControlField1.DataTextField = "ComponentName"
        ControlField1.CommandName = "ComponentID_Click"
        ControlField1.ItemStyle.ForeColor = System.Drawing.Color.Blue

        ControlField1.SortExpression = "ComponentName"


        DataGrid1.Columns.Add(ControlField1)


        ControlFieldID = New ButtonColumn
        ControlFieldID.HeaderText = Application.Item(Session("Language") & " AssetID")
        ControlFieldID.DataTextField = "ComponentAssetID"
        ControlFieldID.CommandName = "ComponentID_Click"
        ControlFieldID.ItemStyle.ForeColor = System.Drawing.Color.Blue

        ControlFieldID.SortExpression = "ComponentAssetID"

        DataGrid1.Columns.Add(ControlFieldID)

        ControlFieldStatus = New ButtonColumn
        ControlFieldStatus.HeaderText = Application.Item(Session("Language") & " Status")
        ControlFieldStatus.DataTextField = "Status"
        ControlFieldStatus.CommandName = "ComponentID_Click"
        ControlFieldStatus.ItemStyle.ForeColor = System.Drawing.Color.Blue

        ControlFieldStatus.SortExpression = "Status"

        DataGrid1.Columns.Add(ControlFieldStatus)

        ' A missing IsAdmin entry compares as False, so only sessions explicitly marked as admins
        ' get the delete column at index 4.
        If Session("IsAdmin") = True Then


            Expense = New ButtonColumn
            Expense.HeaderText = Application.Item(Session("Language") & " Delete?")
            Expense.DataTextField = "C1"
            Expense.CommandName = "Delete_Click"
            Expense.ItemStyle.ForeColor = System.Drawing.Color.Blue
            DataGrid1.Columns.Add(Expense)

        End If

        ' A paged DataGrid throws if CurrentPageIndex is at or beyond its page count. With fewer
        ' than 20 records there is one page, so any restored index is reset to 0 before binding.
        If RecCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If


        DataGrid1.DataSource = DatasetComponent.Tables(0)

        DataGrid1.DataBind()

        ' With no rows, the grid and both labels are hidden.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = False

            If Predicate = "1=2" Then

                NumFoundLabel.Text = ""

            Else

                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results") ' No Component records selected
                NumFoundLabel.ForeColor = System.Drawing.Color.White

            End If

        Else

            ' CurrentPageIndex is zero-based, so index 1 of 3 pages reads "Viewing Page 2 Of 3".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount

            PageLabel1.Visible = True
            DataGrid1.Visible = True

            PageLabel1.ForeColor = System.Drawing.Color.White

            NumFoundLabel.Visible = True

            ' For page index 1: from = 2*20-19 = 21. With 7 rows shown, to = 21+7-1 = 27, giving
            ' "Displaying 21-27 Of 27".
            lngFrom = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            lngTo = (lngFrom + DataGrid1.Items.Count) - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & lngFrom & "-" & lngTo & " " & Application.Item(Session("Language") & " Of") & " " & RecCount

            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If


        dadComponent.Dispose()
        objbizClass = Nothing

        ' Sets only the property after binding. The items already bound are unchanged, but the
        ' saved index is restored onto the grid after the under-20 reset.
        If Not (IsNothing(Session("PreDefinedComponentDatagridPage"))) Then
            DataGrid1.CurrentPageIndex = CType(Session("PreDefinedComponentDatagridPage"), Int32)
        End If


        ' The same stored number shades both the header and the cells of the sorted column. The
        ' numbers 0 to 3 always refer to columns added above.
        DataGrid1.Columns(CType(Session("PreDefinedComponentSortColumnNumber"), Int32)).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(CType(Session("PreDefinedComponentSortColumnNumber"), Int32)).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

PageError:


    End Sub

    ''' <summary>
    ''' Sets the GoneOut flag to "True" and removes several session entries before the user leaves.
    ''' </summary>
    Public Sub GoneOut()
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("ComponentID")
        Session.Remove("Priority")
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' Abandon discards this session's state at the end of the request. The login page then
        ' starts from a new session.
        Session.Abandon()
        Response.Redirect("Login.aspx")

PageError:

    End Sub


    ''' <summary>
    ''' Looks the login up first in Agents, then in LDAPLogin. It returns False when neither table
    ''' has a row, when an agent's status is NULL, or when the status is "Logged Out". A NULL status
    ''' in LDAPLogin counts as logged in. A trapped error also leaves False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim objbizClass As Object
        Dim rstAgents As ADODB.Recordset
        Dim LoginID As String


        ' Doubling quotes keeps the value inside the quoted filter literal: an ID ab'c becomes
        ' 'ab''c'.
        LoginID = Replace(Session("LoginID"), "'", "''")


        objbizClass = CreateObject("EasyAccess.biz")
        rstAgents = objbizClass.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rstAgents.EOF Then
            StillLoggedIn = False
            rstAgents.Close()
            objbizClass = Nothing

            '''''LDAP EDIT


            objbizClass = CreateObject("EasyAccess.biz")
            ' Reached only when no agent row matched. The same escaped ID is then tried against
            ' the LDAP login table.
            rstAgents = objbizClass.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rstAgents.EOF Then
                StillLoggedIn = False
            Else
                ' AndAlso stops before the string comparison when the field is DBNull.
                If Not IsDBNull(rstAgents.Fields.Item("Status").Value) AndAlso rstAgents.Fields.Item("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If


        Else
            rstAgents.MoveFirst()

            ' Unlike the LDAP branch, a NULL agent status is treated as logged out.
            If IsDBNull(rstAgents.Fields.Item("Status").Value) Then
                StillLoggedIn = False
            Else
                If rstAgents.Fields.Item("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        End If

        ' Closes whichever recordset was last assigned, the agent one or the LDAP one.
        rstAgents.Close()

        objbizClass = Nothing

PageError:

    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ChangePassword.aspx")


PageError:

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ChangeProfile.aspx")

PageError:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Response.Redirect("Search.aspx")

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Response.Redirect("Search.aspx")

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ComponentAssociations.aspx")

PageError:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect(Session("ConsolePage"))

PageError:

    End Sub


    Private Sub Component_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Component.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        Response.Redirect("Component.aspx")

PageError:

    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ComponentAttributes.aspx")

PageError:

    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ComponentFinances.aspx")

PageError:

    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ComponentAttachments.aspx")

PageError:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ComponentAudit.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Starts a blank component. It clears any lock, pending lock and highlight so Component.aspx
    ''' is not opened on an earlier record, then sets StartNewComponent.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")

        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")

        Response.Redirect("Component.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Clears asset lock and highlight keys, sets StartNewAsset and CreateNewAsset, and redirects
    ''' to Asset.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")

PageError:

    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")

    End Sub

    ''' <summary>
    ''' Removes every cached Component_ field and the connection-tab keys so that a component form
    ''' finds no values left over from an earlier record.
    ''' </summary>
    Private Sub ClearComponentDirtyData()

        Session.Remove("ComponentID")

        Session.Remove("Component_ComponentID")
        Session.Remove("Component_Comment")
        Session.Remove("Component_SerialNumber")

        Session.Remove("Component_Model")
        Session.Remove("Component_SupplierName")
        Session.Remove("Component_Manufacturer")

        Session.Remove("Component_ReceivedDate")
        Session.Remove("Component_AvailabilityDate")
        Session.Remove("Component_DeployedDate")
        Session.Remove("Component_ReturnDate")

        Session.Remove("Component_AuditDate")
        Session.Remove("Component_ComponentName")
        Session.Remove("Component_Location")
        Session.Remove("Component_PartNumber")
        Session.Remove("Component_Priority")
        Session.Remove("Component_TagNumber")
        Session.Remove("Component_ComponentClass")
        Session.Remove("Component_Type")
        Session.Remove("Component_Impact")
        Session.Remove("Component_Version")
        Session.Remove("Component_MfgName")
        Session.Remove("Component_Supplier")

        Session.Remove("Component_Tier1_Text")
        Session.Remove("Component_StatusReason")
        Session.Remove("Component_Status")
        Session.Remove("Component_Tier1_Value")

        Session.Remove("Component_Tier2_Text")
        Session.Remove("Component_Tier2_Value")
        Session.Remove("Component_Tier3_Text")
        Session.Remove("Component_Tier3_Value")
        Session.Remove("Component_Tier4_Text")
        Session.Remove("Component_Tier4_Value")
        Session.Remove("Component_AssetID_Text")
        Session.Remove("Component_AssetID_Value")
        Session.Remove("Component_Status_Text")
        Session.Remove("Component_Status_Value")
        Session.Remove("Component_Supported_Text")
        Session.Remove("Component_Supported_Value")
        Session.Remove("Component_OwnershipType_Text")
        Session.Remove("Component_OwnershipType_Value")

        Session.Remove("Component_DBID")
        Session.Remove("Component_Submitter")

        Session.Remove("Component_SubmitDate")

        Session.Remove("Component_LastModifiedBy")
        Session.Remove("Component_LastModifiedDate")

        'For Connections Tab
        Session.Remove("ComponentCompany")
        Session.Remove("ComponentBusinessUnit")
        Session.Remove("ComponentSite")
        Session.Remove("ComponentOrganization")
        Session.Remove("ComponentDepartment")
        Session.Remove("Component_AssignedTo_Text")



    End Sub

    ''' <summary>
    ''' First step of the delete. The button disables itself and shows "Are you sure?" until Yes or
    ''' No is clicked.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click


        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    ''' <summary>
    ''' Deletes the component recorded by Delete_Click, resets the confirmation controls, forgets
    ''' the selection, and reloads the list from page 0.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim rst As New ADODB.Recordset
        Dim objbizClass As Object
        Dim Result As String


        objbizClass = CreateObject("EasyAccess.Biz")

        ' The ID is appended unquoted to the filter, so the stored value must be the numeric key
        ' taken from DataKeys.
        Result = objbizClass.EADelete("Component", "ComponentID = " & Session("RecordLockPreDefinedComponentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        objbizClass = Nothing


        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("RecordLockPreDefinedComponentID")
        Session.Remove("HighlightedPreDefinedComponentID")

        ' Saves page 0 so the reload after the redirect starts at the first page, where the list
        ' has shifted after the delete.
        Session.Remove("PreDefinedComponentDatagridPage")
        Session.Add("PreDefinedComponentDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0

        ' The redirect makes a fresh GET, which rebinds without the deleted row and with no
        ' highlight.
        Response.Redirect("PreDefinedComponent.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Cancels the delete and restores the Delete button. The highlight and
    ''' RecordLockPreDefinedComponentID remain, so the same row can be deleted later.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

End Class
