Imports System.Web
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class ComponentSearch
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds Request("ASP.NET_SessionID"), read in Page_Load. DataGrid1_Click compares it with the
    ''' application-wide ComponentSubmitterSessionID to tell whether this session made the latest
    ''' component change. Request searches the query string, form, cookies and server variables in
    ''' turn, and it gives Nothing when none of them has that name.
    ''' </summary>
    Dim CurrentSession As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on Init, before Page_Load. InitializeComponent has an empty body, so this handler does
    ''' no work of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, first visits and postbacks. The steps run in this order: send
    ''' contacts away, check the login and permissions, fill each empty drop-down once, restore or
    ''' save the search settings, build a filter key and clear the grid when it has changed,
    ''' validate the free-form criteria, then bind results through PopulateTable. The Count &lt; 1
    ''' guards mean each list is loaded from the database only while it has no items.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the session's Tracing value is "False", any runtime error jumps to the empty
        ' ErrorHandler label at the end, and the rest of the load is skipped without a message.
        ' With any other value, errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact logins, LDAP contacts included, never get past this point and are sent to the
        ' console page stored in their session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        CurrentSession = Request("ASP.NET_SessionID")
        ' Cleared first so that a message box script set by an earlier request does not show
        ' again. Later steps may set it anew.
        ErrorMessage.Text = ""
        ' A missing LoggedIn value means the session has no login, so the login page is told it
        ' was a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Applies the stored culture identifier to the session when one exists. A value of 0 is
        ' treated as unset and the server default is kept. The culture affects how IsDate and the
        ' Date conversions in QuickSearch_Click read the date boxes.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' StillLoggedIn returns False for a Logged Out status, for no matching row, or for an
        ' error trapped by its handler.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' Read permission on the Asset module is required to use the page. The login id is passed
        ' with single quotes doubled, the same escaping this class applies before putting values
        ' inside quoted SQL literals.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Tooltips and translated captions are set only on the first request. After that, the
        ' controls' saved state carries them across postbacks.
        If IsPostBack = False Then
            LoadTooltips()
        End If
        If Session("Language") <> "English" And IsPostBack = False Then
            Translate()
        End If

        ' biz holds each late-bound business object created below and is set to Nothing after each
        ' list is filled. rs receives each recordset in turn.
        Dim biz As Object
        Dim rs As New Recordset

        ' Asset list: a blank first item, so that index 0 means no asset filter, then every asset
        ' with an AssetID above 0. Each ListItem is built from text alone, so its Value equals its
        ' Text. QuickSearch_Click reads SelectedItem.Text.
        If AssetID.Items.Count < 1 Then
            AssetID.Items.Clear()
            AssetID.Items.Add(" ")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Asset", "AssetID, Asset, AssetName", "AssetID > 0", 99999, "Asset",
                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is tried only when rows exist, because moving on an empty ADO recordset
            ' raises an error. For no rows, the loop ends at once.
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do Until rs.EOF
                AssetID.Items.Add(New ListItem(rs.Fields("Asset").Value))
                rs.MoveNext()
            Loop
            rs.Close()
            biz = Nothing
        End If

        ' Component statuses go in after a blank item, sorted by the Status field before they are
        ' copied into the drop-down.
        If StatusDropDownList.Items.Count < 1 Then
            StatusDropDownList.Items.Add(" ")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.getStatusList("Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "Status Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do Until rs.EOF
                StatusDropDownList.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            biz = Nothing
        End If

        ' Impact values for the Component module. Text and value are both the impact name, so
        ' QuickSearch_Click can filter on SelectedItem.Value directly.
        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Impact", "Impact", "EAModule='Component'", 9999, "ImpactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do Until rs.EOF
                    Impact.Items.Add(New ListItem(rs.Fields("Impact").Value, rs.Fields("Impact").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If

        ' Supplier and Manufacturer each list every company name ("1=1" selects all rows) under an
        ' empty first item. Trim treats this "" item the same as the " " items used by the other
        ' lists, so either counts as no filter.
        If Supplier.Items.Count < 1 Then
            Supplier.Items.Add("")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do Until rs.EOF
                    Supplier.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If

        If Manufacturer.Items.Count < 1 Then
            Manufacturer.Items.Add("")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do Until rs.EOF
                    Manufacturer.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If

        ' Priority items show PriorityValue but hold PriorityID as their value, ordered by ID. The
        ' filter key built later in Page_Load uses the ID, while QuickSearch_Click matches on the
        ' displayed text.
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.getPriorityList("Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "PriorityID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
                Do Until rs.EOF
                    Priority.Items.Add(New ListItem(rs.Fields("PriorityValue").Value, rs.Fields("PriorityID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If

        ' Saved free-form criteria visible to this user: rows for the Component module whose
        ' AgentID is Global or the current login id. The login id has its quotes doubled because
        ' it sits inside a quoted SQL literal.
        If PreSavedCriteria.Items.Count < 1 Then
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("SearchCriteria", "Criteria",
                           "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = 'Component'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Add(" ")
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do Until rs.EOF
                ' Null criteria rows are skipped, since turning DBNull into item text would raise
                ' a conversion error.
                If Not IsDBNull(rs.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(rs.Fields("Criteria").Value)
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            biz = Nothing
        End If


        ' Attribute names are the union of predefined component attributes and attributes already
        ' recorded on components. UNION removes duplicates, and the final ORDER BY sorts the
        ' combined set.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Component' union select Distinct Attribute from Attribute WHERE EAModule = 'Component'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do Until rs.EOF
                    AttributesList.Items.Add(New ListItem(rs.Fields("AttributeName").Value, rs.Fields("AttributeName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If

        ' Holds only an empty item until an attribute is chosen.
        ' AttributesList_SelectedIndexChanged refills it.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' Fixed sort choices. Index 5 is StartDate and SortOrder index 0 is Descending, so a first
        ' visit sorts newest start date first. ClearButton_Click resets both to index 0, which is
        ' ContactID, Descending.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("ContactID")
            SortBy.Items.Add("ContactPhone")
            SortBy.Items.Add("CompanyName")
            SortBy.Items.Add("ComponentID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 5
            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        ' On a postback, the EASrchInfo cookie is written when Save Search is ticked. On a first
        ' request it is read back, unless saved GoneOut state in the session takes priority.
        If IsPostBack Then
            Dim c As HttpCookie = Request.Cookies("EASrchInfo")
            If SaveSrchCheckBox.Checked = True Then
                ' A new cookie gets keys only for non-blank selections, while the SortBy and
                ' SortOrder indexes are always stored. Expires set to DateTime.MaxValue makes it a
                ' persistent cookie rather than one that ends with the browser session.
                If c Is Nothing Then
                    c = New HttpCookie("EASrchInfo")
                    If IsNothing(Priority.SelectedItem.Value) = False And Trim(Priority.SelectedItem.Value) <> "" Then
                        c.Values.Add("Priority", Priority.SelectedItem.Value)
                    End If
                    If IsNothing(StatusDropDownList.SelectedItem.Value) = False And Trim(StatusDropDownList.SelectedItem.Value) <> "" Then
                        c.Values.Add("Status", StatusDropDownList.SelectedItem.Value)
                    End If
                    If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
                        c.Values.Add("AdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    ' Indexes are stored, not text, so reordering the SortBy or SortOrder items
                    ' would change what a saved cookie restores.
                    c.Values.Add("SortBy", SortBy.SelectedIndex)
                    c.Values.Add("SortOrder", SortOrder.SelectedIndex)
                    c.Expires = DateTime.MaxValue
                    Response.Cookies.Add(c)
                Else
                    ' An existing cookie is updated in place. A blank selection removes its key so
                    ' an old value is not restored later, and Set replaces a value rather than
                    ' adding a second one. Response.Cookies.Set sends the changed cookie back to
                    ' the browser.
                    If IsNothing(Priority.SelectedItem.Value) = True Or Trim(Priority.SelectedItem.Value) = "" Then
                        c.Values.Remove("Priority")
                    Else
                        c.Values.Set("Priority", Priority.SelectedItem.Value)
                    End If
                        If IsNothing(StatusDropDownList.SelectedItem.Value) = True Or Trim(StatusDropDownList.SelectedItem.Value) = "" Then
                            c.Values.Remove("Status")
                        Else
                            c.Values.Set("Status", StatusDropDownList.SelectedItem.Value)
                        End If
                        If IsNothing(AdvancedSearchCriteria.Text) = True Or Trim(AdvancedSearchCriteria.Text) = "" Then
                            c.Values.Remove("AdvCriteria")
                        Else
                            c.Values.Set("AdvCriteria", AdvancedSearchCriteria.Text)
                        End If
                        c.Values.Set("SortBy", SortBy.SelectedIndex)
                        c.Values.Set("SortOrder", SortOrder.SelectedIndex)
                        c.Expires = DateTime.MaxValue
                        Response.Cookies.Set(c)
                    If Not c Is Nothing And SaveSrchCheckBox.Checked = False Then
                        c.Expires = Now()
                        Response.Cookies.Set(c)
                    End If
                End If
            Else
                ' Returning after GoneOut saved the state: selections, the checkbox and the grid
                ' page come from the session instead of the cookie. FindByValue returns Nothing
                ' for an unknown value, IndexOf then gives -1, and a SelectedIndex of -1 clears
                ' the selection.
                If Session("GoneOut") = "True" Then
                    Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
                    AdvancedSearchCriteria.Text = Session("Advanced")
                    SortBy.SelectedIndex = Session("SortBy")
                    SortOrder.SelectedIndex = Session("SortOrder")
                    SaveSrchCheckBox.Checked = Session("SaveSrch")
                    DataGrid1.CurrentPageIndex = Session("PageNum")
                ElseIf Not c Is Nothing Then
                    SaveSrchCheckBox.Checked = True
                    If c.Values("Priority") <> Nothing And Trim(c.Values("Priority")) <> "" Then
                        Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(c.Values("Priority")))
                    End If
                    If c.Values("Status") <> Nothing And Trim(c.Values("Status")) <> "" Then
                        StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(c.Values("Status")))
                    End If
                    If c.Values("AdvCriteria") <> Nothing And Trim(c.Values("AdvCriteria")) <> "" Then
                        AdvancedSearchCriteria.Text = c.Values("AdvCriteria")
                    End If
                    SortBy.SelectedIndex = c.Values("SortBy")
                    SortOrder.SelectedIndex = c.Values("SortOrder")
                    SaveSrchCheckBox.Checked = False
                End If
            End If
        End If

        ' EASrchWhere is a key for the current drop-down and free-form selections. It is compared
        ' with the key saved by the previous request to decide whether old results should be
        ' cleared; it is not the query that BindData runs. Example: priority ID 2 with status Open
        ' gives "Priority = 2 And Status = 'Open'".
        Dim EASrchWhere As String = ""

        If Trim(Priority.SelectedItem.Value) <> "" Then
            If EASrchWhere = "" Then
                EASrchWhere = "Priority = " & Priority.SelectedItem.Value
            Else
                EASrchWhere = EASrchWhere + " And Priority = " & Priority.SelectedItem.Value
            End If
        End If

        If Trim(StatusDropDownList.SelectedItem.Value) <> "" Then
            If EASrchWhere = "" Then
                EASrchWhere = "Status = '" & StatusDropDownList.SelectedItem.Value & "'"
            Else
                EASrchWhere = EASrchWhere + " And Status = '" & StatusDropDownList.SelectedItem.Value & "'"
            End If
        End If

        ' Free-form text is wrapped in parentheses, so an OR inside it stays grouped when more
        ' conditions are joined with And.
        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If Len(EASrchWhere) < 1 Then
                EASrchWhere = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                EASrchWhere = EASrchWhere & " And (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        ' Contact logins would be limited to their own rows, with the id escaped by doubling
        ' quotes.
        If Session("LoginType") = "Contact" Then
            If Len(EASrchWhere) < 1 Then
                EASrchWhere = "ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            Else
                EASrchWhere = EASrchWhere + " And ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            End If
        End If


        ' Results are cleared when the request is not a GoneOut return and any of these differ
        ' from the previous request: the filter key, the sort field (a stored CompanyName or a
        ' selected Department does not count), or the first three letters of the sort order.
        ' Comparing three letters lets the "Desc" that PopulateTable stores in place of
        ' "Descending" still match the drop-down text. Example: previous key "Status = 'Open'",
        ' now "Status = 'Closed'": the grid is emptied, hidden and set to page 0.
        If Session("GoneOut") <> "True" _
            And ((Not Session("gbl_ComponentSearchCriteriaString") = EASrchWhere) _
                Or (Not Session("gbl_ComponentSortByField") = SortBy.SelectedItem.Text _
                    And Not Session("gbl_ComponentSortByField") = "CompanyName" _
                    And Not SortBy.SelectedItem.Text = "Department") _
                Or (Not Left(Session("gbl_ComponentSortByOrder"), 3) = Left(SortOrder.SelectedItem.Text, 3))) Then
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            PageLabel1.Text = ""
            PageLabel1.Visible = False
            DataGrid1.Visible = False
        End If
        ' Saves this request's key, sort field and sort order for the next comparison. GoneOut
        ' goes back to "False", so a later ordinary request no longer skips the reset.
        Session.Remove("gbl_ComponentSearchCriteriaString")
        Session.Add("gbl_ComponentSearchCriteriaString", EASrchWhere)
        Session.Remove("gbl_ComponentSortByField")
        Session.Add("gbl_ComponentSortByField", SortBy.SelectedItem.Text)
        Session.Remove("gbl_ComponentSortByOrder")
        Session.Add("gbl_ComponentSortByOrder", SortOrder.SelectedItem.Text)
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        ' Free-form text must pass both IsPlainCriteria and the business object's CheckCriteria
        ' for the Component module. OrElse skips the remote check when the local one already
        ' fails. On failure, a VBScript MsgBox script is put in ErrorMessage and loading stops
        ' before any results are bound.
        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            Dim BizCriteria As String
            BizCriteria = AdvancedSearchCriteria.Text

            biz = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(BizCriteria) OrElse Not CBool(biz.CheckCriteria("Component", BizCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)) Then
                ' The message is looked up in Application state under the session language
                ' followed by the English phrase. The dialog title comes from the session's
                ' MsgBoxTitle.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
                                    Application(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") &
                                    """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If


        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        ' Restores the grid page saved by paging or by QuickSearch_Click before binding, so a
        ' postback shows the same page.
        If Not IsNothing(Session("ComponentSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("ComponentSearchDatagridPage")
        End If

        ' PopulateTable checks permission again, shortens the stored sort order, then calls
        ' BindData. BindData queries with the criteria QuickSearch_Click stored in
        ' ComponentSearchTabCriteria, not with EASrchWhere.
        PopulateTable()

        ' The results timestamp is set here only on a first request. DataGrid1_Click compares it
        ' with the application's ComponentDBTimestamp to detect stale results.
        If Not Page.IsPostBack Then
            Session.Remove("ComponentSearchResultsTimestamp")
            Session.Add("ComponentSearchResultsTimestamp", Now())
        End If

        If Not Page.IsPostBack Then
            SetLoginView()
        End If
        If Not Page.IsPostBack Then
            ' Records the referring URL as LastPage on first arrival. Without a referrer, the key
            ' stays removed.
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Replaces each caption with the Application state entry keyed by the session language, a
    ''' space and the English text. For example, a Language of "French" reads the key "French
    ''' Search" for the search button.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Search")
        Component.Text = Application(Session("Language") & " Component")
        Asset.Text = Application(Session("Language") & " Asset")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Finances.Text = Application(Session("Language") & " Finances")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        QuickSearchLabel.Text = Application(Session("Language") & " Component Search")
        ComponentLabel.Text = Application(Session("Language") & " Component")
        Label1.Text = Application(Session("Language") & " Location")
        ReceivedDateLabel.Text = Application(Session("Language") & " Received Date")
        DeployedDateLabel.Text = Application(Session("Language") & " Deployed Date")
        AvailabilityDateLabel.Text = Application(Session("Language") & " Availability Date")
        ClearButton.Text = Application(Session("Language") & " Clear")
        OwnerLabel.Text = Application(Session("Language") & " Component Name")
        AssetIDLabel.Text = Application(Session("Language") & " AssetID")
        SupplierLabel.Text = Application(Session("Language") & " Supplier")
        ManufacturerLabel.Text = Application(Session("Language") & " Manufacturer")
        PurchaseOrderLabel.Text = Application(Session("Language") & " Purchase Order")
        StatusLabel2.Text = Application(Session("Language") & " Status")
        ImpactLabel.Text = Application(Session("Language") & " Impact")
        PriorityLabel.Text = Application(Session("Language") & " Priority")
        CommentLabel.Text = Application(Session("Language") & " Comment")
        SortByLabel.Text = Application(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application(Session("Language") & " Sort Order")
        SearchCriteriaLabel.Text = Application(Session("Language") & " FreeForm SQL")
        CreateNewComponent.Text = Application(Session("Language") & " Create New Component")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        AssetConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application(Session("Language") & " Create New Asset")
        Logout.Text = Application(Session("Language") & " Logout")
        QuickSearch.Text = Application(Session("Language") & " Search")
        Label5.Text = Application(Session("Language") & " Attribute")
        Label3.Text = Application(Session("Language") & " Attribute Value")
    End Sub

    ''' <summary>
    ''' Tooltips are set only for English. For other languages the controls keep the tooltips they
    ''' already have.
    ''' </summary>
    Private Sub LoadTooltips()
        If Session("Language") = "English" Then
            QuickSearch.ToolTip = "Click here to perform the Search"
            SearchButton.ToolTip = "Current Page - Search Components"
            Asset.ToolTip = "Click here to manage Assets"
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = AdvancedSearchCriteria.ToolTip
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            SortBy.ToolTip = "Select which field the Search Results will sort by"
            SortByLabel.ToolTip = SortBy.ToolTip
            SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            SortOrderLabel.ToolTip = SortOrder.ToolTip
            PriorityLabel.ToolTip = "Please select the Priority to search for"
            SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            DataGrid1.ToolTip = "Click on a Component ID to go to that Component"
        End If
    End Sub

    ''' <summary>
    ''' Builds a WHERE clause from every search field, stores it as ComponentSearchTabCriteria,
    ''' resets paging and binds the grid. Validation comes first. Invalid free-form or saved
    ''' criteria leave the stored criteria as they were. An invalid date removes them, so the next
    ''' BindData falls back to "1=2" and shows nothing.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim theComponentValue As String = ""
        ' Every condition is joined with this operator. No form field is ever combined with OR.
        Dim [Operator] As String = " And "
        Dim EASortbyValue As String
        Dim EASortOrderValue As String
        Dim EASortColumnOrderValue As String
        Dim DateValue As Date
        Dim strDateValue As String

        'Check to make sure the Advanced Criteria isn't breaking the rules of SQL Where syntax.
        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            Dim SearchCriteria As String
            Dim AdvCriteriaEval As Boolean
            SearchCriteria = AdvancedSearchCriteria.Text

            Dim biz As Object = CreateObject("EasyAccess.biz")
            ' AndAlso skips the business object's CheckCriteria when IsPlainCriteria already
            ' rejects the text. The late-bound result is converted to Boolean on assignment.
            AdvCriteriaEval = IsPlainCriteria(SearchCriteria) AndAlso biz.CheckCriteria("Component", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            biz = Nothing
            If Not AdvCriteriaEval Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
                                    Application(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") &
                                    """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If


        'Check to make sure the Predefined Criteria isn't breaking the rules of SQL Where syntax.
        If IsNothing(PreSavedCriteria.SelectedItem) = False AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
            ' A chosen saved criterion is checked the same way. On failure, the previous results
            ' are bound again with BindData so the grid stays visible under the message.
            Dim PreCriteria As String
            PreCriteria = PreSavedCriteria.SelectedItem.Text
            Dim biz As Object = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(PreCriteria) OrElse Not CBool(biz.CheckCriteria("Component", PreCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Predefined Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                BindData()
                Exit Sub
            End If
        End If

        'Validating the form's entries.
        If IsNothing(ReceivedDate) = False AndAlso IsDate(ReceivedDate.Text) = False And ReceivedDate.Text <> "" Then
            ' A non-empty date box that IsDate rejects stops the search. Empty boxes pass, and
            ' valid ones are converted further down.
            Session.Remove("ComponentSearchTabCriteria")
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Received Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If IsNothing(DeployedDate) = False AndAlso IsDate(DeployedDate.Text) = False And DeployedDate.Text <> "" Then
            Session.Remove("ComponentSearchTabCriteria")
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Deployed Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If IsNothing(AvailabilityDate) = False AndAlso IsDate(AvailabilityDate.Text) = False And AvailabilityDate.Text <> "" Then
            Session.Remove("ComponentSearchTabCriteria")
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Availability Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Text fields become LIKE '%value%' substring matches after trimming and doubling single
        ' quotes, so an entry such as x'y becomes 'x''y' and stays inside the literal. Each
        ' condition starts the clause when it is empty and is otherwise appended after the
        ' operator.
        If Trim(ComponentID.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Component Like '%" & Replace(Trim(ComponentID.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Component Like '%" & Replace(Trim(ComponentID.Text), "'", "''") & "%'"
            End If
        End If

        ' Free-form text is added in parentheses without escaping, since it is a whole WHERE
        ' fragment that was validated above.
        If Trim(AdvancedSearchCriteria.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            Else
                theComponentValue = theComponentValue & [Operator] & "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            End If
        End If

        ' A saved criterion is appended the same way as free-form text, in parentheses and
        ' unescaped.
        If IsNothing(PreSavedCriteria.SelectedItem) = False AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
            If Len(theComponentValue) < 1 Then
                theComponentValue = "(" & PreSavedCriteria.SelectedItem.Text & ")"
            Else
                theComponentValue = theComponentValue & " " & [Operator] & " (" & PreSavedCriteria.SelectedItem.Text & ")"
            End If
        End If

        ' The asset drop-down's displayed text is matched as a substring of ComponentAssetID. The
        ' blank first item trims to empty and adds nothing.
        If Trim(AssetID.SelectedItem.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "ComponentAssetID Like '%" & Replace(Trim(AssetID.SelectedItem.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "ComponentAssetID Like '%" & Replace(Trim(AssetID.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Location.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Location Like '%" & Replace(Trim(Location.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Location Like '%" & Replace(Trim(Location.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(PurchaseOrder.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "PartNumber Like '%" & Replace(Trim(PurchaseOrder.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "PartNumber Like '%" & Replace(Trim(PurchaseOrder.Text), "'", "''") & "%'"
            End If
        End If

        ' A valid date becomes Year-Month-Day without zero padding, so month 3 gives "-3-". The
        ' condition runs from the start of that day to 23:59:59, so any time on the chosen day
        ' matches. IsDate was checked above, so the implicit conversion uses the same session
        ' culture.
        If Trim(ReceivedDate.Text).Length <> 0 Then
            DateValue = ReceivedDate.Text
            strDateValue = Year(DateValue) & "-" & Month(DateValue) & "-" & Day(DateValue)
            If theComponentValue = "" Then
                theComponentValue = "ReceivedDate >= '" & strDateValue & "' And ReceivedDate <= '" & strDateValue & " 23:59:59'"
            Else
                theComponentValue = theComponentValue + [Operator] & "ReceivedDate >= '" & strDateValue & "' And ReceivedDate <= '" & strDateValue & " 23:59:59'"
            End If
        End If

        If Trim(DeployedDate.Text).Length <> 0 Then
            DateValue = DeployedDate.Text
            strDateValue = Year(DateValue) & "-" & Month(DateValue) & "-" & Day(DateValue)
            If theComponentValue = "" Then
                theComponentValue = "DeployedDate >= '" & strDateValue & "' And DeployedDate <= '" & strDateValue & " 23:59:59'"
            Else
                theComponentValue = theComponentValue + [Operator] & "DeployedDate >= '" & strDateValue & "' And DeployedDate <= '" & strDateValue & " 23:59:59'"
            End If
        End If

        If Trim(AvailabilityDate.Text).Length <> 0 Then
            DateValue = AvailabilityDate.Text
            strDateValue = Year(DateValue) & "-" & Month(DateValue) & "-" & Day(DateValue)
            If theComponentValue = "" Then
                theComponentValue = "AvailabilityDate >= '" & strDateValue & "' And AvailabilityDate <= '" & strDateValue & " 23:59:59'"
            Else
                theComponentValue = theComponentValue + [Operator] & "AvailabilityDate >= '" & strDateValue & "' And AvailabilityDate <= '" & strDateValue & " 23:59:59'"
            End If
        End If
        If Trim(AdvancedSearchCriteria.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            Else
                theComponentValue = theComponentValue & [Operator] & "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            End If
        End If

        ' Status is matched exactly on the selected value.
        If Trim(StatusDropDownList.SelectedItem.Value).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Value), "'", "''") & "'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' Supplier and Manufacturer use the company name shown in the drop-down as a substring,
        ' matched against Supplier and MfgName.
        If Trim(Supplier.SelectedItem.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Supplier Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Supplier Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(SerialNumber.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "SerialNumber Like '%" & Replace(Trim(SerialNumber.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "SerialNumber Like '%" & Replace(Trim(SerialNumber.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Manufacturer.SelectedItem.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "MfgName Like '%" & Replace(Trim(Manufacturer.SelectedItem.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "MfgName Like '%" & Replace(Trim(Manufacturer.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        ' Priority is matched against the displayed PriorityValue text as a quoted string, not
        ' against the PriorityID held in the item's value.
        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
            End If
        End If

        If Trim(ComponentName.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "ComponentName Like '%" & Replace(Trim(ComponentName.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "ComponentName Like '%" & Replace(Trim(ComponentName.Text), "'", "''") & "%'"
            End If
        End If

        ' Impact uses the item value, which equals the impact name.
        If Trim(Impact.SelectedItem.Value).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Impact = '" & Replace(Trim(Impact.SelectedItem.Value), "'", "''") & "'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Impact = '" & Replace(Trim(Impact.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(Comment.Text).Length <> 0 Then
            If theComponentValue = "" Then
                theComponentValue = "Comments Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                theComponentValue = theComponentValue + [Operator] & "Comments Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If

        ' An attribute filter becomes a subquery on Attribute: components whose EAModuleID carries
        ' that attribute for the Component module. With a blank value, any value of the attribute
        ' matches; with a value, both name and value must match. Example: attribute Colour alone
        ' adds "ComponentID in (Select EAModuleID as ComponentID from Attribute where Attribute =
        ' 'Colour' and EAModule = 'Component')".
        If IsNothing(AttributesList.SelectedItem) = False AndAlso Trim(AttributesList.SelectedItem.Text) <> "" Then


            If theComponentValue = "" Then
                If Trim(ValuesList.SelectedItem.Text) = "" Then
                    theComponentValue = " ComponentID in (Select EAModuleID as ComponentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Component')"
                Else
                    theComponentValue = " ComponentID in (Select EAModuleID as ComponentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Component')"
                End If
            Else
                If Trim(ValuesList.SelectedItem.Text) = "" Then
                    theComponentValue = theComponentValue & [Operator] & " ComponentID in (Select EAModuleID as ComponentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Component')"
                Else
                    theComponentValue = theComponentValue & [Operator] & " ComponentID in (Select EAModuleID as ComponentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Component')"
                End If
            End If
        End If

        ' No conditions gives "1=1", which matches every component. BindData uses "1=2" only when
        ' no criteria are stored at all.
        If theComponentValue = "" Then
            theComponentValue = "1=1"
        End If

        ' The chosen sort is saved under ComponentSearchOrder, for example "StartDate DESC".
        ' BindData orders by ComponentSearchSortColumn and ComponentSearchSortOrder, which
        ' SortResults sets.
        If Trim(SortBy.SelectedItem.Text).Length <> 0 And Trim(SortOrder.SelectedItem.Text).Length <> 0 Then
            EASortbyValue = Trim(SortBy.SelectedItem.Text)
            If Trim(Trim(SortOrder.SelectedItem.Text)) = "Descending" Then
                EASortColumnOrderValue = "DESC"
            Else
                EASortColumnOrderValue = "ASC"
            End If
            EASortOrderValue = EASortbyValue & " " & EASortColumnOrderValue
            Session.Remove("ComponentSearchOrder")
            Session.Add("ComponentSearchOrder", EASortOrderValue)
        End If

        ' The new criteria replace the old ones. The grid goes back to page 0, both on the control
        ' and in the session value that Page_Load and BindData restore from.
        Session.Remove("ComponentSearchTabCriteria")
        Session.Add("ComponentSearchTabCriteria", theComponentValue)
        Session.Remove("ComponentSearchDatagridPage")
        Session.Add("ComponentSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Checks Read permission on Asset again and shows a message instead of results when it is
    ''' missing. The stored sort order text is shortened to "Asc" or "Desc"; other values are left
    ''' as they are. Page_Load compares only the first three letters, so this change does not count
    ''' as a new sort.
    ''' </summary>
    Public Sub PopulateTable()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ &
                                Application(Session("Language") & " You do not have permission to view the Asset Management module.") &
                                """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Session("gbl_ComponentSortByOrder") = "Ascending" Then
            Session.Remove("gbl_ComponentSortByOrder")
            Session.Add("gbl_ComponentSortByOrder", "Asc")
        End If
        If Session("gbl_ComponentSortByOrder") = "Descending" Then
            Session.Remove("gbl_ComponentSortByOrder")
            Session.Add("gbl_ComponentSortByOrder", "Desc")
        End If
        BindData()
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Navigation handlers like this one only redirect. Response.Redirect ends the current
    ''' response, so the lines after it do not run on success.
    ''' </summary>
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentAsset.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Inventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentAttributes.aspx")
    End Sub

    ''' <summary>
    ''' Resets every search field, empties and hides the grid and counts, reloads the attribute
    ''' names and drops the saved grid page. For Priority, Status, Impact and AssetID, the first
    ''' item is selected and its text and value are set to empty, so the blank entry stays blank.
    ''' The stored ComponentSearchTabCriteria and the EASrchInfo cookie are left untouched.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        AdvancedSearchCriteria.Text = ""
        Priority.SelectedIndex = 0
        Priority.SelectedItem.Text = ""
        Priority.SelectedItem.Value = ""
        StatusDropDownList.SelectedIndex = 0
        StatusDropDownList.SelectedItem.Text = ""
        StatusDropDownList.SelectedItem.Value = ""
        ComponentID.Text = ""
        ComponentName.Text = ""
        Impact.SelectedIndex = 0
        Impact.SelectedItem.Text = ""
        Impact.SelectedItem.Value = ""
        ReceivedDate.Text = ""
        DeployedDate.Text = ""
        AvailabilityDate.Text = ""
        Location.Text = ""
        Supplier.SelectedIndex = 0
        If Manufacturer.Items.Count > 0 Then
            Manufacturer.SelectedIndex = 0
        End If
        PurchaseOrder.Text = ""
        Comment.Text = ""
        SerialNumber.Text = ""
        AssetID.SelectedIndex = 0
        AssetID.SelectedItem.Text = ""
        AssetID.SelectedItem.Value = ""
        SaveSrchCheckBox.Checked = False
        SortBy.SelectedIndex = 0
        SortOrder.SelectedIndex = 0
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
        End If
        ' The attribute list is rebuilt from the database as in Page_Load. ValuesList goes back to
        ' a single empty item, so no attribute value stays selected.
        Dim rs As New Recordset
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")
        Dim biz As Object = CreateObject("EasyAccess.biz")
        rs = biz.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Component' union select Distinct Attribute from Attribute WHERE EAModule = 'Component'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do Until rs.EOF
                AttributesList.Items.Add(New ListItem(rs.Fields("AttributeName").Value, rs.Fields("AttributeName").Value))
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        biz = Nothing
        ValuesList.Items.Clear()
        ValuesList.Items.Add("")
        ' With no saved page, the next Page_Load leaves the grid's page index as it is.
        Session.Remove("ComponentSearchDatagridPage")
    End Sub

    ''' <summary>
    ''' Asks the business object whether AgentID has PermissionType on EAModule. LDAP logins are
    ''' checked under the fixed ids "LDAP-Agent" or "LDAP-Contact" instead of their own id. If an
    ''' error is trapped, the function returns its default, False, which callers treat as no
    ''' permission.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim biz As Object = CreateObject("EasyAccess.biz")
        CheckPermissions = biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

        Exit Function

ErrorHandler:
    End Function

    ''' <summary>
    ''' Sets which navigation buttons are enabled. The permission checks run first and the
    ''' record-lock block runs after them, so Asset.Enabled ends up decided by whether
    ''' RecordLockComponentID is set. With no locked component, only Component is enabled among
    ''' these tabs; with one, all of them are. The function returns no value and its caller ignores
    ''' it.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "Contact" Then
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            SearchButton.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Asset.Enabled = False
        End If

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

        Exit Function

ErrorHandler:
    End Function

    ''' <summary>
    ''' Grid header click handler. Clicking the column that is already sorted flips the direction
    ''' between Asc and Desc, with any value other than Desc treated as Asc. Clicking a new column
    ''' keeps the current direction. Example: sorted by Status Desc, clicking Status gives Status
    ''' Asc; clicking ComponentName next gives ComponentName Asc.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("ComponentSearchSortColumn") = e.SortExpression Then
            If Session("ComponentSearchSortOrder") = "Desc" Then
                Session.Remove("ComponentSearchSortOrder")
                Session.Add("ComponentSearchSortOrder", "Asc")
            Else
                Session.Remove("ComponentSearchSortOrder")
                Session.Add("ComponentSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("ComponentSearchSortColumn")
        Session.Add("ComponentSearchSortColumn", e.SortExpression)
        ' The column number picks which grid column BindData shades. Only the first four columns
        ' are mapped. For SerialNumber the key stays removed, so BindData stores 0 and shades the
        ' Component column.
        Session.Remove("ComponentSearchSortColumnNumber")
        If Session("ComponentSearchSortColumn") = "Component" Then Session.Add("ComponentSearchSortColumnNumber", 0)
        If Session("ComponentSearchSortColumn") = "ComponentName" Then Session.Add("ComponentSearchSortColumnNumber", 1)
        If Session("ComponentSearchSortColumn") = "ComponentAssetID" Then Session.Add("ComponentSearchSortColumnNumber", 2)
        If Session("ComponentSearchSortColumn") = "Status" Then Session.Add("ComponentSearchSortColumnNumber", 3)
        BindData()
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Stores the new page on the grid and in the session, so that Page_Load and BindData restore
    ''' it on later requests. It then binds again to show that page's rows.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ComponentSearchDatagridPage")
        Session.Add("ComponentSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the Component button column. If the results were fetched before the last component
    ''' change and another session made that change, the grid is bound again, the results timestamp
    ''' is renewed and the user is asked to choose again. Otherwise the chosen row is passed to
    ''' Component.aspx through the session.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim dbTimestamp As DateTime = Application("ComponentDBTimestamp")
        If e.CommandName = "ComponentID_Click" Then
            ' DateDiff gives the results time minus the database time in seconds, so a negative
            ' value means the change came later. Example: results taken 5 seconds before the
            ' change give -5, and the refresh runs unless this session submitted the change.
            If DateDiff(DateInterval.Second, dbTimestamp, Session("ComponentSearchResultsTimestamp")) < 0 AndAlso CurrentSession.Equals(Application("ComponentSubmitterSessionID")) = False Then
                    BindData()
                    Session.Remove("ComponentSearchResultsTimestamp")
                    Session.Add("ComponentSearchResultsTimestamp", Now())
                    NumFoundLabel.Text = Application(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
            Else
                ' BizClass's ClearComponentDirtyData is called here, not this page's private
                ' method of the same name.
                Dim Biz As New BizClass
                Biz.ClearComponentDirtyData()
                Biz = Nothing

                ' The clicked row's grid data key is stored both as the record to try to lock and
                ' as the current component. HighlightedComponentID gets the row's index on this
                ' page, not the key.
                Dim theComponentValue As String = DataGrid1.DataKeys(e.Item.ItemIndex)

                Session.Remove("HighlightedComponentID")
                Session.Add("HighlightedComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", theComponentValue)
                Session.Remove("CurrentComponent")
                Session.Add("CurrentComponent", theComponentValue)
                Response.Redirect("Component.aspx")
            End If
        End If
    End Sub

    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim ds As New DataSet
        Dim theComponentValue As String
        Dim iTotalRecords As Object
        ' With no stored criteria the filter is "1=2", which matches nothing. A first visit
        ' therefore binds an empty grid with no "No Search Results" text.
        If Not IsNothing(Session("ComponentSearchTabCriteria")) Then
            theComponentValue = Session("ComponentSearchTabCriteria")
        Else
            theComponentValue = "1=2"
        End If

        ' The default sort is Component, descending, with column 0 shaded, until SortResults
        ' stores other values.
        If IsNothing(Session("ComponentSearchSortOrder")) Then
            Session.Add("ComponentSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("ComponentSearchSortColumn")) Then
            Session.Add("ComponentSearchSortColumn", "Component")
        End If
        If IsNothing(Session("ComponentSearchSortColumnNumber")) Then
            Session.Add("ComponentSearchSortColumnNumber", 0)
        End If
        ' This business object's result is used as an ADO.NET DataSet rather than an ADO
        ' Recordset. " And ComponentID > 0" is appended to every filter, so "1=1" becomes "1=1 And
        ' ComponentID > 0".
        Dim biz As Object = CreateObject("BizClass.NET")
        ds = biz.EAGet("Component", "*", theComponentValue & " And ComponentID > 0", 9999, Session("ComponentSearchSortColumn") & " " & Session("ComponentSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The count covers every row returned, not just the current page, and becomes the total
        ' shown in NumFoundLabel.
        iTotalRecords = ds.Tables(0).Rows.Count

        Dim ComponentColumn As BoundColumn
        Dim ButtonColumn As ButtonColumn
        Dim col1, col2, col3 As BoundColumn
        ' Columns are cleared and rebuilt on every bind in the fixed order Component, Name,
        ' AssetID, Status, Serial Number. The column numbers 0 to 3 that SortResults stores depend
        ' on this order.
        DataGrid1.Columns.Clear()

        ' The Component column is a button column whose CommandName is the one DataGrid1_Click
        ' checks. Its SortExpression is the value SortResults receives.
        ButtonColumn = New ButtonColumn()
        ButtonColumn.HeaderText = Application(Session("Language") & " Component")
        ButtonColumn.DataTextField = "Component"
        ButtonColumn.CommandName = "ComponentID_Click"
        ButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue

        ButtonColumn.SortExpression = "Component"
        DataGrid1.Columns.Add(ButtonColumn)


        ComponentColumn = New BoundColumn()
        ComponentColumn.HeaderText = Application(Session("Language") & " Name")
        ComponentColumn.DataField = "ComponentName"
        ComponentColumn.SortExpression = "ComponentName"
        DataGrid1.Columns.Add(ComponentColumn)

        col3 = New BoundColumn()
        col3.HeaderText = Application(Session("Language") & " AssetID")
        col3.DataField = "ComponentAssetID"
        col3.SortExpression = "ComponentAssetID"
        DataGrid1.Columns.Add(col3)

        col1 = New BoundColumn()
        col1.HeaderText = Application(Session("Language") & " Status")
        col1.DataField = "Status"
        col1.SortExpression = "Status"
        DataGrid1.Columns.Add(col1)

        col2 = New BoundColumn()
        col2.HeaderText = Application(Session("Language") & " Serial Number")
        col2.DataField = "SerialNumber"
        col2.SortExpression = "SerialNumber"
        DataGrid1.Columns.Add(col2)

        ' Fewer than 20 rows fit on one page at the 20-row size the count label assumes, so the
        ' page index is reset to 0 and cannot point past the last page.
        If iTotalRecords < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' An empty bind hides the grid and both labels. The No Search Results text is set only
        ' when real criteria were used, and NumFoundLabel is hidden in both cases.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = False
            If theComponentValue = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            NumFoundLabel.Visible = True
            ' The first and last row numbers on the page assume 20 rows per page. Example: page
            ' index 2 gives (3 × 20) − 19 = 41, and with 20 rows bound the last is 41 + 20 − 1 =
            ' 60, shown as "41-60 Of" the total.
            Dim starthere As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim endhere As Integer = starthere + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & starthere & "-" & endhere & " " & Application(Session("Language") & " Of") & " " & iTotalRecords
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ds.Dispose()
        biz = Nothing
        ' The saved page index is applied after binding, so it affects the next bind rather than
        ' this one.
        If Not IsNothing(Session("ComponentSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("ComponentSearchDatagridPage")
        End If
        ' Shades the header and cells of the sorted column, chosen by
        ' ComponentSearchSortColumnNumber.
        DataGrid1.Columns(Session("ComponentSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro()
        DataGrid1.Columns(Session("ComponentSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the search state into session keys and sets GoneOut to "True", so the next Page_Load
    ''' restores these values and skips clearing the results. It also removes the ComponentID,
    ''' AssignedTo, Company, Contact and AssignToGroup keys.
    ''' </summary>
    Public Sub GoneOut()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("ComponentID")
        Session.Remove("Priority")
        ' Priority is saved by value, the PriorityID, because Page_Load restores it with
        ' FindByValue. SortBy and SortOrder are saved as indexes.
        Session.Add("Priority", Priority.SelectedItem.Value)
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Add("Status", StatusDropDownList.SelectedItem.Value)
        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)
        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Abandon ends the session once this request finishes, so the login page starts with a new
        ' one.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks up the login id in Agents first, then in LDAPLogin when no agent row exists. It
    ''' returns False for a Logged Out status, for no row in either table, or for a null agent
    ''' status, and True for any other status. An error trapped by the handler leaves the default,
    ''' False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim rs As Recordset
        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim biz As Object = CreateObject("EasyAccess.biz")
        rs = biz.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            ' False is set before the second lookup, so it stands if no LDAP row is found either.
            StillLoggedIn = False
            rs.Close()
            biz = Nothing
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rs.Close()
        biz = Nothing
        Exit Function
ErrorHandler:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' These three handlers have no Handles clause. Each sets a session flag to "True" before
    ''' redirecting, so the flag is in place when the target page loads.
    ''' </summary>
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
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentAssociations.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Goes to the console page stored in the session.
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Component_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Component.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("Component.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentAttributes.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentFinances.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentAttachments.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ComponentAudit.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes the lock and highlight keys so no existing component is carried over, then sets
    ''' StartNewComponent before opening Component.aspx.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        Response.Redirect("Component.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clears the grid, sets StartNewAsset and CreateNewAsset to "True" and removes the asset lock
    ''' and highlight keys, then opens Asset.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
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
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Removes the session keys holding component field values, tier selections, organisation
    ''' fields and audit fields. After it runs, none of these keys is present in the session.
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
        Session.Remove("ComponentCompany")
        Session.Remove("ComponentBusinessUnit")
        Session.Remove("ComponentSite")
        Session.Remove("ComponentOrganization")
        Session.Remove("ComponentDepartment")
        Session.Remove("Component_AssignedTo_Text")
    End Sub

    Private Sub PreDefinedComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedComponents.Click
        Response.Redirect("PreDefinedComponent.aspx")
    End Sub

    ''' <summary>
    ''' Refills ValuesList with the values of the chosen attribute: predefined values and values
    ''' already stored on components, merged by UNION. A blank first item comes first, which
    ''' QuickSearch_Click treats as any value. A blank attribute choice leaves ValuesList as it was.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object,
                                                    ByVal e As System.EventArgs) _
        Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The expired-session check is repeated here, as in Page_Load.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rs As New Recordset
        If Not IsNothing(AttributesList.SelectedItem.Text) And Trim(AttributesList.SelectedItem.Value).Length <> 0 Then
            Dim Value1 As Object
            Dim FieldValue As Object
            Value1 = AttributesList.SelectedItem.Value
            FieldValue = AttributesList.SelectedItem.Text
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")
            Dim biz As Object = CreateObject("EasyAccess.biz")
            ' The attribute name is quote-escaped and used twice, once for each side of the UNION.
            rs = biz.EASelect(
                "Select Distinct AttributeValue FROM PreDefinedAttribute WHERE EAModule = 'Component' and AttributeName = '" &
                Replace(AttributesList.SelectedItem.Text, "'", "''") &
                "' union select Distinct AttributeValue from Attribute WHERE EAModule = 'Component'  and Attribute = '" &
                Replace(AttributesList.SelectedItem.Text, "'", "''") & "' ORDER BY AttributeValue ASC",
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do Until rs.EOF
                    ValuesList.Items.Add(New ListItem(rs.Fields("AttributeValue").Value,
                                                      rs.Fields("AttributeValue").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            biz = Nothing
        End If
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens the help console page.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
