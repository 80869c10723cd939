Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Drawing

Public Class SoftwareSearch
    Inherits System.Web.UI.Page

    Protected WithEvents Status As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AdvancedSearchCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortBy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrderLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Its checked state on each postback decides whether Page_Load writes the EASrchInfo cookie
    ''' from the current fields or expires it. On a first load the box is re-checked whenever that
    ''' cookie is present.
    ''' </summary>
    Protected WithEvents SaveSrchCheckBox As System.Web.UI.WebControls.CheckBox
    Protected WithEvents EDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents SDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Its columns are built in code by BindData on every bind. Positions 0 to 4 are the numbers
    ''' SortResults stores for shading, and the first column raises the AssetID_Click command that
    ''' DataGrid1_Click acts on.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Asset As System.Web.UI.WebControls.Button
    Protected WithEvents Components As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents SupportDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents DeployedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Location As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents SupportDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DeployedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PurchaseOrderLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PurchaseOrder As System.Web.UI.WebControls.TextBox
    Protected WithEvents SupplierLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BackupAssetIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BackupAssetID As System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents AssetNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssetName As System.Web.UI.WebControls.TextBox
    Protected WithEvents PriorityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Priority As System.Web.UI.WebControls.DropDownList
    Protected WithEvents OwnerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Owner As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssetID As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusDropDownList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ReceivedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents BackUpDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Schedule As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives either a client-side VBScript MsgBox block or, from Page_Load's error handler, an
    ''' HTML-encoded error description. Page_Load blanks it near the start of every request.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents Supplier As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Session ID read from the request in Page_Load. DataGrid1_Click compares it with the
    ''' application-wide submitter session ID to decide whether stale results must be refreshed. It
    ''' is a plain instance field, so it holds a value only for the request that set it.
    ''' </summary>
    Dim CurrentSession As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    '----------------------------------------------------------------------------------------------
    ' Events
    '----------------------------------------------------------------------------------------------

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every request before any click handler, in a fixed order: access checks, list
    ''' filling, restoring or saving criteria, building and comparing a clause, checking the
    ''' advanced criteria, then binding the grid. Click handlers such as QuickSearch_Click run
    ''' afterwards, so they see the filled lists and may bind the grid a second time in the same
    ''' request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim WhereClause As String

        Dim bizObj As Object

        ' The handler is installed only when the Tracing session value is the string False. For
        ' any other value, including an unset one, errors propagate to ASP.NET and their details
        ' are shown. Nearly every method below opens with the same guard.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '---------------------------------------------------------------------
        ' Redirect if called from Contact or Login-Contact
        '---------------------------------------------------------------------
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact logins are sent to their console and never use this page. Response.Redirect
            ' ends the request by raising ThreadAbortException, which the error handler at the end
            ' deliberately ignores.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared first so that a message from an earlier postback does not show again. Later
        ' steps may set a new script or error text.
        ErrorMessage.Text = ""

        If IsNothing(Session("LCID")) Then
        Else
            If Session("LCID") <> 0 Then
                ' Applied only when a non-zero locale was stored. Setting Session.LCID sets the
                ' culture for the request, and that culture decides how IsDate and CDate read the
                ' typed dates in QuickSearch_Click.
                Session.LCID = Session("LCID")
            End If
        End If

        '-----------------------------------------------------------------
        ' Check for a Valid Session_ID
        '-----------------------------------------------------------------
        CurrentSession = Request("ASP.NET_SessionID")

        '-------------------------------------------------------------------
        ' Make sure they are still logged in
        '-------------------------------------------------------------------
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value means the session expired or was never logged in. The query
            ' flag lets the login page say so.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' StillLoggedIn looks the login ID up in the Agents table and then in the LDAP login
        ' table. No row at all, or a status that counts as logged out, sends the user back to log
        ' in.
        If StillLoggedIn() = False Then
            'Passed an unexpected value so jump back to Login
            Response.Redirect("Login.aspx")
        End If

        ' Read permission on the Asset module gates the whole page. Quotes in the login ID are
        ' doubled because the ID ends up inside SQL text. Without permission the user is sent to
        ' their console page.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            'Passed an unexpected value so jump back to Login
            Response.Redirect(Session("ConsolePage"))
        End If


        '------------------------------------------------------------------------
        ' Set Tool tips each time.
        ' These are not cleared by EAClearHighlightItemBoxed method
        '------------------------------------------------------------------------
        If Page.IsPostBack = False Then
            ' Tool tips persist in view state, so they are set only on the first load.
            LoadToolTips()
        End If

        '-------------------------------------------------------------
        ' Translate Items not in resx file
        '-------------------------------------------------------------
        If Session("Language") <> "English" Then
            If Page.IsPostBack = False Then
                ' Translated texts also persist in view state, so non-English labels are set once
                ' on the first load.
                Translate()
            End If
        End If

        '----------------------------------------------------------------------------------
        ' Initialize Dropdown Lists
        ' These were originally loaded on the Search.aspx screen and needed to be re-built
        ' every time Search.aspx was loaded.
        ' I moved them to this Onload statement which loads them once only and saves to
        ' the Session variable. This eliminates doing a DB hit every time a Drop down list 
        ' is needed.
        '----------------------------------------------------------------------------------

        Dim VarRecordset As New ADODB.Recordset


        '--------------------------------------------------------------------
        ' Load the Status List into the dropdown if it is empty.
        ' This is the only place this is done.
        ' Removed from all other modules.
        '--------------------------------------------------------------------
        If StatusDropDownList.Items.Count < 1 Then
            ' The list controls keep their items in view state, so each list is filled from the
            ' database only when it arrives empty. That happens on the first load of the page.
            bizObj = CreateObject("EasyAccess.biz")
            ' The module name comes first and the login type, login ID and session ID go last.
            ' Every business-object call in this class passes those three identifying values in
            ' the same way.
            VarRecordset = bizObj.getStatusList("Software", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' A single space rather than an empty string. Every check elsewhere trims the text, so
            ' it still counts as no selection. It sits at index 0, where ClearButton_Click and
            ' failed restores fall back.
            StatusDropDownList.Items.Add(" ")
            ' Sorting the recordset puts the statuses in alphabetical order. The loop below skips
            ' NULL statuses.
            VarRecordset.Sort = "Status Asc"

            ' MoveFirst is called only on a non-empty recordset. An empty result leaves the list
            ' with only the blank item.
            If VarRecordset.EOF = False Then
                VarRecordset.MoveFirst()
            End If

            While Not VarRecordset.EOF
                If IsDBNull(VarRecordset.Fields("Status").Value) Then
                Else
                    StatusDropDownList.Items.Add(VarRecordset.Fields("Status").Value)
                End If

                VarRecordset.MoveNext()
            End While

            ' The recordset is closed and the object reference released before the next list
            ' reuses both variables.
            VarRecordset.Close()
            bizObj = Nothing

        End If

        '--------------------------------------------------------------------------
        ' Initialize Suppliers in Drop down if it is empty
        ' Alphabetized
        '--------------------------------------------------------------------------
        If Supplier.Items.Count < 1 Then
            bizObj = CreateObject("EasyAccess.biz")
            ' The filter 1=1 asks for every company name and NULL names are skipped. The finished
            ' list is a blank item, then the sorted names, then a second blank item.
            VarRecordset = bizObj.getCompanyNameList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)

            VarRecordset.Sort = "CompanyName Asc"
            Supplier.Items.Add(" ")
            If VarRecordset.EOF = False Then
                VarRecordset.MoveFirst()
            End If

            While Not VarRecordset.EOF
                If IsDBNull(VarRecordset.Fields("CompanyName").Value) Then
                Else
                    Supplier.Items.Add(VarRecordset.Fields("CompanyName").Value)
                End If

                VarRecordset.MoveNext()
            End While

            VarRecordset.Close()
            bizObj = Nothing

            ' This trailing blank item also counts as no selection, because every check trims the
            ' text.
            Supplier.Items.Add(" ")

        End If

        '-------------------------------------------------------------------------
        ' Locks Priority to Drop down
        ' Builds it in Numerical order
        '-------------------------------------------------------------------------
        If Priority.Items.Count < 1 Then
            ' Priority uses an empty string as its no-selection item. Values are added in
            ' ascending PriorityID order, so IDs 1, 2 and 3 give the items '', 1, 2 and 3, each
            ' with text equal to value.
            Priority.Items.Add("")

            bizObj = CreateObject("EasyAccess.biz")
            VarRecordset = bizObj.getPriorityList("Software", Session("LoginType"), Session("LoginID"), Session.SessionID)

            VarRecordset.Sort = "PriorityID Asc"

            If VarRecordset.EOF = False Then
                VarRecordset.MoveFirst()
                While Not VarRecordset.EOF
                    If IsDBNull(VarRecordset.Fields("PriorityID").Value) Then
                    Else
                        Priority.Items.Add(VarRecordset.Fields("PriorityID").Value)
                    End If

                    VarRecordset.MoveNext()
                End While
            End If

            VarRecordset.Close()

            bizObj = Nothing
        End If


        '----------------------------------------------------------------
        ' Initialize Assigned To Dropdown List if it is empty
        '----------------------------------------------------------------
        If Owner.Items.Count < 1 Then
            Owner.Items.Add("")
            bizObj = CreateObject("EasyAccess.biz")
            ' Contacts arrive ordered by LastName, FirstName, but only ContactID is shown. A
            ' ListItem built from one string has the same text and value. QuickSearch_Click
            ' matches that value against AssignedTo.
            VarRecordset = bizObj.EAGet("Contact", "ContactID", "1=1", 99999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If VarRecordset.EOF = False Then
                While Not VarRecordset.EOF
                    ' No NULL test is made here, unlike the other lists. Each ContactID becomes
                    ' one item in the order the query returned.
                    Owner.Items.Add(New ListItem(VarRecordset.Fields("ContactID").Value))
                    VarRecordset.MoveNext()
                End While
            End If

            VarRecordset.Close()

            bizObj = Nothing
        End If

        '---------------------------------------------
        ' Sort By & Sort Order Dropdown Lists
        '---------------------------------------------
        If SortBy.Items.Count < 1 Then
            ' SortBy and SortOrder are filled together and both start on the blank item at index
            ' 0. Their indexes and values are what the cookie, GoneOut and SaveDirtyData save and
            ' restore.
            SortBy.Items.Add("")
            SortOrder.Items.Add("")

            ' These texts become the field part of QuickSearch_Click's sort value. For example,
            ' Owner with Descending gives Owner DESC.
            SortBy.Items.Add("SoftwareID")
            SortBy.Items.Add("Software")
            SortBy.Items.Add("Owner")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("Supplier")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 0

            SortOrder.Items.Add("Ascending")
            SortOrder.Items.Add("Descending")
            SortOrder.SelectedIndex = 0

        End If


        ' Session values saved by SaveDirtyData are put back only on a first load. On postbacks
        ' the posted control values are kept. RestoreDirtyData must run after the lists above are
        ' filled, because it selects items by value.
        If Page.IsPostBack = False Then

            '-----------------------------------------------------------------
            ' Restore the Dirty data on Initial Visit to the Page
            '-----------------------------------------------------------------
            RestoreDirtyData()

        End If

        '-------------------------------------------------------------
        ' Save Search Criteria in Cookies
        ' Only do this when the Save search Entry is checked to
        ' limit the number of times an update is made to the
        ' cookie. If it only happed once at EOP, that would make it
        ' that much more susceptible to failure if the user went to
        ' another tab BEFORE sending anything to the cookie.
        '-------------------------------------------------------------
        If IsPostBack Then

            ' On postbacks the cookie mirrors the form. When the box is checked, the cookie is
            ' created or each of its entries is brought in line with the fields. When the box is
            ' unchecked, an existing cookie is expired. This runs on every postback, not only on a
            ' search.
            Dim hcSearchInfo As HttpCookie = Request.Cookies("EASrchInfo")

            If SaveSrchCheckBox.Checked Then
                ' Creating the cookie
                If hcSearchInfo Is Nothing Then

                    ' A new cookie receives entries only for non-blank fields, so a missing key on
                    ' a later load means the field was empty.
                    hcSearchInfo = New HttpCookie("EASrchInfo")
                    If Trim(AssetID.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("SoftwareID", AssetID.Text)
                    End If

                    If Trim(Location.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("Location", Location.Text)
                    End If

                    If Trim(ReceivedDate.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("ReceivedDate", ReceivedDate.Text)
                    End If

                    If Trim(DeployedDate.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("DeployedDate", DeployedDate.Text)
                    End If
                    If Trim(SupportDate.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("SupportDate", SupportDate.Text)
                    End If

                    If Trim(AdvancedSearchCriteria.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
                    End If

                    ' Lists store both a _Text and a _Value entry. The first-load restore reads
                    ' only _Value, and for these lists both entries hold the same string.
                    If Trim(Owner.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("Owner_Text", Owner.SelectedItem.Text)
                        hcSearchInfo.Values.Add("Owner_Value", Owner.SelectedItem.Value)
                    End If

                    If Trim(StatusDropDownList.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("StatusDropDownList_Text", StatusDropDownList.SelectedItem.Text)
                        hcSearchInfo.Values.Add("StatusDropDownList_Value", StatusDropDownList.SelectedItem.Value)
                    End If

                    If Trim(Supplier.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("Supplier", Supplier.SelectedItem.Text)
                    End If

                    If Trim(Priority.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("Priority_Text", Priority.SelectedItem.Text)
                        hcSearchInfo.Values.Add("Priority_Value", Priority.SelectedItem.Value)
                    End If

                    If Trim(SortBy.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("SortBy_Text", SortBy.SelectedItem.Text)
                        hcSearchInfo.Values.Add("SortBy_Value", SortBy.SelectedItem.Value)
                    End If
                    If Trim(SortOrder.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("SortOrder_Text", SortOrder.SelectedItem.Text)
                        hcSearchInfo.Values.Add("SortOrder_Value", SortOrder.SelectedItem.Value)
                    End If

                    ' Set after Add on the same key replaces the value that Add stored. The cookie
                    ' therefore ends with one SortOrder_Text and one SortOrder_Value, not two
                    ' comma-joined values.
                    If Trim(SortOrder.SelectedItem.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Set("SortOrder_Text", SortOrder.SelectedItem.Text)
                        hcSearchInfo.Values.Set("SortOrder_Value", SortOrder.SelectedItem.Value)
                    End If

                    If Trim(Comment.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("Comment", Comment.Text)
                    End If

                    If Trim(DBID.Text).Length = 0 Then
                    Else
                        hcSearchInfo.Values.Add("DBID", DBID.Text)
                    End If

                    ' This is always true inside this branch, so a newly created cookie always
                    ' carries the checked marker that the first-load restore tests for.
                    If SaveSrchCheckBox.Checked Then
                        hcSearchInfo.Values.Add("SaveSrchCheckBox", "checked")
                    Else
                    End If
                Else
                    ' Update the cookie

                    If Trim(AssetID.Text).Length = 0 Then
                        ' For an existing cookie, each field is Set when non-blank and Removed
                        ' when blank, so clearing a field on the form also clears its saved value.
                        hcSearchInfo.Values.Remove("SoftwareID")
                    Else
                        hcSearchInfo.Values.Set("SoftwareID", AssetID.Text)
                    End If

                    If Trim(Location.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("Location")
                    Else
                        hcSearchInfo.Values.Set("Location", Location.Text)
                    End If

                    If Trim(ReceivedDate.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("ReceivedDate")
                    Else
                        hcSearchInfo.Values.Set("ReceivedDate", ReceivedDate.Text)
                    End If

                    If Trim(DeployedDate.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("DeployedDate")
                    Else
                        hcSearchInfo.Values.Set("DeployedDate", DeployedDate.Text)
                    End If

                    If Trim(SupportDate.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("SupportDate")
                    Else
                        hcSearchInfo.Values.Set("SupportDate", SupportDate.Text)
                    End If

                    If Trim(AdvancedSearchCriteria.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("AdvancedSearchCriteria")
                    Else
                        hcSearchInfo.Values.Set("AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
                    End If

                    ' Owner and Status test the selected Value here, while the creation branch
                    ' tests the Text. Both are the same string for these lists, so the outcome
                    ' matches.
                    If Trim(Owner.SelectedItem.Value).Length = 0 Then
                        hcSearchInfo.Values.Remove("Owner_Text")
                        hcSearchInfo.Values.Remove("Owner_Value")
                    Else
                        hcSearchInfo.Values.Set("Owner_Text", Owner.SelectedItem.Text)
                        hcSearchInfo.Values.Set("Owner_Value", Owner.SelectedItem.Value)
                    End If

                    If Trim(StatusDropDownList.SelectedItem.Value).Length = 0 Then
                        hcSearchInfo.Values.Remove("StatusDropDownList_Text")
                        hcSearchInfo.Values.Remove("StatusDropDownList_Value")
                    Else
                        hcSearchInfo.Values.Set("StatusDropDownList_Text", StatusDropDownList.SelectedItem.Text)
                        hcSearchInfo.Values.Set("StatusDropDownList_Value", StatusDropDownList.SelectedItem.Value)
                    End If

                    If Trim(Supplier.SelectedItem.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("Supplier")
                    Else
                        hcSearchInfo.Values.Set("Supplier", Supplier.SelectedItem.Text)
                    End If

                    If Trim(Priority.SelectedItem.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("Priority_Text")
                        hcSearchInfo.Values.Remove("Priority_Value")
                    Else
                        hcSearchInfo.Values.Set("Priority_Text", Priority.SelectedItem.Text)
                        hcSearchInfo.Values.Set("Priority_Value", Priority.SelectedItem.Value)
                    End If

                    If Trim(SortBy.SelectedItem.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("SortBy_Text")
                        hcSearchInfo.Values.Remove("SortBy_Value")
                    Else
                        hcSearchInfo.Values.Set("SortBy_Text", SortBy.SelectedItem.Text)
                        hcSearchInfo.Values.Set("SortBy_Value", SortBy.SelectedItem.Value)
                    End If
                    If Trim(SortOrder.SelectedItem.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("SortOrder_Text")
                        hcSearchInfo.Values.Remove("SortOrder_Value")
                    Else
                        hcSearchInfo.Values.Set("SortOrder_Text", SortOrder.SelectedItem.Text)
                        hcSearchInfo.Values.Set("SortOrder_Value", SortOrder.SelectedItem.Value)
                    End If

                    If Trim(Comment.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("Comment")
                    Else
                        hcSearchInfo.Values.Set("Comment", Comment.Text)
                    End If

                    If Trim(DBID.Text).Length = 0 Then
                        hcSearchInfo.Values.Remove("DBID")
                    Else
                        hcSearchInfo.Values.Set("DBID", DBID.Text)
                    End If

                    If SaveSrchCheckBox.Checked = False Then
                        hcSearchInfo.Values.Remove("SaveSrchCheckBox")
                    Else
                        hcSearchInfo.Values.Set("SaveSrchCheckBox", "checked")
                    End If

                End If

                ' The selected indexes are written on both the create path and the update path.
                ' Index 0 in either list means its blank item.
                hcSearchInfo.Values.Set("SortBy", SortBy.SelectedIndex)
                hcSearchInfo.Values.Set("SortOrder", SortOrder.SelectedIndex)

                ' Set the cookie expiration date. 
                hcSearchInfo.Expires = Date.MaxValue

                ' Giving the cookie an expiry makes the browser keep it after it closes. Set
                ' replaces any EASrchInfo cookie already queued in this response.
                Response.Cookies.Set(hcSearchInfo)

            Else
                ' user has unchecked the box

                If Not hcSearchInfo Is Nothing Then
                    ' Setting the expiry to the current time makes the browser discard the cookie,
                    ' which is how unchecking the box forgets the saved criteria. Nothing is sent
                    ' when no cookie exists.
                    hcSearchInfo.Expires = Now()
                    Response.Cookies.Set(hcSearchInfo)

                End If
            End If
        Else
            ' GoneOut is True when the user left through a tab button that called GoneOut(), and
            ' those session values take precedence over the cookie. Status, although GoneOut()
            ' stores it, is not read back here; RestoreDirtyData may already have set it.
            ' Page_Load resets GoneOut to False further down, so this restore happens only once.
            If Session("GoneOut") = "True" Then
                ' FindByValue returns Nothing when the saved value is no longer in the list, and
                ' IndexOf(Nothing) gives -1. A DropDownList set to -1 then reports its first,
                ' blank item as selected.
                Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("Priority")))
                AdvancedSearchCriteria.Text = Session("Advanced")
                ' Sort choices are restored by index, which matches how GoneOut() stored them.
                SortBy.SelectedIndex = Session("SortBy")
                SortOrder.SelectedIndex = Session("SortOrder")
                SaveSrchCheckBox.Checked = Session("SaveSrch")

            Else

                Dim hcSearchInfo As HttpCookie = Request.Cookies("EASrchInfo")

                If Not hcSearchInfo Is Nothing Then

                    ' Having the cookie at all re-checks the box, because the cookie exists only
                    ' while saving was switched on.
                    SaveSrchCheckBox.Checked = True

                    ' Each entry is applied only when it is present and non-blank. And evaluates
                    ' both sides, but Trim of Nothing returns an empty string, so a missing key
                    ' does not raise an error here.
                    If Not IsNothing(hcSearchInfo.Values("SoftwareID")) And Not Trim(hcSearchInfo.Values("SoftwareID")).Length = 0 Then
                        AssetID.Text = hcSearchInfo.Values("SoftwareID")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("Location")) And Not Trim(hcSearchInfo.Values("Location")).Length = 0 Then
                        Location.Text = hcSearchInfo.Values("Location")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("ReceivedDate")) And Not Trim(hcSearchInfo.Values("ReceivedDate")).Length = 0 Then
                        ReceivedDate.Text = hcSearchInfo.Values("ReceivedDate")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("DeployedDate")) And Not Trim(hcSearchInfo.Values("DeployedDate")).Length = 0 Then
                        DeployedDate.Text = hcSearchInfo.Values("DeployedDate")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("SupportDate")) And Not Trim(hcSearchInfo.Values("SupportDate")).Length = 0 Then
                        SupportDate.Text = hcSearchInfo.Values("SupportDate")
                    End If


                    If Not IsNothing(hcSearchInfo.Values("AdvancedSearchCriteria")) And Not Trim(hcSearchInfo.Values("AdvancedSearchCriteria")).Length = 0 Then
                        AdvancedSearchCriteria.Text = hcSearchInfo.Values("AdvancedSearchCriteria")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("Owner_Value")) And Not Trim(hcSearchInfo.Values("Owner_Value")).Length = 0 Then
                        ' Key lookups in the cookie's value collection ignore case, so Owner_value
                        ' reads the Owner_Value entry.
                        Owner.SelectedIndex = Owner.Items.IndexOf(Owner.Items.FindByValue(hcSearchInfo.Values("Owner_value")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("StatusDropDownList_Value")) And Not Trim(hcSearchInfo.Values("StatusDropDownList_Value")).Length = 0 Then
                        StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(hcSearchInfo.Values("StatusDropDownList_Value")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("Supplier")) And Not Trim(hcSearchInfo.Values("Supplier")).Length = 0 Then
                        ' Supplier was saved from its Text and is looked up here by Value. Its
                        ' items were added as plain strings, so the two agree.
                        Supplier.SelectedIndex = Supplier.Items.IndexOf(Supplier.Items.FindByValue(hcSearchInfo.Values("Supplier")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("Priority_Value")) And Not Trim(hcSearchInfo.Values("Priority_Value")).Length = 0 Then
                        Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(hcSearchInfo.Values("Priority_Value")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("SortBy_Value")) And Not Trim(hcSearchInfo.Values("SortBy_Value")).Length = 0 Then
                        SortBy.SelectedIndex = SortBy.Items.IndexOf(SortBy.Items.FindByValue(hcSearchInfo.Values("SortBy_Value")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("SortOrder_Value")) And Not Trim(hcSearchInfo.Values("SortOrder_Value")).Length = 0 Then
                        SortOrder.SelectedIndex = SortOrder.Items.IndexOf(SortOrder.Items.FindByValue(hcSearchInfo.Values("SortOrder_Value")))
                    End If

                    If Not IsNothing(hcSearchInfo.Values("Comment")) And Not Trim(hcSearchInfo.Values("Comment")).Length = 0 Then
                        Comment.Text = hcSearchInfo.Values("Comment")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("DBID")) And Not Trim(hcSearchInfo.Values("DBID")).Length = 0 Then
                        DBID.Text = hcSearchInfo.Values("DBID")
                    End If

                    If Not IsNothing(hcSearchInfo.Values("SaveSrchCheckBox")) And Trim(hcSearchInfo.Values("SaveSrchCheckBox")) = "checked" Then
                        SaveSrchCheckBox.Checked = True
                    End If

                End If
            End If

        End If


        '-----------------------------------------------------------------
        ' Combine the Where Clauses to build permanent statement
        '-----------------------------------------------------------------
        WhereClause = ""

        ' The clause built from here is compared with the previous request's clause and saved as
        ' gbl_SearchCriteriaString. The grid query in BindData reads SoftwareSearchTabCriteria
        ' instead, and QuickSearch_Click writes that. Priority goes in unquoted.
        If Trim(Priority.SelectedItem.Value) = "" Then
        Else
            If WhereClause = "" Then
                WhereClause = "Priority = " & Priority.SelectedItem.Value
            Else
                WhereClause = WhereClause & " And " & "Priority = " & Priority.SelectedItem.Value
            End If
        End If

        If Trim(StatusDropDownList.SelectedItem.Value) = "" Then
        Else
            If WhereClause = "" Then
                ' Quotes inside the status are doubled for SQL, so Won't Fix becomes 'Won''t Fix'.
                ' Each term is joined with And only when the clause is already non-empty.
                WhereClause = "Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                WhereClause = WhereClause & " And " & "Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
        Else
            ' If length of WhereClause is less than 1, then just use this criteria, otherwise add it to mandatory
            If Len(WhereClause) < 1 Then
                ' The advanced text is appended as typed, without parentheses. For example,
                ' priority 2, status Open and the advanced text Publisher like 'A%' give Priority
                ' = 2 And Status = 'Open' And Publisher like 'A%'.
                WhereClause = AdvancedSearchCriteria.Text
            Else
                WhereClause = WhereClause & " And " & AdvancedSearchCriteria.Text
            End If
        End If


        '-----------------------------------------------------------------
        ' Check For Priority = 1 Schedule item following Login.
        '------------------------------------------------------------
        If Session("JustLoggedIn") = "True" Then
            ' Right after login, an empty clause becomes 1=2, which matches no rows. The exception
            ' is a user returning from a tab, who gets 1=1 and matches all rows. BindData keeps
            ' the No Software found text instead of No Search Results when the stored criteria
            ' start with 1=2.
            If WhereClause = "" Then
                ' Check for a Gone Out
                If Session("GoneOut") = "True" Then
                    WhereClause = "1=1"
                Else
                    WhereClause = "1=2"
                End If
            End If

            ' The login flag is consumed here, so this branch runs once per login. The gbl_ values
            ' are reset to 1=1 and blanks before the comparison below.
            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")
            Session.Remove("gbl_SearchCriteriaString")
            Session.Add("gbl_SearchCriteriaString", "1=1")

            Session.Remove("gbl_SortByField")
            Session.Add("gbl_SortByField", "")

            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "")

        Else
            ' Outside the post-login case an empty clause means no filter, so 1=1 is used.
            If WhereClause = "" Then
                WhereClause = "1=1"
            End If
        End If

        If Session("LoginType") = "Contact" Then
            If Len(WhereClause) < 1 Then
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else
                WhereClause = WhereClause & " And " & "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
        End If

        If Session("GoneOut") = "True" Then
        Else
            ' Empties the grid when the criteria, the sort field or the sort direction differ from
            ' the previous request. Only three letters of the direction are compared, because
            ' PopulateTable stores Asc or Desc; a stored Asc against a selected Ascending counts
            ' as unchanged. A previous field of CompanyName, or a new field of Department, is not
            ' treated as a field change. Skipped when returning from a tab.
            If Session("gbl_SearchCriteriaString") <> WhereClause Or _
            (Session("gbl_SortByField") <> SortBy.SelectedItem.Text And _
            Session("gbl_SortByField") <> "CompanyName" And _
            SortBy.SelectedItem.Text <> "Department") Or _
            Left(CStr(Session("gbl_SortByOrder")), 3) <> Left(SortOrder.SelectedItem.Text, 3) Then
                ' Resets the grid to page 0 with no rows, then hides it and its page label.
                DataGrid1.DataSource = Nothing
                DataGrid1.CurrentPageIndex = 0
                DataGrid1.DataBind()
                PageLabel1.Text = ""
                PageLabel1.Visible = False
                DataGrid1.Visible = False
            End If
        End If

        ' One-shot flags set before a redirect here override every other criterion. An Agent sees
        ' records assigned to them; any other login sees records with its ContactID. Both exclude
        ' Closed and Resolved, and each flag is set back to False once used.
        If Session("OpenSoftwareRedirect") = "True" Then
            ' Overrides advanced and other criteria
            If Session("LoginType") = "Agent" Then
                WhereClause = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            Session.Remove("OpenSoftwareRedirect")
            Session.Add("OpenSoftwareRedirect", "False")
        End If

        ' The priority-1 view follows the same pattern: Agents see every open priority-1 record,
        ' and other logins see only their own.
        If Session("Priority1Redirect") = "True" Then
            ' Overrides advanced and other criteria
            If Session("LoginType") = "Agent" Then
                WhereClause = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If

        ' Saves the clause and sort choices for the next request's comparison above. GoneOut is
        ' cleared so that the tab-return restore runs only once.
        Session.Remove("gbl_SearchCriteriaString")
        Session.Add("gbl_SearchCriteriaString", WhereClause)

        Session.Remove("gbl_SortByField")
        Session.Add("gbl_SortByField", SortBy.SelectedItem.Text)

        Session.Remove("gbl_SortByOrder")
        Session.Add("gbl_SortByOrder", SortOrder.SelectedItem.Text)

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        '-----------------------------------------------
        ' Check the user input Criteria
        '-----------------------------------------------
        If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
        Else
            ' Checks the criteria before the grid is bound. IsPlainCriteria must accept the text;
            ' only then does AndAlso call the business object's CheckCriteria, with ' and 1=2'
            ' appended. If either fails, Page_Load emits a MsgBox script and returns before
            ' PopulateTable runs.
            Dim CriteriaString As String = AdvancedSearchCriteria.Text & " and 1=2"
            bizObj = CreateObject("EasyAccess.biz")
            Dim Tester As Boolean = IsPlainCriteria(AdvancedSearchCriteria.Text) AndAlso bizObj.CheckCriteria("Software", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Tester = False Then
                ' Messages are looked up in Application state under the language name, a space,
                ' then the English text. With the language French the key is 'French The Advanced
                ' Search Criteria is invalid...'. The text goes into a VBScript MsgBox that the
                ' browser shows, captioned with the session's MsgBoxTitle.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If


        '-------------------------------------------
        ' Set Initial Logon
        '-------------------------------------------

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")


        '-------------------------------------------------------------------------------
        ' Set DataGrid Page Number to Session variable if returning from another tab.
        '-------------------------------------------------------------------------------
        If Not IsNothing(Session("SoftwareSearchDatagridPage")) Then
            ' Reapplies a page number saved by paging or by QuickSearch_Click before binding, so a
            ' user returning from another tab sees the same page.
            DataGrid1.CurrentPageIndex = Session("SoftwareSearchDatagridPage")
        End If

        ' PopulateTable repeats the permission check, shortens the stored sort direction and calls
        ' BindData, so the grid is bound on every request that gets this far.
        PopulateTable()

        '-------------------------------------------------------------
        ' Flags results as to when search results were performed
        '-------------------------------------------------------------
        If Page.IsPostBack = False Then
            ' Marks when the results were first shown. DataGrid1_Click compares it with the
            ' application's SoftwareDBTimestamp to detect stale results. On postbacks only that
            ' stale-result path renews it.
            Session.Remove("SoftwareSearchResultsTimestamp")
            Session.Add("SoftwareSearchResultsTimestamp", Now)
        End If

        '---------------------------------------------------------------
        ' CONTACT (REQUESTER) LOGIN VIEW ENFORCEMENT
        '---------------------------------------------------------------
        If Page.IsPostBack = False Then
            ' SetLoginView sets the Enabled state of the tab buttons. View state keeps that state
            ' across postbacks, so it runs only on the first load.
            SetLoginView()
        End If


        ' Save the last page the user visited to make the "back" button.

        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                ' The referrer is stored for a back button. When the browser sends none, LastPage
                ' stays removed.
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        Exit Sub
ErrorHandler:
        ' Response.Redirect raises ThreadAbortException, which reaches this handler when the
        ' handler is installed; that case is ignored so redirects do not appear as errors. Any
        ' other error shows its description, HTML-encoded, in the Literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Server.HtmlEncode(Err.Description)
    End Sub

    ''' <summary>
    ''' Called only on the first load of a non-English session. Each text is looked up as the
    ''' language name, a space and the English label, for example Application('German Search'). A
    ''' missing key yields Nothing, which leaves that control's text empty.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.Asset.Text = Application.Item(Session("Language") & " Software")
        Components.Text = Application.Item(Session("Language") & " Licenses")

        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")

        '----------------------------------------------
        ' The rest are missing from the resx file
        '----------------------------------------------

        QuickSearchLabel.Text = Application.Item(Session("Language") & " Software Search")

        AssetIDLabel.Text = Application.Item(Session("Language") & " Software")
        ' Label1 labels the Location box, whose text QuickSearch_Click matches against the
        ' PartNumber column.
        Label1.Text = Application.Item(Session("Language") & " Location")
        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Received Date")
        DeployedDateLabel.Text = Application.Item(Session("Language") & " Deployed Date")
        SupportDateLabel.Text = Application.Item(Session("Language") & " Support Date")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        OwnerLabel.Text = Application.Item(Session("Language") & " Assigned To")
        AssetIDLabel.Text = Application.Item(Session("Language") & " Software")
        ' The Supplier list is labelled Publisher, matching the Publisher column that
        ' QuickSearch_Click searches.
        SupplierLabel.Text = Application.Item(Session("Language") & " Publisher")
        StatusLabel2.Text = Application.Item(Session("Language") & " Status")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        CommentLabel.Text = Application.Item(Session("Language") & " Comment")
        SortByLabel.Text = Application.Item(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application.Item(Session("Language") & " Sort Order")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Software")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        QuickSearch.Text = Application.Item(Session("Language") & " Search")

    End Sub

    Private Sub LoadToolTips()
        ' Tool tips exist only in English; sessions in other languages get none from this method.
        If Session("Language") = "English" Then

            StatusDropDownList.ToolTip = "Please select the Status"
            QuickSearch.ToolTip = "Click here to perform the Search"
            SearchButton.ToolTip = "Current Page - Search Software"
            Attachments.ToolTip = "Click here to view Attachments"
            Me.Asset.ToolTip = "Click here to manage Software"
            Components.ToolTip = "Click here to mange Licenses"
            Attributes.ToolTip = "Click here to manage Attributes"
            Finances.ToolTip = "Click here to manage Finances"
            Schedule.ToolTip = "Click here to manage Schedules"
            Associations.ToolTip = "Click here to manage Associations"
            Me.Audit.ToolTip = "Click here to view Audit History"
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            SortBy.ToolTip = "Select which field the Search Results will sort by"
            SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            PriorityLabel.ToolTip = "Please select the Priority to search for"
            SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            DataGrid1.ToolTip = "Click on a Software ID to go to that Software"
        End If
    End Sub

    ''' <summary>
    ''' Builds the search clause from every field and stores it as SoftwareSearchTabCriteria,
    ''' together with the chosen sort. It then resets to page 0 and binds. It runs after Page_Load,
    ''' which has normally already bound the grid once with the previous criteria.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        Dim D As Date
        Dim AndClause As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Unlike Page_Load, a lapsed login here also abandons the session before redirecting.
        If StillLoggedIn() = False Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim WhereClause As String
        Dim SelectString As String
        Dim tempSortBy As String
        Dim tempSortOrder As String
        Dim tempDirection As String

        WhereClause = ""
        AndClause = " And "

        '------------------------------------------------------------
        ' Main Search Criteria
        '------------------------------------------------------------

        '----------------------------------------------------------------------
        ' Error Checking
        '----------------------------------------------------------------------
        If Trim(AssetID.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' The Software box matches names by prefix: Off becomes SoftwareName Like 'Off%'.
                ' The text is trimmed and its quotes are doubled.
                WhereClause = "SoftwareName Like '" & Replace(Trim(AssetID.Text), "'", "''") & "%'"
            Else
                WhereClause = WhereClause & AndClause & "SoftwareName Like '" & Replace(Trim(AssetID.Text), "'", "''") & "%'"
            End If
        End If

        If IsNothing(ReceivedDate) = False Then
            ' A non-empty entry that IsDate rejects stops the search with a MsgBox script. IsDate
            ' and CDate follow the culture set from the session LCID in Page_Load.
            If IsDate(ReceivedDate.Text) = False And Not ReceivedDate.Text = "" Then
                NumFoundLabel.Text = ""
                PageLabel1.Text = ""
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                    & Application.Item(Session("Language") & " The Received Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Trim(ReceivedDate.Text).Length = 0 Then
        Else
            ' The date is reduced to year, month and day joined by hyphens, with no zero padding.
            ' The range runs from that bare date to the same date at 23:59:59, so any time on that
            ' day matches.
            D = CDate(ReceivedDate.Text)
            SelectString = Year(D) & "-" & Month(D) & "-" & Day(D)
            If WhereClause = "" Then
                WhereClause = "ReceiveDate >= '" & SelectString & "' And ReceiveDate <= '" & SelectString & " 23:59:59'"
            Else
                WhereClause = WhereClause & AndClause & "ReceiveDate >= '" & SelectString & "' And ReceiveDate <= '" & SelectString & " 23:59:59'"
            End If
        End If
        '----------------------------------------------------------------------
        ' Error Checking
        '----------------------------------------------------------------------
        If IsNothing(DeployedDate) = False Then
            If IsDate(DeployedDate.Text) = False And Not DeployedDate.Text = "" Then
                ' The Deployed Date box is searched against InstallDate, and its message calls it
                ' the Install Date.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                    & Application.Item(Session("Language") & " The Install Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Trim(DeployedDate.Text).Length = 0 Then
        Else
            D = CDate(DeployedDate.Text)
            SelectString = Year(D) & "-" & Month(D) & "-" & Day(D)
            If WhereClause = "" Then
                WhereClause = "InstallDate >= '" & SelectString & "' And InstallDate <= '" & SelectString & " 23:59:59'"
            Else
                WhereClause = WhereClause & AndClause & "InstallDate >= '" & SelectString & "' And InstallDate <= '" & SelectString & " 23:59:59'"
            End If
        End If
        '----------------------------------------------------------------------
        ' Error Checking
        '----------------------------------------------------------------------
        If IsNothing(SupportDate) = False Then
            If IsDate(SupportDate.Text) = False And Not SupportDate.Text = "" Then
                ' The Support Date box is searched against AuditDate, and its message calls it the
                ' Audit Date.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                    & Application.Item(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Trim(SupportDate.Text).Length = 0 Then
        Else
            D = CDate(SupportDate.Text)
            SelectString = Year(D) & "-" & Month(D) & "-" & Day(D)
            If WhereClause = "" Then
                WhereClause = "AuditDate >= '" & SelectString & "' And AuditDate <= '" & SelectString & " 23:59:59'"
            Else
                WhereClause = WhereClause & AndClause & "AuditDate >= '" & SelectString & "' And AuditDate <= '" & SelectString & " 23:59:59'"
            End If
        End If

        '----------------------------------------------------------------------
        ' Short Text Fields
        '----------------------------------------------------------------------

        If Trim(AdvancedSearchCriteria.Text).Length = 0 Then
        Else
            ' IsPlainCriteria is checked here before the text enters the clause. The CheckCriteria
            ' call through the business object is made only in Page_Load.
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            If WhereClause = "" Then
                ' Unlike in Page_Load, the advanced text is wrapped in parentheses, so an Or
                ' inside it stays grouped apart from the surrounding And terms.
                WhereClause = "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            Else
                WhereClause = WhereClause & AndClause & "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            End If
        End If

        '----------------------------------------------------------------------
        ' Lookup List
        '----------------------------------------------------------------------

        If Trim(Owner.SelectedItem.Value).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' Owner matches AssignedTo exactly. Its value is the ContactID loaded in
                ' Page_Load.
                WhereClause = "AssignedTo = '" & Replace(Trim(Owner.SelectedItem.Value), "'", "''") & "'"
            Else
                WhereClause = WhereClause & AndClause & "AssignedTo = '" & Replace(Trim(Owner.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        '-------------------------------------------------
        ' For ASSET - This is a select list
        '-------------------------------------------------

        If Trim(StatusDropDownList.SelectedItem.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' Status matches on the item text, which for this list equals its value.
                WhereClause = "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Text), "'", "''") & "'"
            Else
                WhereClause = WhereClause & AndClause & "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Text), "'", "''") & "'"
            End If
        End If

        '------------------------------------------------
        ' Handle Supplier Field which is a drop down
        ' which is a free text entry to a "like" field
        '------------------------------------------------
        If Trim(Supplier.SelectedItem.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' Publisher is a contains match, so a supplier entry Soft gives Publisher Like
                ' '%Soft%'.
                WhereClause = "Publisher Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            Else
                WhereClause = WhereClause & AndClause & "Publisher Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        '------------------------------------------------
        ' Handle Priority Field which is a drop down
        ' which is a free text entry to a "like" field
        '------------------------------------------------
        If Trim(Priority.SelectedItem.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' Here the priority goes in as a quoted string, such as Priority = '2', whereas
                ' Page_Load's clause uses it unquoted.
                WhereClause = "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
            Else
                WhereClause = WhereClause & AndClause & "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
            End If
        End If


        '---------------------------------------------
        ' Medium Text Fields
        '---------------------------------------------

        If Trim(Comment.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' The Comment box searches Description for a substring.
                WhereClause = "Description Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                WhereClause = WhereClause & AndClause & "Description Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If

        '---------------------------------------------
        ' Long Text Fields
        '---------------------------------------------
        If Trim(Location.Text).Length = 0 Then
        Else
            If WhereClause = "" Then
                ' The Location box searches PartNumber for a substring.
                WhereClause = "PartNumber Like '%" & Replace(Trim(Location.Text), "'", "''") & "%'"
            Else
                WhereClause = WhereClause & AndClause & "PartNumber Like '%" & Replace(Trim(Location.Text), "'", "''") & "%'"
            End If
        End If


        '---------------------------------------------------------------------
        ' Done Enter Fields To Check
        '--------------------------------------------------------------------- 

        '-----------------------------------------------------------------
        ' If Where Clause is Empty bring back everything
        '-----------------------------------------------------------------

        If WhereClause = "" Then
            ' No filled field means all rows. BindData's own default of 1=3 applies only when no
            ' criteria were ever stored.
            WhereClause = "1=1"
        End If

        '----------------------------------------------------------------
        ' Setup Sort Order Variables for the Select Statement
        '----------------------------------------------------------------
        If Trim(SortBy.SelectedItem.Text).Length = 0 Then
        Else
            ' A sort is recorded only when both a field and a direction are chosen, and anything
            ' other than Descending maps to ASC. For example, Status with Descending stores Status
            ' DESC as SoftwareSearchOrder.
            If Trim(SortOrder.SelectedItem.Text).Length = 0 Then
            Else
                tempSortBy = Trim(SortBy.SelectedItem.Text)
                If Trim(Trim(SortOrder.SelectedItem.Text)) = "Descending" Then
                    tempSortOrder = "DESC"
                Else
                    tempSortOrder = "ASC"
                End If
                tempDirection = tempSortBy & " " & tempSortOrder
                ' Flags so the Session variable is only set if a proper Sort Order is selected
                Session.Remove("SoftwareSearchOrder")
                Session.Add("SoftwareSearchOrder", tempDirection)
            End If
        End If


        '------------------------------------------------------------------------
        ' Set the Session variable to the new Criteria and default back to page
        ' number 1 and reset. This is so it no longer returns to a page other
        ' than 0, because the DataGrid1.CurrentPageIndex = 0 does no appear to
        ' set the Session variable.
        '------------------------------------------------------------------------


        Session.Remove("SoftwareSearchTabCriteria")
        ' BindData reads the criteria from this session key, so they survive trips to other tabs.
        ' The saved page is reset to 0 as well, because later loads reapply the session value
        ' rather than CurrentPageIndex.
        Session.Add("SoftwareSearchTabCriteria", WhereClause)

        Session.Remove("SoftwareSearchDatagridPage")
        Session.Add("SoftwareSearchDatagridPage", 0)

        DataGrid1.CurrentPageIndex = 0
        ' Binds again with the new criteria. The column-header sort stored by SortResults still
        ' decides the order passed to the query.
        BindData()

ErrorHandler:
    End Sub

    Public Sub PopulateTable()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        '-----------------------------------------------------------------
        ' Check Permissions
        '----------------------------------------------------------------

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ' Without Read permission the grid is not bound, and a MsgBox script explains why.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have have permission to view the Software Module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Ascending and Descending become Asc and Desc in gbl_SortByOrder. Page_Load compares only
        ' the first three letters, so the shortened form still matches the next request's
        ' selection.
        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If
        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If

        BindData()

ErrorHandler:
    End Sub


    ''' <summary>
    ''' Leaving through the Software tab saves state twice: SaveDirtyData stores the field values,
    ''' and GoneOut stores the search state that Page_Load restores on return.
    ''' </summary>
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        '--------------------------------------
        ' Remove The Cookie
        ' DO NOT WANT TO DO THIS
        ' WANT THE COOKIE TO STICK
        '--------------------------------------

        GoneOut()

        Response.Redirect("Software.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Same two saves as the Software tab, then the attachments page is opened.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        '--------------------------------------
        ' Remove The Cookie
        ' DO NOT WANT TO DO THIS
        ' WANT THE COOKIE TO STICK
        '--------------------------------------

        GoneOut()

        Response.Redirect("SoftwareAttachments.aspx")

ErrorHandler:
    End Sub

    Private Sub Inventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Blanks every field and the results, drops the stored criteria and page, then reloads the
    ''' page with a GET. That new request is a first load, so RestoreDirtyData and Page_Load's
    ''' cookie or GoneOut restore all run on it.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '-----------------------------------------------------------------
        ' Clear all the fields out and the Search Results
        '-----------------------------------------------------------------
        AssetID.Text = ""
        Location.Text = ""
        ReceivedDate.Text = ""
        DeployedDate.Text = ""
        SupportDate.Text = ""
        AdvancedSearchCriteria.Text = ""

        ' Each list goes back to its first item, whose text is set to empty. This turns the Status
        ' list's single-space item into an empty one, which the trimmed checks treat the same way.
        Owner.Items(0).Text = ""
        Owner.SelectedIndex = 0

        StatusDropDownList.Items(0).Text = ""
        StatusDropDownList.SelectedIndex = 0

        Supplier.SelectedItem.Text = ""

        Priority.Items(0).Text = ""
        Priority.SelectedIndex = 0

        SortBy.Items(0).Text = ""
        SortBy.SelectedIndex = 0

        SortOrder.Items(0).Text = ""
        SortOrder.SelectedIndex = 0

        Comment.Text = ""

        DBID.Text = ""


        ' Clear DataGrid

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""

        ' Without SoftwareSearchTabCriteria, BindData falls back to 1=3, so the reloaded page
        ' shows an empty grid.
        Session.Remove("SoftwareSearchTabCriteria")
        Session.Remove("SoftwareSearchDatagridPage")

        Response.Redirect("SoftwareSearch.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns the business object's permission answer for one module and action. LDAP logins pass
    ''' their login type in place of the ID, so all LDAP agents, or all LDAP contacts, are checked
    ''' under one ID. If the call fails while the handler is active, the function returns its
    ''' default of False, which callers treat as no permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim bizObj As Object = CreateObject("EasyAccess.biz")
        Dim Permissions As Boolean
        Permissions = bizObj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = Permissions
        bizObj = Nothing

