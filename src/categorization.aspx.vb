Imports ADODB
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class categorization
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
    ''' Builds the page on every request. It checks access, makes sure each drop-down has at least a
    ''' blank entry, and loads the company and module lists once. On a first visit after a row click
    ''' it copies the locked record into the edit boxes. It then binds the grid and re-applies the
    ''' highlighted row. Most of the state it reads comes through session keys written by
    ''' DataGrid1_Click, SortResults, Search, DataGrid1_Paged and the clear and delete handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the session's Tracing value is the string "False", any runtime error jumps to the
        ' empty PageError label and the method ends quietly. With any other value, errors surface
        ' normally. Most handlers below repeat this pattern.
        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' Contact-type logins are sent to their console page instead. Response.Redirect with only
        ' a URL ends the current request, so nothing below runs for them.
        If CType(Session("LoginType"), String) = "Contact" Or CType(Session("LoginType"), String) = "LDAP-Contact" Then
            Response.Redirect(CType(Session("ConsolePage"), String))
        End If

        ' A nonzero LCID saved in session is applied to the session, so culture-dependent
        ' formatting follows it.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = CInt(Session("LCID"))
        End If

        ' Cleared on each request because ErrorMessage carries client-side script, and leftover
        ' text would show an earlier message box again.
        ErrorMessage.Text = ""

        ' A missing LoggedIn key means the session expired or was never set up, so the user goes
        ' back to login with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ' Non-administrators get a VBScript message box written into ErrorMessage. The method then
        ' returns before any data is read or the grid is bound.
        If CType(Session("IsAdmin"), Boolean) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Agent.ToolTip = "Click here to manage your Agents"
        Groups.ToolTip = "Click here to manage your Groups"
        GroupAssignments.ToolTip = "Click here to manage your Group Assignments"
        AgentAssignments.ToolTip = "Click here to manage your Agent Assignments"
        Notifications.ToolTip = "Click here to manage your Notifications"

        Escalations.ToolTip = "Click here to manage your Escalations"
        Auditing.ToolTip = "Click here to manage your Audit Fields"
        Product.ToolTip = "This is the Tier1 for this Categorization"
        ProductLabel.ToolTip = "This is the Tier1 for this Categorization"
        Version.ToolTip = "This is the Tier2 for this Categorization"
        VersionLabel.ToolTip = "This is the Tier2 for this Categorization"

        Platform.ToolTip = "This is the Tier3 for this Categorization"
        PlatformLabel.ToolTip = "This is the Tier3 for this Categorization"

        Database.ToolTip = "This is the Tier4 for this Categorization"
        DatabaseLabel.ToolTip = "This is the Tier4 for this Categorization"
        Company.ToolTip = "Select a Company for this Categorization to be valid only for htis Company"
        CompanyLabel.ToolTip = "Select a Company for this Categorization to be valid only for htis Company"

        ClearCategorizationInfo.ToolTip = "Click here to clear the Categorization"
        SaveCategorization.ToolTip = "Click here to save/modify this Categorization"
        DeleteCategorization.ToolTip = "Click here to delete this Categorization"
        Search.ToolTip = "Click here to search for Categorizations based on current values"


        'Retrieve values from databases
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset
        Dim strCriteria As String
        Dim strCategorizationID As Object

        ' Each tier list gets an empty entry when it has none. This gives the change handlers a
        ' SelectedItem to read before anything has been picked.
        If ProductDropDown.Items.Count = 0 Then
            ProductDropDown.Items.Add("")
        End If

        If VersionDropDown.Items.Count = 0 Then
            VersionDropDown.Items.Add("")
        End If

        If PlatformDropDown.Items.Count = 0 Then
            PlatformDropDown.Items.Add("")
        End If

        If DatabaseDropDown.Items.Count = 0 Then
            DatabaseDropDown.Items.Add("")
        End If

        ' Filled only when the list is empty, so items kept across postbacks are neither fetched
        ' nor added twice. The first entry is a single space and stands for no company.
        If CompanyDropDown.Items.Count < 1 Then

            CompanyDropDown.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' Like every business-object call on this page, it passes the login type, login ID and
            ' session ID taken from session.
            objRs = objBiz.getCompanies(CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
            ' Sort and MoveFirst run only when rows came back, because an empty recordset has no
            ' row to move to. The loop adds one item per company, with the same text and value.
            If Not objRs.EOF Then
                objRs.Sort = "CompanyName ASC"
                objRs.MoveFirst()
            End If
            While (Not objRs.EOF)
                CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(CType(objRs.Fields("CompanyName").Value, String), CType(objRs.Fields("CompanyName").Value, String)))
                objRs.MoveNext()
            End While
            objRs.Close()
            objBiz = Nothing
        End If

        ' A fixed list of modules. The blank first entry's value is a single space, which matters
        ' when a stored module is matched by value below.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Asset")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Project")
            EAModule.Items.Add("Requisition")
            EAModule.Items.Add("EMailSubmit")
        End If

        ' RecordLockCategorizationID holds the database key of the row last clicked in the grid.
        ' Fields are copied into the edit boxes only on the first non-postback request, so on
        ' postbacks the boxes keep what the user typed.
        strCategorizationID = Session("RecordLockCategorizationID")
        If Not (strCategorizationID Is Nothing) And Not Page.IsPostBack Then
            ' The key is spliced in as a bare number; for example, key 42 gives "CategorizationID
            ' = 42".
            strCriteria = "CategorizationID = " & strCategorizationID


            objBiz = CreateObject("EasyAccess.biz")
            objRs = objBiz.EAGet("Categorizations", "*", strCriteria, 500, "CategorizationID", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
            If Not objRs.EOF Then
                ' Putting the key in dbid is what makes SaveCategorization update this row instead
                ' of inserting a new one.
                dbid.Text = CStr(strCategorizationID)

                ' A null column leaves its text box untouched. The DB column feeds the Tier4 box
                ' named Database.
                If Not IsDBNull(objRs.Fields("Product").Value) Then
                    Product.Text = CType(objRs.Fields("Product").Value, String)
                End If

                If Not IsDBNull(objRs.Fields("Version").Value) Then
                    Version.Text = CType(objRs.Fields("Version").Value, String)
                End If

                If Not IsDBNull(objRs.Fields("Platform").Value) Then
                    Platform.Text = CType(objRs.Fields("Platform").Value, String)
                End If

                If Not IsDBNull(objRs.Fields("DB").Value) Then
                    Database.Text = CType(objRs.Fields("DB").Value, String)
                End If

                If Not IsDBNull(objRs.Fields("Company").Value) Then
                    Company.Text = CType(objRs.Fields("Company").Value, String)
                End If

                If Not IsDBNull(objRs.Fields("EAModule").Value) Then
                    ' FindByValue returns Nothing for a module that is not in the list, and
                    ' IndexOf(Nothing) is -1, which clears the selection.
                    EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(CType(objRs.Fields("EAModule").Value, String)))
                    ' An empty stored module cannot match the blank entry, because that entry's
                    ' value is a single space, so index 0 is chosen explicitly.
                    If objRs.Fields("EAModule").Value = "" Then
                        EAModule.SelectedIndex = 0
                    End If
                End If
            End If

            objRs.Close()
            objBiz = Nothing
        End If

        ' The page index is restored before BindData so the grid binds the page the user was on
        ' when they clicked a row.
        If Not IsNothing(Session("CategorizationPageIndex")) Then
            DataGrid1.CurrentPageIndex = CType(Session("CategorizationPageIndex"), Integer)
        End If

        BindData()

        ' HighlightedCategorizationID is a row position within the current page, not a database
        ' key. It is applied after BindData because SelectedItem exists only once the grid has
        ' items. The save button switches to Modify because a record is loaded.
        If Not IsNothing(Session("HighlightedCategorizationID")) Then
            DataGrid1.SelectedIndex = CInt(Session("HighlightedCategorizationID"))
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            SaveCategorization.Text = "Modify Categorization"
        End If

        Exit Sub

PageError:
    End Sub

    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    ''' <summary>
    ''' Navigation handlers like this one only redirect, and the redirect ends the request.
    ''' </summary>
    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")

    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notifications.Click
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub Escalations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Escalations.Click
        Response.Redirect("escalations.aspx")
    End Sub

    Private Sub ServiceLevelAgreements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("auditing.aspx")
    End Sub

    ''' <summary>
    ''' Resets the form to a blank new categorization. It clears selections and edit boxes and
    ''' refills Tier1 from every stored categorization. It then resets the paging, sorting, search
    ''' and highlight session keys and reloads the page, so Page_Load starts from a clean state.
    ''' </summary>
    Private Sub ClearCategorizationInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearCategorizationInfo.Click
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        CompanyDropDown.ClearSelection()
        ProductDropDown.ClearSelection()
        ' The lower tiers are emptied outright because their contents depend on the product. They
        ' get their blank entries back after the product list is rebuilt.
        VersionDropDown.Items.Clear()
        PlatformDropDown.Items.Clear()
        DatabaseDropDown.Items.Clear()
        EAModule.SelectedIndex = 0

        Product.Text = ""
        Version.Text = ""
        Platform.Text = ""
        Database.Text = ""
        ' An empty dbid makes the next save an insert rather than an update.
        dbid.Text = ""

        SaveCategorization.Text = "Save Categorization"


        ProductDropDown.Items.Add(" ")

        'Retrieve list of products and fill the products drop down list
        objBiz = CreateObject("EasyAccess.biz")
        ' "1=1" selects every categorization, capped at 99999 rows. The Tier1 list is built from
        ' these rows after sorting them by Product.
        objRs = objBiz.EAGet("Categorizations", "*", "1=1", 99999, "CategorizationID Asc", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        ' With no categorizations at all, the method returns here, so the session keys below are
        ' left as they were and no reload happens.
        If objRs.EOF Then
            objRs.Close()
            objBiz = Nothing
            Exit Sub
        End If
        objRs.Sort = "Product ASC"
        objRs.MoveFirst()
        While (Not objRs.EOF)
            ProductDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(CType(objRs.Fields("Product").Value, String), CType(objRs.Fields("Product").Value, String)))
            objRs.MoveNext()
        End While
        objRs.Close()
        objBiz = Nothing

        VersionDropDown.Items.Add("")
        PlatformDropDown.Items.Add("")
        DatabaseDropDown.Items.Add("")

        ' Removing these keys drops the highlighted row and the locked record. The sort column
        ' goes back to EAModule (grid column 1) and the page to 0, and without search criteria
        ' BindData falls back to "1=1".
        Session.Remove("HighlightedCategorizationID")
        Session.Remove("RecordLockCategorizationID")
        Session.Remove("CategorizationPageIndex")
        Session.Add("CategorizationPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        Session.Remove("CategorizationSearchCriteria")
        Session.Remove("CategorizationSortColumn")
        Session.Add("CategorizationSortColumn", "EAModule")
        Session.Remove("CategorizationSortColumnNumber")
        Session.Add("CategorizationSortColumnNumber", 1)

        ' Reloading by redirect gives a fresh non-postback request, so Page_Load runs with no
        ' locked record to load.
        Response.Redirect("Categorization.aspx")

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' Sort handler for the grid headers. Clicking the current sort column flips between Asc and
    ''' Desc, while clicking another column keeps the current direction. The column's grid position
    ''' is stored so BindData can shade it.
    ''' </summary>
    Sub SortResults(ByVal sender As System.Object, ByVal e As DataGridSortCommandEventArgs)

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' For example, with Product Desc current, clicking the Tier1 header gives Product Asc, and
        ' clicking Tier2 instead gives Version Desc.
        If CType(Session("CategorizationSortColumn"), String) = e.SortExpression Then
            If CType(Session("CategorizationSortOrder"), String) = "Desc" Then
                Session.Remove("CategorizationSortOrder")
                Session.Add("CategorizationSortOrder", "Asc")
            Else
                Session.Remove("CategorizationSortOrder")
                Session.Add("CategorizationSortOrder", "Desc")
            End If
        End If

        Session.Remove("CategorizationSortColumn")
        Session.Add("CategorizationSortColumn", e.SortExpression)
        Session.Remove("CategorizationSortColumnNumber")
        ' The highlight is dropped because row positions change once the order changes.
        Session.Remove("HighlightedCategorizationID")
        ' These numbers match the column order built in BindData: 0 is ID, 1 is Module, 2 to 5 are
        ' Tier1 to Tier4, and 6 is Company. An expression not listed stores no number, and
        ' BindData then falls back to 1.
        If CType(Session("CategorizationSortColumn"), String) = "CategorizationID" Then
            Session.Add("CategorizationSortColumnNumber", 0)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "EAModule" Then
            Session.Add("CategorizationSortColumnNumber", 1)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "Product" Then
            Session.Add("CategorizationSortColumnNumber", 2)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "Version" Then
            Session.Add("CategorizationSortColumnNumber", 3)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "Platform" Then
            Session.Add("CategorizationSortColumnNumber", 4)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "DB" Then
            Session.Add("CategorizationSortColumnNumber", 5)
        End If

        If CType(Session("CategorizationSortColumn"), String) = "Company" Then
            Session.Add("CategorizationSortColumnNumber", 6)
        End If

        BindData()

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' The new page index goes into session so later requests, such as the reload after a row
    ''' click, bind the same page. The highlight is dropped because it refers to a position on the
    ''' old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("CategorizationPageIndex")
        Session.Add("CategorizationPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedCategorizationID")
        BindData()
    End Sub

    ''' <summary>
    ''' Handles a click on the ID button column. It stores the row's position on the page, its
    ''' database key from DataKeys and the current page, then reloads so Page_Load fills the edit
    ''' boxes and highlights the row.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal E As DataGridCommandEventArgs)


        If CStr(E.CommandName) = "CategorizationID_Click" Then
            Dim strCategorizationID As String = CType(DataGrid1.DataKeys.Item(E.Item.ItemIndex), String)
            Session.Remove("HighlightedCategorizationID")
            ' The position goes into HighlightedCategorizationID. The key goes into both
            ' HighlightedCategorizationDBID, which Yes_Click deletes by, and
            ' RecordLockCategorizationID, which Page_Load loads from.
            Session.Add("HighlightedCategorizationID", E.Item.ItemIndex)
            Session.Remove("HighlightedCategorizationDBID")
            Session.Add("HighlightedCategorizationDBID", strCategorizationID)
            Session.Remove("RecordLockCategorizationID")
            Session.Add("RecordLockCategorizationID", strCategorizationID)
            Session.Remove("CategorizationPageIndex")
            Session.Add("CategorizationPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Categorization.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. It fills in default session keys and fetches categorizations
    ''' matching the stored criteria in the stored order. It then recreates the seven columns,
    ''' binds, updates the paging labels and shades the sort column. Every handler that changes
    ''' criteria, sort, page or data calls it.
    ''' </summary>
    Sub BindData()

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' A lost session sends the user to login before any query runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim objBiz As Object
        Dim objDS As New DataSet
        Dim strCriteria As String
        Dim intCount As Object

        ' The defaults are criteria "1=1" (all rows), Asc order, and sorting on EAModule, which is
        ' grid column 1.
        If IsNothing(Session("CategorizationSearchCriteria")) Then
            Session.Add("CategorizationSearchCriteria", "1=1")
        End If
        strCriteria = CType(Session("CategorizationSearchCriteria"), String)

        If IsNothing(Session("CategorizationSortOrder")) Then
            Session.Add("CategorizationSortOrder", "Asc")
        End If

        If IsNothing(Session("CategorizationSortColumn")) Then
            Session.Add("CategorizationSortColumn", "EAModule")
        End If

        If IsNothing(Session("CategorizationSortColumnNumber")) Then
            Session.Add("CategorizationSortColumnNumber", 1)
        End If

        ' This business object's EAGet result is read as a DataSet through Tables(0). The order
        ' argument is the column and direction joined by a space, such as "Product Desc", and the
        ' row cap is 99999.
        objBiz = CreateObject("BizClass.NET")
        If CType(Session("CategorizationSortColumn"), String) = "EAModule" Then
            objDS = objBiz.EAGet("Categorizations", "*", CType(Session("CategorizationSearchCriteria"), String), 99999, CType(Session("CategorizationSortColumn"), String) & " " & CType(Session("CategorizationSortOrder"), String), CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        Else
            objDS = objBiz.EAGet("Categorizations", "*", CType(Session("CategorizationSearchCriteria"), String), 99999, CType(Session("CategorizationSortColumn"), String) & " " & CType(Session("CategorizationSortOrder"), String), CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        End If
        ' The total matching row count feeds the "of N" text. The grid itself shows only the
        ' current page.
        intCount = objDS.Tables(0).Rows.Count()

        ' Columns are recreated on every bind, so their order here is what the numbers stored by
        ' SortResults refer to.
        DataGrid1.Columns.Clear()

        ' The ID column is a button whose CommandName is the one DataGrid1_Click checks for. Its
        ' SortExpression lets the ID header sort as well.
        Dim dgcc As New ButtonColumn()
        dgcc.HeaderText = "ID"
        dgcc.DataTextField = "CategorizationID"
        dgcc.CommandName = "CategorizationID_Click"
        dgcc.SortExpression = "CategorizationID"
        dgcc.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(dgcc)

        Dim bcModule As New BoundColumn()
        bcModule.HeaderText = "Module"
        bcModule.DataField = "EAModule"
        bcModule.SortExpression = "EAModule"
        DataGrid1.Columns.Add(bcModule)

        Dim bcTier1 As New BoundColumn()
        bcTier1.HeaderText = "Tier1"
        bcTier1.DataField = "Product"
        bcTier1.SortExpression = "Product"
        DataGrid1.Columns.Add(bcTier1)

        Dim bcTier2 As New BoundColumn()
        bcTier2.HeaderText = "Tier2"
        bcTier2.DataField = "Version"
        bcTier2.SortExpression = "Version"
        DataGrid1.Columns.Add(bcTier2)

        Dim bcTier3 As New BoundColumn()
        bcTier3.HeaderText = "Tier3"
        bcTier3.DataField = "Platform"
        bcTier3.SortExpression = "Platform"
        DataGrid1.Columns.Add(bcTier3)

        Dim bcTier4 As New BoundColumn()
        bcTier4.HeaderText = "Tier4"
        bcTier4.DataField = "DB"
        bcTier4.SortExpression = "DB"
        DataGrid1.Columns.Add(bcTier4)

        Dim bcCompany As New BoundColumn()
        bcCompany.HeaderText = "Company or Group"
        bcCompany.DataField = "Company"
        bcCompany.SortExpression = "Company"
        DataGrid1.Columns.Add(bcCompany)

        DataGrid1.DataSource = objDS.Tables(0)
        DataGrid1.DataBind()

        Dim intStart, intEnd As Integer

        ' With no rows, the grid and page label are hidden and the count text is blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            ' Shows the page as 1-based; for example, CurrentPageIndex 2 gives "Viewing Page 3 of
            ' ...".
            PageLabel1.Text = "Viewing Page " & CInt((DataGrid1.CurrentPageIndex) + 1) & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The range assumes 20 rows per page. On CurrentPageIndex 2, intStart is 3*20-19 = 41,
            ' and with 15 items on that page intEnd is 41+15-1 = 55, giving "Displaying 41-55 of
            ' N".
            intStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            intEnd = (intStart + DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = "Displaying " & CStr(intStart) & "-" & CStr(intEnd) & " of " & intCount & " Categorizations Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ' Shades the header and cells of the sorted column. The stored number must be 0 to 6 to
        ' index one of the seven columns above.
        DataGrid1.Columns(CInt(Session("CategorizationSortColumnNumber"))).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(CInt(Session("CategorizationSortColumnNumber"))).ItemStyle.BackColor = System.Drawing.Color.Gainsboro
        objDS.Dispose()


        objBiz = Nothing

        Exit Sub

PageError:

    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub


    ''' <summary>
    ''' The product step of the tier cascade. It resets Tier2 to Tier4, loads versions for the
    ''' selected module and product, and copies the product into the Product box that Save and
    ''' Search read.
    ''' </summary>
    Private Sub ProductDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductDropDown.SelectedIndexChanged
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset
        Dim arrParams(4) As Object
        Dim strProduct As String

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The blank entry trims to "", so picking it skips the lookup, and the assignment at the
        ' end clears the Product box.
        strProduct = Trim(ProductDropDown.SelectedItem.Value)

        'First fill the VersionDropDown with the correct list of versions associated with the product selected
        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")


        If Trim(strProduct) <> "" Then
            objBiz = CreateObject("EasyAccess.biz")
            objRs = objBiz.getVersionList(EAModule.SelectedItem.Text, strProduct, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

            If Not objRs.EOF Then
                objRs.MoveFirst()
            End If


            While (Not objRs.EOF)
                ' Null and empty versions are skipped, so the placeholder stays the only empty
                ' item.
                If Not IsDBNull(objRs.Fields("Version").Value) Then
                    If objRs.Fields("Version").Value <> "" Then
                        VersionDropDown.Items.Add(CStr(objRs.Fields("Version").Value))
                    End If
                End If

                objRs.MoveNext()
            End While


            objRs.Close()
            objBiz = Nothing
        End If


        ' Uses the item's text, not the trimmed value, for the edit box.
        Product.Text = ProductDropDown.SelectedItem.Text

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Loads platforms for the chosen product and version and records the version in the Version
    ''' box. On both the empty and non-empty result paths, Tier3 and Tier4 are reset to a blank
    ''' entry and Version.Text is set.
    ''' </summary>
    Private Sub VersionDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionDropDown.SelectedIndexChanged
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset
        Dim arrParams(4) As Object

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A blank product or version leaves its array slot unset. The platform and database slots
        ' are passed as single spaces.
        If Trim(ProductDropDown.SelectedItem.Value) <> "" Then arrParams(0) = Trim(ProductDropDown.SelectedItem.Value)
        If Trim(VersionDropDown.SelectedItem.Value) <> "" Then arrParams(1) = VersionDropDown.SelectedItem.Value
        arrParams(2) = " "
        arrParams(3) = " "

        'Fill the PlatformDropDown with the list of platforms associated with the product and version selected
        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.getPlatformList(EAModule.SelectedItem.Text, arrParams, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

        ' When no platforms come back, the lower lists keep only their blank entries, but the
        ' version is still recorded before returning.
        If objRs.EOF Then
            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add("")
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            objRs.Close()
            objBiz = Nothing
            Version.Text = VersionDropDown.SelectedItem.Value
            Exit Sub
        End If

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If Not objRs.EOF Then
            objRs.MoveFirst()
        End If

        While (Not objRs.EOF)
            ' Null and empty platforms are skipped, as with versions above.
            If Not IsDBNull(objRs.Fields("Platform").Value) Then
                If objRs.Fields("Platform").Value <> "" Then
                    PlatformDropDown.Items.Add(objRs.Fields("Platform").Value)
                End If
            End If

            objRs.MoveNext()
        End While


        objRs.Close()
        objBiz = Nothing

        Version.Text = VersionDropDown.SelectedItem.Value

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' The same pattern one tier down. It loads databases for the product, version and platform,
    ''' then records the platform in the Platform box.
    ''' </summary>
    Private Sub PlatformDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlatformDropDown.SelectedIndexChanged
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset
        Dim arrParams(4) As Object

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' All three values are trimmed and passed even when blank; the fourth slot is an empty
        ' string.
        arrParams(0) = Trim(ProductDropDown.SelectedItem.Value)
        arrParams(1) = Trim(VersionDropDown.SelectedItem.Value)
        arrParams(2) = Trim(PlatformDropDown.SelectedItem.Value)
        arrParams(3) = ""

        'First fill the DatabaseDropDown with the correct list of Databases associated with the product and version selected
        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.getDatabaseList(EAModule.SelectedItem.Text, arrParams, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

        ' When no databases come back, Tier4 keeps only its blank entry and the platform is still
        ' recorded.
        If objRs.EOF Then
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            objRs.Close()
            objBiz = Nothing
            Platform.Text = PlatformDropDown.SelectedItem.Value
            Exit Sub
        End If

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If Not objRs.EOF Then
            objRs.MoveFirst()
        End If

        While (Not objRs.EOF)
            If Not IsDBNull(objRs.Fields("DB").Value) Then
                If objRs.Fields("DB").Value <> "" Then
                    DatabaseDropDown.Items.Add(objRs.Fields("DB").Value)
                End If
            End If

            objRs.MoveNext()
        End While


        objRs.Close()
        objBiz = Nothing

        Platform.Text = PlatformDropDown.SelectedItem.Value

        Exit Sub

PageError:

    End Sub

    Private Sub DatabaseDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseDropDown.SelectedIndexChanged

        ' Tier4 is the end of the cascade, so its choice is only copied, trimmed, into the
        ' Database box that Save and Search read.
        Database.Text = Trim(DatabaseDropDown.SelectedItem.Value)

    End Sub

    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDown.SelectedIndexChanged
        ' The same drop-down can hold companies or groups, and either name is copied into the
        ' Company box.
        Company.Text = Trim(CompanyDropDown.SelectedItem.Value)
    End Sub

    ''' <summary>
    ''' Saves the edit boxes as a categorization. Assignments go into arrParams slots 0 to 5, and
    ''' the same values form a WHERE clause for a duplicate check. An empty dbid means an insert
    ''' after that check, while a numeric dbid updates that row without the check.
    ''' </summary>
    Private Sub SaveCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCategorization.Click
        Dim arrParams(255), objDBID As Object
        Dim objBiz, objResult As Object
        Dim objRs As New ADODB.Recordset
        Dim strCriteria As String

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' The admin check is repeated here because Page_Load returning early does not stop
        ' postback event handlers from running.
        If CType(Session("IsAdmin"), Boolean) = False Then
            Exit Sub
        End If

        ' Tier1 is required, and every other field may be empty.
        If Product.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Tier1."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Create insert string in arrParams
        arrParams(0) = "Product = '" & Trim(Replace(Product.Text, "'", "''")) & "'"
        ' Single quotes are doubled so a value such as it's stays inside the SQL string literal as
        ' it''s.
        strCriteria = "Product = '" & Trim(Replace(Product.Text, "'", "''")) & "'"

        ' Empty tiers are both stored and matched as ''.
        If Not IsNothing(Version.Text) And Trim(Version.Text) <> "" Then
            arrParams(1) = "Version = '" & Trim(Replace(Version.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And Version = '" & Trim(Replace(Version.Text, "'", "''")) & "'"
        Else
            arrParams(1) = "Version = ''"
            strCriteria = strCriteria & " And Version = ''"
        End If

        If Not IsNothing(Platform.Text) And Trim(Platform.Text) <> "" Then
            arrParams(2) = "Platform = '" & Trim(Replace(Platform.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And  Platform = '" & Trim(Replace(Platform.Text, "'", "''")) & "'"
        Else
            arrParams(2) = "Platform = ''"
            strCriteria = strCriteria & " And  Platform = ''"
        End If

        If Not IsNothing(Database.Text) And Trim(Database.Text) <> "" Then
            arrParams(3) = "DB = '" & Trim(Replace(Database.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And DB = '" & Trim(Replace(Database.Text, "'", "''")) & "'"
        Else
            arrParams(3) = "DB = ''"
            strCriteria = strCriteria & " And DB = ''"
        End If

        ' An empty company is stored as Null but matched as Null or '', so a row holding either
        ' form counts as a duplicate. For Tier1 "Laptop" and module "Incident" with everything
        ' else blank, the criteria read: Product = 'Laptop' And Version = '' And  Platform = ''
        ' And DB = '' And (Company is Null or Company = '') And EAModule = 'Incident'.
        If Not IsNothing(Company.Text) And Trim(Company.Text) <> "" Then
            arrParams(4) = "Company = '" & Trim(Replace(Company.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And Company = '" & Trim(Replace(Company.Text, "'", "''")) & "'"
        Else
            arrParams(4) = "Company = Null"
            strCriteria = strCriteria & " And (Company is Null or Company = '')"
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            ' The module text is trimmed, so the blank module entry is saved as ''.
            arrParams(5) = "EAModule = '" & Trim(Replace(EAModule.SelectedItem.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And EAModule = '" & Trim(Replace(EAModule.SelectedItem.Text, "'", "''")) & "'"
        Else
            arrParams(5) = "EAModule = ''"
            strCriteria = strCriteria & " And EAModule = ''"
        End If

        'Update Database
        If dbid.Text = "" Then
            'Check whether new Categorization already exists before saving
            objBiz = CreateObject("EasyAccess.biz")
            ' A row cap of 1 is enough, since any returned row means the categorization exists.
            objRs = objBiz.EAGet("Categorizations", "CategorizationID", strCriteria, 1, "CategorizationID", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
            If Not objRs.EOF Then
                objRs.Close()
                objBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Categorization already exists. Please specify a unique Categorization.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            objRs.Close()
            objBiz = Nothing

            objBiz = CreateObject("EasyAccess.biz")
            ' The returned value goes into dbid, so clicking Save again on the same form updates
            ' the new row instead of inserting another.
            objResult = objBiz.EASave("Categorizations", "CategorizationID", arrParams, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
            dbid.Text = CStr(objResult)

        Else
            objDBID = dbid.Text
            ' A dbid that is not numeric ends the handler without saving, because it is spliced
            ' unquoted into the update criteria.
            If Not IsNumeric(objDBID) Then
                Exit Sub
            End If
            Dim strIPAddress As String = CType(Session("LoginID"), String)
            objBiz = CreateObject("EasyAccess.biz")
            objResult = objBiz.EAupdate(objDBID, "Categorizations", "CategorizationID = " & objDBID, strIPAddress, arrParams, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        End If


        objBiz = Nothing
        ' Rebinding shows the saved row. The labels then switch to modify mode, and any pending
        ' delete confirmation is cancelled.
        BindData()

        SaveCategorization.Text = "Modify Categorization"

        DeleteCategorization.Enabled = True
        DeleteCategorization.Text = "Delete Categorization"
        No.Enabled = False
        Yes.Enabled = False

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' The first step of a two-step delete. It only checks that a row is highlighted, then enables
    ''' Yes and No and locks itself showing "Are You Sure?". Nothing is deleted here.
    ''' </summary>
    Private Sub DeleteCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCategorization.Click
        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If IsNothing(Session("HighlightedCategorizationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Categorization to delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Yes.Enabled = True
        No.Enabled = True
        DeleteCategorization.Text = "Are You Sure?"
        DeleteCategorization.Enabled = False

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' Confirms the delete. It repeats the admin and selection checks and deletes by the key saved
    ''' at the row click, not by the on-page position. It then clears the selection keys, resets to
    ''' page 0 and reloads.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim strCriteria As String
        Dim objRs, objBiz As Object

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If CType(Session("IsAdmin"), Boolean) = False Then
            Exit Sub
        End If

        If IsNothing(Session("HighlightedCategorizationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Categorization to delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        strCriteria = "CategorizationID = " & Session("HighlightedCategorizationDBID")

        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.EADelete("Categorizations", strCriteria, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

        objBiz = Nothing

        ' Removing the selection and lock keys keeps the reloaded page from trying to load the
        ' removed record.
        Session.Remove("HighlightedCategorizationID")
        Session.Remove("HighlightedCategorizationDBID")
        Session.Remove("RecordLockCategorizationID")

        Session.Remove("HighlightedCategorizationID")
        Session.Remove("RecordLockCategorizationID")
        Session.Remove("CategorizationPageIndex")
        Session.Add("CategorizationPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        No.Enabled = False
        Yes.Enabled = False
        DeleteCategorization.Text = "Delete Categorization"
        DeleteCategorization.Enabled = True
        SaveCategorization.Text = "Save Categorization"

        Response.Redirect("Categorization.aspx")

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by disabling Yes and No and restoring the Delete button.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        No.Enabled = False
        Yes.Enabled = False
        DeleteCategorization.Text = "Delete Categorization"
        DeleteCategorization.Enabled = True
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' Abandoning the session drops every key, including LoggedIn, so the login page starts
        ' fresh.
        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Reports whether the session's LoginID is still signed in. It looks the ID up in Agents and,
    ''' if no row is found, in LDAPLogin, reading Status with a row cap of 1. No record gives False,
    ''' and Status "Logged Out" gives False. A null Status gives False for an agent but True for an
    ''' LDAP login.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim objRs, objBiz As Object
        Dim strLoginID As String

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        ' The ID is compared as a quoted string, so its quotes are doubled first.
        strLoginID = Replace(CType(Session("LoginID"), String), "'", "''")

        'S31233 - SQL Injection
        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        If objRs.EOF Then
            StillLoggedIn = False
            objRs.Close()
            objBiz = Nothing

            objBiz = CreateObject("EasyAccess.biz")
            objRs = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
            If objRs.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(objRs.Fields("Status").Value) AndAlso objRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
            objRs.Close()
            objBiz = Nothing
            Exit Function
        End If

        ' An agent row exists, so its Status decides the result; for example, "Logged In" gives
        ' True.
        objRs.MoveFirst()
        If IsDBNull(objRs.Fields("Status").Value) Then
            StillLoggedIn = False
        Else
            If objRs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If

        objRs.Close()
        objBiz = Nothing

        Exit Function

PageError:

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        Response.Redirect("ChangePassword.aspx")

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to "True" and leaves it in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets Priority1Redirect to "True" and leaves it in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets StartNewIncident to "True" and leaves it in session before opening Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console page address is read from session rather than fixed here.
        Response.Redirect(CType(Session("ConsolePage"), String))
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click
        Response.Redirect("Agents.aspx")
    End Sub



    ''' <summary>
    ''' Fills the shared Company drop-down with companies sorted by name, replacing whatever it
    ''' held. With no companies, only the blank entry remains.
    ''' </summary>
    Private Sub ShowCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCompany.Click
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")

        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.getCompanies(CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        If objRs.EOF Then
            objRs.Close()
            objBiz = Nothing
            Exit Sub
        End If
        objRs.Sort = "CompanyName ASC"
        objRs.MoveFirst()
        While (Not objRs.EOF)
            CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(CType(objRs.Fields("CompanyName").Value, String), CType(objRs.Fields("CompanyName").Value, String)))
            objRs.MoveNext()
        End While
        objRs.Close()
        objBiz = Nothing

        Exit Sub

PageError:
    End Sub

    ''' <summary>
    ''' Fills the same drop-down with active group names instead, which is why the grid's last
    ''' column is headed "Company or Group". The chosen name is saved in the Company column either
    ''' way.
    ''' </summary>
    Private Sub ShowGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowGroups.Click
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")

        objBiz = CreateObject("EasyAccess.biz")
        ' Only groups whose GroupStatus is 'Active' are listed, capped at 9999 rows.
        objRs = objBiz.EAGet("Groups", "GroupName", "GroupStatus = 'Active'", 9999, "GroupName ASC", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        If objRs.EOF Then
            objRs.Close()
            objBiz = Nothing
            Exit Sub
        End If
        objRs.Sort = "GroupName ASC"
        objRs.MoveFirst()
        While (Not objRs.EOF)
            CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(CType(objRs.Fields("GroupName").Value, String), CType(objRs.Fields("GroupName").Value, String)))
            objRs.MoveNext()
        End While
        objRs.Close()
        objBiz = Nothing

        Exit Sub

PageError:
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    ''' <summary>
    ''' The top of the cascade. It rebuilds Tier1 from the products for the chosen module, resets
    ''' Tier2 to Tier4 to blanks, and removes the RecordLockGroupAssignmentID key.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        'First fill the ProductDropDown with the correct list of products associated with the current module
        ProductDropDown.Items.Clear()
        ProductDropDown.Items.Add("")

        objBiz = CreateObject("EasyAccess.biz")
        objRs = objBiz.getProductList(EAModule.SelectedItem.Text, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)
        ' With no products, the method returns after clearing only Tier1, so Tier2 to Tier4 keep
        ' their old items.
        If objRs.EOF Then
            objRs.Close()
            objBiz = Nothing
            Exit Sub
        End If

        objRs.Sort = "Product ASC"
        objRs.MoveFirst()
        While (Not objRs.EOF)
            ProductDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(CType(objRs.Fields("Product").Value, String), CType(objRs.Fields("Product").Value, String)))
            objRs.MoveNext()
        End While
        objRs.Close()
        objBiz = Nothing
        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        Session.Remove("RecordLockGroupAssignmentID")

        Exit Sub

PageError:
    End Sub
    
    ''' <summary>
    ''' Inserts the current edit boxes as a new categorization whatever dbid holds, so a loaded
    ''' record can be copied and altered. It uses the same criteria and duplicate check as
    ''' SaveCategorization.
    ''' </summary>
    Private Sub SaveCopyToNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCopyToNew.Click
        Dim arrParams(255), objResult As Object
        Dim objBiz As Object
        Dim objRs As New ADODB.Recordset
        Dim strCriteria As String

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If CType(Session("IsAdmin"), Boolean) = False Then
            Exit Sub
        End If

        If Trim(Product.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Tier1."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check whether new Categorization already exists before saving

        'Create insert string in arrParams
        arrParams(0) = "Product = '" & Trim(Replace(Product.Text, "'", "''")) & "'"
        ' Quotes are doubled as in SaveCategorization, and empty tiers become '' while an empty
        ' company becomes Null.
        strCriteria = "Product = '" & Trim(Replace(Product.Text, "'", "''")) & "'"

        If Not IsNothing(Version.Text) And Trim(Version.Text) <> "" Then
            arrParams(1) = "Version = '" & Trim(Replace(Version.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And Version = '" & Trim(Replace(Version.Text, "'", "''")) & "'"
        Else
            arrParams(1) = "Version = ''"
            strCriteria = strCriteria & " And Version = ''"
        End If

        If Not IsNothing(Platform.Text) And Trim(Platform.Text) <> "" Then
            arrParams(2) = "Platform = '" & Trim(Replace(Platform.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And  Platform = '" & Trim(Replace(Platform.Text, "'", "''")) & "'"
        Else
            arrParams(2) = "Platform = ''"
            strCriteria = strCriteria & " And  Platform = ''"
        End If

        If Not IsNothing(Database.Text) And Trim(Database.Text) <> "" Then
            arrParams(3) = "DB = '" & Trim(Replace(Database.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And DB = '" & Trim(Replace(Database.Text, "'", "''")) & "'"
        Else
            arrParams(3) = "DB = ''"
            strCriteria = strCriteria & " And DB = ''"
        End If

        If Not IsNothing(Company.Text) And Trim(Company.Text) <> "" Then
            arrParams(4) = "Company = '" & Trim(Replace(Company.Text, "'", "''")) & "'"
            strCriteria = strCriteria & " And Company = '" & Trim(Replace(Company.Text, "'", "''")) & "'"
        Else
            arrParams(4) = "Company = Null"
            strCriteria = strCriteria & " And (Company is Null or Company = '')"
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            arrParams(5) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
            strCriteria = strCriteria & " And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
        Else
            arrParams(5) = "EAModule = ''"
            strCriteria = strCriteria & " And EAModule = ''"
        End If

        objBiz = CreateObject("EasyAccess.biz")
        ' Any returned row means an identical categorization already exists, and the insert is
        ' refused.
        objRs = objBiz.EAGet("Categorizations", "CategorizationID", strCriteria, 1, "CategorizationID", CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

        If Not objRs.EOF Then
            objRs.Close()
            objBiz = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Categorization already exists. Please specify a unique Categorization.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        objRs.Close()
        objBiz = Nothing

        'Update Database
        objBiz = CreateObject("EasyAccess.biz")
        ' The result is not written to dbid, so the form still points at the record it was copied
        ' from, and the button labels stay as they were.
        objResult = objBiz.EASave("Categorizations", "CategorizationID", arrParams, CType(Session("LoginType"), String), CType(Session("LoginID"), String), Session.SessionID)

        objBiz = Nothing
        BindData()

        Exit Sub

PageError:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Builds search criteria from the edit boxes and stores them for BindData. Tiers and company
    ''' match by prefix with Like, the module must match exactly, and filters are joined with And.
    ''' For example, Tier1 "Lap" with module "Asset" gives "Product Like 'Lap%' And EAModule =
    ''' 'Asset'".
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        Dim strCriteria As String

        If CType(Session("Tracing"), String) = "False" Then
            On Error GoTo PageError
        End If

        If Not IsNothing(Product.Text) And Trim(Product.Text) <> "" Then
            strCriteria = "Product Like '" & Trim(Replace(Product.Text, "'", "''")) & "%'"
        End If

        If Not IsNothing(Version.Text) And Trim(Version.Text) <> "" Then
            ' An unassigned string has length 0, so the first filter present starts the clause
            ' without a leading And.
            If Len(strCriteria) < 1 Then
                strCriteria = "Version Like '" & Trim(Replace(Version.Text, "'", "''")) & "%'"
            Else
                strCriteria = strCriteria & " And Version Like '" & Trim(Replace(Version.Text, "'", "''")) & "%'"
            End If
        End If

        If Not IsNothing(Platform.Text) And Trim(Platform.Text) <> "" Then
            If Len(strCriteria) < 1 Then
                strCriteria = "Platform Like '" & Trim(Replace(Platform.Text, "'", "''")) & "%'"
            Else
                strCriteria = strCriteria & " And Platform Like '" & Trim(Replace(Platform.Text, "'", "''")) & "%'"
            End If
        End If

        If Not IsNothing(Database.Text) And Trim(Database.Text) <> "" Then
            If Len(strCriteria) < 1 Then
                strCriteria = "DB Like '" & Trim(Replace(Database.Text, "'", "''")) & "%'"
            Else
                strCriteria = strCriteria & " And DB Like '" & Trim(Replace(Database.Text, "'", "''")) & "%'"
            End If
        End If

        If Not IsNothing(Company.Text) And Trim(Company.Text) <> "" Then
            If Len(strCriteria) < 1 Then
                strCriteria = "Company Like '" & Trim(Replace(Company.Text, "'", "''")) & "%'"
            Else
                strCriteria = strCriteria & " And Company Like '" & Trim(Replace(Company.Text, "'", "''")) & "%'"
            End If
        End If

        ' AndAlso checks SelectedItem before its Text is read. The blank module entry trims to ""
        ' and adds no filter.
        If Not IsNothing(EAModule.SelectedItem) AndAlso Trim(EAModule.SelectedItem.Text) <> "" Then
            If Len(strCriteria) < 1 Then
                strCriteria = "EAModule = '" & Trim(Replace(EAModule.SelectedItem.Text, "'", "''")) & "'"
            Else
                strCriteria = strCriteria & " And EAModule = '" & Trim(Replace(EAModule.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If

        ' With nothing filled in, "1=1" lists every categorization.
        If Len(strCriteria) = 0 Then
            strCriteria = "1=1"
        End If
        Session.Remove("CategorizationSearchCriteria")
        Session.Add("CategorizationSearchCriteria", strCriteria)

        ' The stored page index is removed and the grid set to page 0, so results start at the
        ' first page. The highlight is dropped because the row set changes.
        Session.Remove("CategorizationPageIndex")
        DataGrid1.CurrentPageIndex = 0

        Session.Remove("HighlightedCategorizationID")
        BindData()

        Exit Sub

PageError:
    End Sub

End Class