ErrorHandler:
    End Function

    ''' <summary>
    ''' Declared without a return type, it returns Nothing, and callers ignore the result. Its
    ''' effect is the Enabled state of the search and tab buttons.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "Contact" Then
        End If

        ' Without Read permission the Search button is disabled, and in the block below so are the
        ' Software and Attributes buttons.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            SearchButton.Enabled = False
        End If

        '---------------------------------------------
        ' Permissions
        '---------------------------------------------
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Me.Asset.Enabled = False
            Attributes.Enabled = False
        End If

        ' The tab buttons are enabled only while RecordLockSoftwareID is present in session. This
        ' block runs last, so it alone decides whether Attributes ends up enabled.
        If Session("RecordLockSoftwareID") Is Nothing Then
            Components.Enabled = False
            Attributes.Enabled = False
            Finances.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            Attachments.Enabled = False
            Me.Audit.Enabled = False
        Else
            Components.Enabled = True
            Attributes.Enabled = True
            Finances.Enabled = True
            Schedule.Enabled = True
            Associations.Enabled = True
            Attachments.Enabled = True
            Me.Audit.Enabled = True
        End If

ErrorHandler:
    End Function

    ''' <summary>
    ''' Clicking the column already sorted on flips Desc and Asc; clicking a new column keeps the
    ''' current direction. The column name is then mapped to its position, so BindData can shade it
    ''' and send the column and direction to the query.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("SoftwareSearchSortColumn") = e.SortExpression Then
            If Session("SoftwareSearchSortOrder") = "Desc" Then
                Session.Remove("SoftwareSearchSortOrder")
                Session.Add("SoftwareSearchSortOrder", "Asc")
            Else
                Session.Remove("SoftwareSearchSortOrder")
                Session.Add("SoftwareSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("SoftwareSearchSortColumn")
        Session.Add("SoftwareSearchSortColumn", e.SortExpression)

        ' Positions follow the order in which BindData adds columns: SoftwareID 0, SoftwareName 1,
        ' DownloadURL 2, AssignedTo 3, Status 4. An unknown expression leaves the key removed, and
        ' BindData then restores 0.
        Session.Remove("SoftwareSearchSortColumnNumber")
        If Session("SoftwareSearchSortColumn") = "SoftwareID" Then
            Session.Add("SoftwareSearchSortColumnNumber", 0)
        End If
        If Session("SoftwareSearchSortColumn") = "SoftwareName" Then
            Session.Add("SoftwareSearchSortColumnNumber", 1)
        End If
        If Session("SoftwareSearchSortColumn") = "DownloadURL" Then
            Session.Add("SoftwareSearchSortColumnNumber", 2)
        End If
        If Session("SoftwareSearchSortColumn") = "AssignedTo" Then
            Session.Add("SoftwareSearchSortColumnNumber", 3)
        End If
        If Session("SoftwareSearchSortColumn") = "Status" Then
            Session.Add("SoftwareSearchSortColumnNumber", 4)
        End If

        BindData()

ErrorHandler:
    End Sub


    ''' <summary>
    ''' The new page is saved in session so that Page_Load can reapply it when the user returns from
    ''' another tab.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SoftwareSearchDatagridPage")
        Session.Add("SoftwareSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub
    ''' <summary>
    ''' Before opening a record, checks whether the results predate the last recorded change to
    ''' software data. If they do, and another session made the change, it rebinds and asks the user
    ''' to choose again. Otherwise it passes the chosen ID to Software.aspx through session keys.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        Dim bizObj As bizClass
        Dim SoftwareID As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim DBTimeStamp As DateTime = CDate(Application.Item("SoftwareDBTimestamp"))

        If e.CommandName = "AssetID_Click" Then
            '-------------------------------------------------------
            ' Check for Changes to Search Results
            '-------------------------------------------------------

            If DateDiff(DateInterval.Second, DBTimeStamp, CDate(Session("SoftwareSearchResultsTimestamp"))) < 0 Then
                ' DateDiff counts seconds from the database timestamp to the results timestamp, so
                ' a negative value means the results were taken earlier. Results at 10:00:00 and a
                ' change at 10:00:05 give -5, so the results are stale. No refresh happens when
                ' the change came from this request's own session ID.
                If CurrentSession.Equals(Application.Item("SoftwareSubmitterSessionID")) = False Then
                    BindData()
                    Session.Remove("SoftwareSearchResultsTimestamp")
                    Session.Add("SoftwareSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If

            ' DataKeys is indexed by the row's position on the current page, which gives the key
            ' of the clicked row.
            SoftwareID = DataGrid1.DataKeys.Item(e.Item.ItemIndex())

            bizObj = New bizClass
            bizObj.ClearSoftwareDirtyData()
            bizObj = Nothing

            Session.Remove("HighlightedSoftwareID")
            ' Stores the row position for highlighting, the ID that Software.aspx should try to
            ' lock, and the current grid page. Any schedule lock ID is dropped.
            Session.Add("HighlightedSoftwareID", e.Item.ItemIndex)

            Session.Remove("RecordLockSoftwareIDTryAndGetLock")
            Session.Add("RecordLockSoftwareIDTryAndGetLock", SoftwareID)

            Session.Remove("RecordLockScheduleID")

            Session.Remove("SoftwarePageIndex")
            Session.Add("SoftwarePageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("Software.aspx")

        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Runs the query from the session criteria and header sort, rebuilds the five grid columns,
    ''' binds them, and writes the page and count labels. PopulateTable, QuickSearch_Click, paging,
    ''' sorting and the stale-result refresh all call it, so one request can bind more than once.
    ''' </summary>
    Public Sub BindData()

        '---------------------------------------------------------------------------------------
        ' Summary:	Searches the soft Table of the EasyAccess database with the defined 
        '               search criteria
        ' Arguments:	
        ' Returns:	Displays a data table on the screen with the search results
        '----------------------------------------------------------------------------------------

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim bizObj As Object
        Dim ds As New DataSet
        Dim PageTotalRecords As Integer
        Dim PageFirstRecord As Integer
        Dim PageLastRecord As Integer
        Dim OrderBy As String
        Dim WhereClause As String
        Dim Column As ButtonColumn
        Dim Column3, Column4, Column6 As BoundColumn
        Dim Column7 As ButtonColumn

        ' Added Error Trapping for the InitialLoad as the Database returns and Error.
        If IsNothing(Session("SoftwareSearchTabCriteria")) = False Then
            WhereClause = Session("SoftwareSearchTabCriteria")
        Else
            ' 1=3 matches no rows and also marks the state in which no search has been run. The
            ' empty-result branch below checks for this exact text and leaves the count label
            ' blank.
            WhereClause = "1=3"
        End If

        '---------------------------------------------------------------------------------
        ' Set Order Settings
        ' Default to SoftwareID ASC if none is specified
        '---------------------------------------------------------------------------------
        If IsNothing(Session("SoftwareSearchOrder")) = False Then
            OrderBy = Session("SoftwareSearchOrder")
            Session.Remove("SoftwareSearchOrder")
            Session.Add("SoftwareSearchOrder", "Software ASC")
        Else
            OrderBy = "SoftwareID ASC"
        End If
        ' Defaults for the header sort are SoftwareID, Desc and column number 0. These three keys
        ' drive the query order and the column shading below.
        If IsNothing(Session("SoftwareSearchSortOrder")) Then
            Session.Add("SoftwareSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("SoftwareSearchSortColumn")) Then
            Session.Add("SoftwareSearchSortColumn", "SoftwareID")
        End If
        If IsNothing(Session("SoftwareSearchSortColumnNumber")) Then
            Session.Add("SoftwareSearchSortColumnNumber", 0)
        End If

        bizObj = CreateObject("BizClass.NET")
        ' The order passed to the query is the header-sort column followed by its direction. On a
        ' first load that is SoftwareID Desc; clicking the AssignedTo header might then give
        ' AssignedTo Desc.
        ds = bizObj.EAGet("Software", "*", WhereClause, 9999, Session("SoftwareSearchSortColumn") & " " & Session("SoftwareSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The row count of the returned table is the full result size and becomes the total in the
        ' Displaying label.
        PageTotalRecords = ds.Tables(0).Rows.Count

        ' Columns are added in code, so they are cleared first. Without this, a second bind in the
        ' same request would add a second set of columns.
        DataGrid1.Columns.Clear()

        Column = New ButtonColumn
        Column.HeaderText = Application.Item(Session("Language") & " Software ID")
        Column.DataTextField = "SoftwareID"
        Column.SortExpression = "SoftwareID"
        ' DataGrid1_Click opens a record only for this command name.
        Column.CommandName = "AssetID_Click"
        Column.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Column)

        Column3 = New BoundColumn
        Column3.HeaderText = Application.Item(Session("Language") & " SoftwareName")
        Column3.DataField = "SoftwareName"
        Column3.SortExpression = "SoftwareName"
        DataGrid1.Columns.Add(Column3)


        Column4 = New BoundColumn
        Column4.HeaderText = Application.Item(Session("Language") & " Download URL")
        Column4.DataField = "DownloadURL"
        Column4.SortExpression = "DownloadURL"
        DataGrid1.Columns.Add(Column4)

        Column6 = New BoundColumn
        Column6.HeaderText = Application.Item(Session("Language") & " AssignedTo")
        Column6.DataField = "AssignedTo"
        Column6.SortExpression = "AssignedTo"
        DataGrid1.Columns.Add(Column6)


        '-------------------------------------------
        ' Status column
        '-------------------------------------------

        Column7 = New ButtonColumn
        ' The Status column is also a button column, but with no command name set its clicks do
        ' not match the AssetID_Click test in DataGrid1_Click.
        Column7.HeaderText = Application.Item(Session("Language") & " Status")
        Column7.DataTextField = "Status"
        Column7.SortExpression = "Status"
        DataGrid1.Columns.Add(Column7)

        '------------------------------------------------------------------------
        ' Reset Grid for New Result
        '------------------------------------------------------------------------

        If PageTotalRecords < 20 Then
            ' The arithmetic below assumes 20 rows per page. With fewer than 20 rows everything
            ' fits on the first page, so a leftover higher page index is reset to 0.
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = (ds.Tables(0))
        DataGrid1.DataBind()

        ' Items holds only the rows on the current page, so zero items means there is nothing to
        ' show.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = True
            ' A search that returns no rows first shows No Software found. That text is replaced
            ' by No Search Results unless gbl_SearchCriteriaString starts with 1=2, which is the
            ' empty search made right after login.
            If WhereClause <> "1=3" Then

                NumFoundLabel.Text = Application.Item(Session("Language") & " No Software found")
                NumFoundLabel.ForeColor = Color.White

                ' if user has requested a search and no data is returned.
                If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then

                Else

                    NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                    NumFoundLabel.ForeColor = Color.White

                End If

            Else

                ' if the initial screen load
                NumFoundLabel.Text = ""

            End If

            '-----------------------------------------------------------------------------------------------
            ' Logic to process regular returns and calculate indexes for headline and display properly
            '------------------------------------------------------------------------------------------------
        Else
            ' The page number is shown 1-based: CurrentPageIndex 2 with PageCount 5 reads Viewing
            ' Page 3 Of 5.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            NumFoundLabel.Visible = True
            ' Rows are numbered at 20 per page. Page index 2 gives a first row of 3*20-19 = 41,
            ' and 7 items on that page make the last row 47, shown as Displaying 41-47 Of the
            ' total.
            PageFirstRecord = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            PageLastRecord = PageFirstRecord + DataGrid1.Items.Count - 1

            ' These are distinct labels so I can color code them separately
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & PageFirstRecord & "-" & PageLastRecord & " " & Application.Item(Session("Language") & " Of") & " " & PageTotalRecords
            NumFoundLabel.ForeColor = Color.White

        End If

        '------------------------------------------------------------------------------------
        ' Dispose of these variables as soon as you are done with them--DO NOT DELETE
        '------------------------------------------------------------------------------------

        ds.Dispose()
        bizObj = Nothing

        If IsNothing(Session("SoftwareSearchDatagridPage")) = False Then
            ' The saved page is applied after DataBind, so it affects only the next bind.
            DataGrid1.CurrentPageIndex = Session("SoftwareSearchDatagridPage")
        End If

        ' Shades the header and cells of the sorted column. The number comes from SortResults or
        ' the default 0, and it must fall within the five columns added above.
        DataGrid1.Columns(Session("SoftwareSearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("SoftwareSearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro

ErrorHandler:
    End Sub


    ''' <summary>
    ''' Captures the search state that Page_Load restores on the next first load while GoneOut is
    ''' True: the priority value, the advanced text, the sort indexes and the save-search flag.
    ''' Status and PageNum are stored too, and the other keys named here are only removed.
    ''' </summary>
    Public Sub GoneOut()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Turn on GoneOut Flag and retain Search Criteria

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")

        Session.Remove("SoftwareId")


        Session.Remove("Priority")
        ' Stored by value, so the first-load restore can find the item again with FindByValue.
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
        ' Indexes rather than texts are stored, so Page_Load can assign SelectedIndex directly.
        ' This relies on SortBy and SortOrder keeping their item order from Page_Load.
        Session.Add("SortBy", SortBy.SelectedIndex)

        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)

        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clears the saved form data, ends the session and returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Clear Dirty data
        ClearDirtyData()

        ' End Security Session
        Session.Abandon()

        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks the login ID up first in Agents, then in LDAPLogin. An Agents row counts as logged in
    ''' unless its Status is NULL or Logged Out. An LDAPLogin row counts unless its Status is Logged
    ''' Out, so a NULL status passes there. No row in either table returns False, as does any error
    ''' while the handler is active.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        '------------------------------------------------------------
        ' Check for a Login ID
        ' Then check for other Login types
        '------------------------------------------------------------
        Dim LoginID As String = Replace(Session("LoginID"), "'", "''")
        Dim bizObj As Object = CreateObject("EasyAccess.biz")
        ' The ID goes into the SQL text with its quotes doubled, so x'y becomes 'x''y'. Only the
        ' Status column is requested.
        Dim Rset As ADODB.Recordset = bizObj.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        '-----------------------------------------------------------
        ' found an Agent ID
        '-----------------------------------------------------------
        If Rset.EOF = True Then
            StillLoggedIn = False
            Rset.Close()
            bizObj = Nothing

            '-----------------------------------------------------------------
            ' Check the LDAP Login ID
            '-----------------------------------------------------------------
            bizObj = CreateObject("EasyAccess.biz")
            Rset = bizObj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            '-----------------------------------------------------------------
            ' Did not find a Record
            '-----------------------------------------------------------------
            If Rset.EOF = True Then
                StillLoggedIn = False

                '-----------------------------------------------------------------
                ' Found a Record--Check to see if it is "Logged In"
                '-----------------------------------------------------------------
            Else
                ' AndAlso keeps the Logged Out comparison from running on a NULL status.
                If Not IsDBNull(Rset.Fields("Status").Value) AndAlso Rset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

            '------------------------------------------------------------
            ' Found a record--Check to See if they are logged in
            '------------------------------------------------------------
        Else
            'Remember that you closed the Recordset before assuming that there
            'isn't a record in the Agents Table.
            'DO NOT COMMENT OUT
            Rset.MoveFirst()

            '------------------------------------------------------------
            ' First check if the Status is NULL for a Contact
            ' and return not logged in
            '------------------------------------------------------------
            If IsDBNull(Rset.Fields("Status").Value) Then
                StillLoggedIn = False

                '------------------------------------------------------------
                ' If not NULL then chech that status is "Logged Out"
                ' and return not logged in
                '------------------------------------------------------------
            Else
                If Rset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False

                    '------------------------------------------------------------
                    ' Otherwise return logged in.
                    '------------------------------------------------------------
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Both branches reach this point holding the recordset opened last, which is closed before
        ' the object reference is released.
        Rset.Close()
        bizObj = Nothing

ErrorHandler:
    End Function

    ''' <summary>
    ''' Like the other tab and link handlers, it saves the form to session so that RestoreDirtyData
    ''' can refill it on return, then redirects.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the form, sets OpenAssetRedirect and goes to the general search page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        Session.Remove("OpenAssetRedirect")
        Session.Add("OpenAssetRedirect", "True")

        Response.Redirect("Search.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the form, sets Priority1Redirect and goes to the general search page. It has no
    ''' Tracing guard, so any error propagates.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SaveDirtyData()

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Response.Redirect("Search.aspx")

    End Sub

    ''' <summary>
    ''' Opens Software.aspx with StartNewSoftware set. Unlike CreateNewAsset_Click, it keeps the
    ''' saved form data and the record-lock keys.
    ''' </summary>
    Private Sub StartNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewAsset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")

        Response.Redirect("Software.aspx")

ErrorHandler:
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        Response.Redirect("SoftwareLicenses.aspx")

ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")

ErrorHandler:
    End Sub


    ''' <summary>
    ''' Returns to the console page named in session after saving the form.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()

        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Copies non-blank fields into SoftwareSearch_ session keys for RestoreDirtyData. A blank
    ''' field does not remove its key, so a value saved on an earlier exit stays in session and is
    ''' restored again.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Trim(AssetID.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_SoftwareID")
            Session.Add("SoftwareSearch_SoftwareID", AssetID.Text)
        End If

        If Trim(Location.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_Location")
            Session.Add("SoftwareSearch_Location", Location.Text)
        End If

        If Trim(ReceivedDate.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_ReceivedDate")
            Session.Add("SoftwareSearch_ReceivedDate", ReceivedDate.Text)
        End If

        If Trim(DeployedDate.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_DeployedDate")
            Session.Add("SoftwareSearch_DeployedDate", DeployedDate.Text)
        End If

        If Trim(SupportDate.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_SupportDate")
            Session.Add("SoftwareSearch_SupportDate", SupportDate.Text)
        End If

        If Trim(AdvancedSearchCriteria.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_AdvancedSearchCriteria")
            Session.Add("SoftwareSearch_AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
        End If

        If Trim(Owner.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_Owner_Text")
            Session.Add("SoftwareSearch_Owner_Text", Owner.SelectedItem.Text)
            Session.Remove("SoftwareSearch_Owner_Value")
            Session.Add("SoftwareSearch_Owner_Value", Owner.SelectedItem.Value)
        End If

        If Trim(StatusDropDownList.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_StatusDropDownList_Text")
            Session.Add("SoftwareSearch_StatusDropDownList_Text", StatusDropDownList.SelectedItem.Text)
            Session.Remove("SoftwareSearch_StatusDropDownList_Value")
            Session.Add("SoftwareSearch_StatusDropDownList_Value", StatusDropDownList.SelectedItem.Value)
        End If

        If Trim(Supplier.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_Supplier")
            Session.Add("SoftwareSearch_Supplier", Supplier.SelectedItem.Text)
        End If

        If Trim(Priority.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_Priority_Text")
            Session.Add("SoftwareSearch_Priority_Text", Priority.SelectedItem.Text)
            Session.Remove("SoftwareSearch_Priority_Value")
            Session.Add("SoftwareSearch_Priority_Value", Priority.SelectedItem.Value)
        End If

        If Trim(DBID.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_DBID")
            Session.Add("SoftwareSearch_DBID", DBID.Text)
        End If

        If Trim(SortBy.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_SortBy_Text")
            Session.Add("SoftwareSearch_SortBy_Text", SortBy.SelectedItem.Text)
            Session.Remove("SoftwareSearch_SortBy_Value")
            Session.Add("SoftwareSearch_SortBy_Value", SortBy.SelectedItem.Value)
        End If
        If Trim(SortOrder.SelectedItem.Text).Length = 0 Then
        Else
            Session.Remove("SoftwareSearch_SortOrder_Text")
            Session.Add("SoftwareSearch_SortOrder_Text", SortOrder.SelectedItem.Text)
            Session.Remove("SoftwareSearch_SortOrder_Value")
            Session.Add("SoftwareSearch_SortOrder_Value", SortOrder.SelectedItem.Value)
        End If
        ' The checked marker is only ever added here, never removed.
        If SaveSrchCheckBox.Checked Then
            Session.Remove("SoftwareSearch_SaveSrchCheckBox")
            Session.Add("SoftwareSearch_SaveSrchCheckBox", "checked")
        Else
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Delegates to bizClass.ClearSoftwareDirtyData. It is used on logout and before starting new
    ''' records.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim bizObj As New bizClass

        bizObj.ClearSoftwareDirtyData()
        bizObj = Nothing

ErrorHandler:
    End Sub


    ''' <summary>
    ''' Called by Page_Load on each first load, after the lists are filled; FindByValue can only
    ''' find items already loaded. The cookie and GoneOut restores in Page_Load run after it and
    ''' overwrite any field they carry.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If IsNothing(Session("SoftwareSearch_SoftwareID")) = False Then
            AssetID.Text = Session("SoftwareSearch_SoftwareID")
        End If

        If IsNothing(Session("SoftwareSearch_Location")) = False Then
            Location.Text = Session("SoftwareSearch_Location")
        End If

        If IsNothing(Session("SoftwareSearch_ReceivedDate")) = False Then
            ReceivedDate.Text = Session("SoftwareSearch_ReceivedDate")
        End If

        If IsNothing(Session("SoftwareSearch_DeployedDate")) = False Then
            DeployedDate.Text = Session("SoftwareSearch_DeployedDate")
        End If

        If IsNothing(Session("SoftwareSearch_SupportDate")) = False Then
            SupportDate.Text = Session("SoftwareSearch_SupportDate")
        End If

        If IsNothing(Session("SoftwareSearch_AdvancedSearchCriteria")) = False Then
            AdvancedSearchCriteria.Text = Session("SoftwareSearch_AdvancedSearchCriteria")
        End If

        If IsNothing(Session("SoftwareSearch_Supplier")) = False Then
            ' Supplier was saved from its Text and is matched here by Value; for these string
            ' items the two are equal.
            Supplier.SelectedIndex = Supplier.Items.IndexOf(Supplier.Items.FindByValue(Session("SoftwareSearch_Supplier")))
        End If

        If IsNothing(Session("SoftwareSearch_DBID")) = False Then
            DBID.Text = Session("SoftwareSearch_DBID")
        End If
        If IsNothing(Session("SoftwareSearch_SaveSrchCheckBox")) = False And Session("SoftwareSearch_SaveSrchCheckBox") = "checked" Then
            SaveSrchCheckBox.Checked = True
        End If

        ' A saved value missing from the list gives index -1, which leaves the blank first item
        ' reported as selected.
        If IsNothing(Session("SoftwareSearch_Owner_Value")) = False Then
            Owner.SelectedIndex = Owner.Items.IndexOf(Owner.Items.FindByValue(Session("SoftwareSearch_Owner_Value")))
        End If

        If IsNothing(Session("SoftwareSearch_StatusDropDownList_Value")) = False Then
            StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(Session("SoftwareSearch_StatusDropDownList_Value")))
        End If

        If IsNothing(Session("SoftwareSearch_Priority_Value")) = False Then
            Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("SoftwareSearch_Priority_Value")))
        End If

        If IsNothing(Session("SoftwareSearch_BackUpDropDown_Value")) = False Then
            Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("SoftwareSearch_Priority_Value")))
        End If

        If IsNothing(Session("SoftwareSearch_SortBy_Value")) = False Then
            SortBy.SelectedIndex = SortBy.Items.IndexOf(SortBy.Items.FindByValue(Session("SoftwareSearch_SortBy_Value")))
        End If

        If IsNothing(Session("SoftwareSearch_SortOrder_Value")) = False Then
            SortOrder.SelectedIndex = SortOrder.Items.IndexOf(SortOrder.Items.FindByValue(Session("SoftwareSearch_SortOrder_Value")))
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clears the saved form data, sets StartNewIncident and goes to the incident page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ClearDirtyData()

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

ErrorHandler:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
ErrorHandler:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")

ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")

ErrorHandler:
    End Sub


    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clears the saved form data and the record-lock keys, and sets both StartNewSoftware and
    ''' CreateNewSoftware. It also empties the grid and disables the tab buttons before redirecting
    ''' to Software.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ClearDirtyData()

        '-------------------------------------------------------------
        ' Check for Open Record Locks
        ' First Clear Old Record locks and set up read only mode
        '-------------------------------------------------------------
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")

        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")

        ' Clear DataGrid

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""

        '-----------------------------------------------
        ' Create a new Asset ID
        '-----------------------------------------------
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")

        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Me.Audit.Enabled = False

        '-------------------------------------------------------------
        ' Check for Open Record Locks
        ' First Clear Old Record locks and set up read only mode
        '-------------------------------------------------------------
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")

        Response.Redirect("Software.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Goes straight to the asset console without saving the form, unlike the tab buttons.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click

        Response.Redirect("AssetConsole.aspx")

    End Sub

    ''' <summary>
    ''' Help also leaves without saving the form or the search state.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
