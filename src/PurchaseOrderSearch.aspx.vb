' Purchase order search page: on every request it checks the login, account status and Requisition
' read permission, fills the filter dropdowns once, and lists matching purchase orders in a
' sortable, paged grid whose columns are rebuilt on each bind. QuickSearch_Click turns the
' filled-in fields into a SQL WHERE string and saves it in
' Session("gbl_PurchaseOrderSearchCriteriaString"). BindData runs at the end of each Page_Load and
' reads that saved string, so results survive postbacks and trips to other pages. Sort column,
' sort order and grid page also live in session keys shared by SortResults, DataGrid1_Paged and
' BindData. The Tier dropdowns cascade, each choice reloading the lists below it. Clicking an
' order ID stores it as a record lock, which SetLoginView then uses to enable the detail links.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing

''' <summary>
''' Most routines start with the same guard. When Session("Tracing") is "False", a runtime error
''' jumps to a ProcError label that ends the routine quietly. With any other value, errors propagate
''' to ASP.NET.
''' </summary>
Public Class PurchaseOrderSearch
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Designer plumbing that runs at page Init, before Page_Load, and calls the empty
    ''' InitializeComponent.
    ''' </summary>
    Private Sub Page_Init (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, first visit and postback alike, and always before control events such
    ''' as QuickSearch_Click. The order is: login and permission redirects first, then one-time
    ''' dropdown filling, date checks, page restore and one-shot redirect flags, with BindData last
    ''' so the grid reflects the criteria saved in session.
    ''' </summary>
    Private Sub Page_Load (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Local, so it starts empty on every request. It is only compared with the saved criteria;
        ' the grid query itself comes from the session copy that BindData reads.
        Dim SearchCriteriaString As String
        Dim oBizObject As Object
        Dim oDS As DataSet
        Dim oDR As DataRow 'Data Row
        ' With Tracing "False", an error jumps to the empty ProcError label at the end, so the
        ' load just stops with no message.
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        ' Contact logins, plain or LDAP, are sent to their console page before any other work.
        ' Response.Redirect ends the current response.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' A missing LoggedIn key means there is no live session, so the login page is told it was
        ' a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'Brings user back to the page they were at if they hit the back button and no longer logged in.
        If StillLoggedIn() = False Then
            ' StillLoggedIn re-reads the account status from the database, so a user marked Logged
            ' Out is sent to the login page even if the session is still alive.
            Response.Redirect("Login.aspx")
        End If
        ' Applies the user's stored locale to Session.LCID, so IsDate and CDate below parse dates
        ' in that culture. A stored 0 leaves the server default in place.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        If Me.Page.IsPostBack = False Then
            'This is used in order to redirect the user to the page under Security that they were at.
            Session.Remove("LastPage")
            ' UrlReferrer is Nothing when the browser sends no Referer header; LastPage then stays
            ' removed.
            If Request.UrlReferrer IsNot Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If
        'Check permissions.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            ' Replace doubles each single quote so the ID can sit inside a SQL string literal;
            ' O'Neil becomes O''Neil. Users without Read on the Requisition module go back to
            ' their console.
            Response.Redirect(Session("ConsolePage"))
        End If
        QuickSearch.ToolTip = "Click here to perform the Search"
        ' Captions are translated only on the first GET and only for non-English users. On
        ' postbacks the translated texts persist through the controls' view state.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        Dim rsObject As New ADODB.Recordset
        oDS = New DataSet
        '/Categorization Code
        'Also in Ticket Console, but here you are given the option to enter Categorization or ticket number.
        If Product.Items.Count < 1 Then
            ' The blank first entry means no Tier1 filter, because QuickSearch_Click skips items
            ' whose trimmed value is empty.
            Product.Items.Add(" ")
            oBizObject = CreateObject("BizClass.NET")
            ' Selects categorizations for the Requisition module or no module that are either
            ' shared (no company) or belong to a group the login is a member of. The trailing
            ' Group by Product yields one row per product, sorted ascending, capped at 9999 rows.
            oDS = oBizObject.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            '''''''''12/13/05Only have the products that Categorizations have been assigned to.
            For Each oDR In oDS.Tables(0).Rows
                Product.Items.Add(oDR("Product").ToString)
            Next
            oDS.Dispose()
        End If
        Status.ToolTip = "Please select the Status"

        '/Categorization Code  Version, OS and DB are dropdowns. These can be populated with Add or Loaded from the DB.
        If Status.Items.Count < 1 Then
            ' Status values come from a different COM component as an ADODB recordset, so they are
            ' walked with EOF and MoveNext rather than a DataSet loop.
            oBizObject = CreateObject("EasyAccess.biz")
            rsObject = oBizObject.getStatusList("PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Clear()
            Status.Items.Add(" ")
            ' Sort orders the recordset rows by status. MoveFirst is skipped on an empty
            ' recordset, where EOF is already True and the loop does not run.
            rsObject.Sort = "Status Asc"
            If rsObject.EOF = False Then rsObject.MoveFirst()
            Do While rsObject.EOF = False
                ' Null statuses are skipped, so the leading item is the only blank one.
                If IsDBNull(rsObject.Fields("Status").Value) = False Then Status.Items.Add(rsObject.Fields("Status").Value)
                rsObject.MoveNext()
            Loop
            rsObject.Close()
            oBizObject = Nothing
        End If
        If Supplier.Items.Count < 1 Then
            ' Items carry the company name as text and CompanyID as value. QuickSearch_Click
            ' filters on the text, and Supplier_SelectedIndexChanged looks up contacts by that
            ' same name.
            Supplier.Items.Add(New ListItem("", ""))
            oBizObject = CreateObject("BizClass.NET")
            ' 1=1 matches every company; 9999 caps the number of rows returned.
            oDS = oBizObject.EAGet("Company", "CompanyName, CompanyID", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oDR In oDS.Tables(0).Rows
                Supplier.Items.Add(New ListItem(oDR("CompanyName").ToString, oDR("CompanyID").ToString))
            Next
            oDS.Dispose()
        End If
        If AttentionTo.Items.Count < 1 Then
            AttentionTo.Items.Add(" ")
            oBizObject = CreateObject("BizClass.NET")
            ' Seeds this session key with the match-all criterion when it is absent; the list
            ' query below does not read it.
            If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
                Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
            End If
            ' Contact logins get only their own ID; every other login type gets all contacts
            ' ordered by ID. Null IDs are dropped in the loop.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                oDS = oBizObject.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                oDS = oBizObject.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            For Each oDR In oDS.Tables(0).Rows
                If IsDBNull(oDR("ContactID")) = False Then
                    AttentionTo.Items.Add(New ListItem(oDR("ContactID").ToString))
                End If
            Next
            oDS.Dispose()
            oBizObject = Nothing
        End If
        ' Filled the same way as AttentionTo. Once a supplier is chosen,
        ' Supplier_SelectedIndexChanged replaces these items with that company's contacts.
        If SupplierContact.Items.Count < 1 Then
            SupplierContact.Items.Add(" ")
            oBizObject = CreateObject("BizClass.NET")
            If IsNothing(Session("PurchaseOrderSupplierContactSearchCriteria")) Then
                Session.Add("PurchaseOrderSupplierContactSearchCriteria", "1=1")
            End If
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                oDS = oBizObject.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                oDS = oBizObject.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            For Each oDR In oDS.Tables(0).Rows
                If IsDBNull(oDR("ContactID")) = False Then
                    SupplierContact.Items.Add(New ListItem(oDR("ContactID").ToString))
                End If
            Next
            oDS.Dispose()
            oBizObject = Nothing
        End If


        ' Fills the sort choices once. Desc is added first and selected, so the default is
        ' descending by PurchaseOrderID. GoneOut later saves both selected indexes in session.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("PurchaseOrderID")
            SortBy.Items.Add("RequisitionID")
            SortBy.Items.Add("AttentionTo")
            SortBy.Items.Add("Supplier")
            SortBy.Items.Add("SupplierContact")
            SortBy.Items.Add("Tier1")
            SortBy.Items.Add("Tier2")
            SortBy.Items.Add("Tier3")
            SortBy.Items.Add("Tier4")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 0
            SortOrder.Items.Add("Desc")
            SortOrder.Items.Add("Asc")
            SortOrder.SelectedIndex = 0
        End If
        ' This date check runs on every load, including postbacks from other controls; an empty
        ' box passes. The message is looked up in Application under the language name, a space and
        ' the English text, then rendered as a VBScript MsgBox script in the ErrorMessage label.
        ' Exit Sub then skips BindData for this request.
        If OrderDate.Text <> "" And IsDate(OrderDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Order Date is not in the correct format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Same check for the received date.
        If ReceivingDate.Text <> "" And IsDate(ReceivingDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Received Date is not in the correct format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'This should be done when winding through pages.
        If IsNothing(Session("PurchaseOrderSearchDatagridPage")) = False Then
            ' Restores the grid page saved by DataGrid1_Paged or QuickSearch_Click, so returning
            ' to this page shows the same page of results.
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderSearchDatagridPage")
        End If
        'This should only be done if I cam in here from Agent console opentickets OR if I am going through the pages.
        'Need to see what they are searching for, Initial load or paging through results.
        '''''''''If I came into the page and it was not a datagrid page_index change
        If Session("JustLoggedIn") = "True" Then
            If SearchCriteriaString = "" Then
                If Session("GoneOut") = "True" Then
                    SearchCriteriaString = "1=1"
                Else
                    SearchCriteriaString = "1=2"
                End If
            End If
            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")
        ElseIf SearchCriteriaString = "" Then
            SearchCriteriaString = "1=1"
        End If
        ' Only the plain Contact login type gets the ContactID restriction; for example, 1=1
        ' becomes 1=1 And ContactID = 'X'.
        If Session("LoginType") = "Contact" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
        End If
        ' Blanks the grid when GoneOut is not True and any of these differs from the saved state:
        ' the criteria computed above, or the sort field (a change counts unless the old field is
        ' CompanyName or the new one is Department), or the first three letters of the sort order
        ' (so Asc is compared with Des). BindData at the end still rebinds from the saved
        ' criteria.
        If Session("GoneOut") <> "True" And (Session("gbl_PurchaseOrderSearchCriteriaString") <> SearchCriteriaString Or (Session("gbl_PurchaseOrderSortByField") <> SortBy.SelectedItem.Text And (Session("gbl_PurchaseOrderSortByField") <> "CompanyName" And SortBy.SelectedItem.Text <> "Department")) Or Left(Session("gbl_PurchaseOrderSortByOrder"), 3) <> Left(SortOrder.SelectedItem.Text, 3)) Then
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            PageLabel1.Text = ""
            PageLabel1.Visible = False
            DataGrid1.Visible = False
        End If

        ' One-shot flags set by other pages. Each rewrites the local criteria to open items
        ' assigned to the agent or owned by the contact, then resets to False so it applies only
        ' once.
        If Session("OpenIncidentRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SearchCriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
        End If
        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                SearchCriteriaString = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If
        ' GoneOut and InitialLoad are reset on every load. Control events run after Page_Load, so
        ' a GoneOut set by QuickSearch_Click or DataGrid1_Click survives until the next load,
        ' where it keeps the grid from being blanked.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        ' Enables or disables the order detail links from the current record lock and shows their
        ' counts.
        SetLoginView()
        If Me.Page.IsPostBack = False Then
            'This is used in order to redirect the user to the page under Category that they were at.
            Session.Remove("LastPage")
            If Request.UrlReferrer IsNot Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If
        ' Always rebinds from the criteria saved in session, so the grid is rebuilt on every
        ' request. A QuickSearch click then binds a second time with its new criteria.
        BindData()
        Exit Sub
ProcError:

    End Sub

    ''' <summary>
    ''' Builds a SQL WHERE clause from the filled-in fields, joining each one after the first with
    ''' and. It stores the clause in session for BindData and shows page one. For example, PO 12
    ''' plus Status Open gives PurchaseOrderID = 12 and Status = 'Open'.
    ''' </summary>
    Private Sub QuickSearch_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        Dim SearchCriteriaString, SearchDate As String
        Dim dtADate As Date
        Dim DateFrom, DateTo As String
        Dim dtDDate As Date
        Dim DateDue, DateCompleted As String
        Dim SearchDateCompleted1, SearchDateCompleted2 As String
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        ' On failure the user gets a message box rather than a redirect, and no search is stored.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Requisition Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If OrderDate.Text <> "" And IsDate(OrderDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Order Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ReceivingDate.Text <> "" And IsDate(ReceivingDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Received Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Resets the my-orders flag so a plain search is not treated as a my-orders view.
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "False")
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrder", "False")
        If Trim(Me.PurchaseOrder.Text) <> "" Then
            ' Val reads only the leading number: 12abc gives PurchaseOrderID = 12. Text with no
            ' leading digits gives 0, which BindData's PurchaseOrderID > 0 condition excludes.
            SearchCriteriaString = "PurchaseOrderID = " & Val(Me.PurchaseOrder.Text)
        End If
        If Trim(RequisitionID.Text) <> "" Then
            If SearchCriteriaString = "" Then
                ' The % is only at the front, so this matches requisition IDs ending with the
                ' typed text. Quotes are doubled for the SQL literal.
                SearchCriteriaString = "RequisitionID Like '%" & Replace(RequisitionID.Text, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and RequisitionID Like '%" & Replace(RequisitionID.Text, "'", "''") & "'"
            End If
        End If
        If IsNothing(AttentionTo.SelectedItem) = False AndAlso Trim(AttentionTo.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "AttentionTo = '" & Replace(AttentionTo.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and AttentionTo = '" & Replace(AttentionTo.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        ' Compares the Supplier column with the company name in the item text, not with the
        ' CompanyID held in the item value.
        If IsNothing(Supplier.SelectedItem) = False AndAlso Trim(Supplier.SelectedItem.Text) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Supplier = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Supplier = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        If IsNothing(SupplierContact.SelectedItem) = False AndAlso Trim(SupplierContact.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "SupplierContact = '" & Replace(SupplierContact.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and SupplierContact = '" & Replace(SupplierContact.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If IsNothing(Status.SelectedItem) = False AndAlso Trim(Status.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        ' The four categorization dropdowns map to columns in order: Product to Tier1, Version to
        ' Tier2, Platform to Tier3 and Database to Tier4.
        If IsNothing(Product.SelectedItem) = False AndAlso Trim(Product.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If IsNothing(Version.SelectedItem) = False AndAlso Trim(Version.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If IsNothing(Platform.SelectedItem) = False AndAlso Trim(Platform.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If IsNothing(Database.SelectedItem) = False AndAlso Trim(Database.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        'DateTime values must be in the format "Year-Month-Day Hour:Minutes:Seconds" 
        If OrderDate.Text <> "" Or OrderDate.Text <> "" Then
            If IsNothing(OrderDate) = False Then
                If IsDate(OrderDate.Text) = False And OrderDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Order Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            SearchDate = OrderDate.Text
            ' CDate parses with the culture set from Session.LCID, so the same typed text can mean
            ' different days in different locales.
            dtADate = CDate(SearchDate)
            ' Month and day are not zero-padded, so the fifth of July gives "-7-5". Rows stored at
            ' any time of that day match.
            SearchDate = Year(dtADate) & "-" & Month(dtADate) & "-" & Day(dtADate)
            'need to change from date to character string for compare
            DateFrom = SearchDate
            'special case for a single date lookup
            If SearchCriteriaString = "" Then
                ' Both ends are inclusive, from midnight to 23:59:59 of the chosen day. When other
                ' filters exist, the range is joined after them with and.
                SearchCriteriaString = "OrderDate >= '" & SearchDate & "' And OrderDate <= '" & SearchDate & " 23:59:59'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and OrderDate >= '" & SearchDate & "' And OrderDate <= '" & SearchDate & " 23:59:59'"
            End If
        End If
        ' Same day-range logic for the received date. With both dates set, a row must match both
        ' days.
        If ReceivingDate.Text <> "" Or ReceivingDate.Text <> "" Then
            If IsNothing(ReceivingDate) = False Then
                If IsDate(ReceivingDate.Text) = False And ReceivingDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Receiving Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            SearchDate = ReceivingDate.Text
            dtDDate = CDate(SearchDate)
            ' The received date is matched the same way as the order date: any time of the
            ' chosen day.
            SearchDate = Year(dtDDate) & "-" & Month(dtDDate) & "-" & Day(dtDDate)
            'need to change from date to character string for compare
            DateFrom = SearchDate
            'special case for a single date lookup
            If SearchCriteriaString = "" Then
                SearchCriteriaString = "ReceivingDate >= '" & SearchDate & "' And ReceivingDate <= '" & SearchDate & " 23:59:59'"
            Else
                SearchCriteriaString = SearchCriteriaString & " and ReceivingDate >= '" & SearchDate & "' And ReceivingDate <= '" & SearchDate & " 23:59:59'"
            End If
        End If
        ' An empty form searches everything rather than nothing.
        If SearchCriteriaString = "" Then
            SearchCriteriaString = "1=1" '''''''''INS 12/10/2005 If they hit the quicksearch button without entering anything in, 
            'This should bring up ALL.
        End If
        ' Saving the criteria here is what makes later loads, paging and sorting repeat this
        ' search. The saved sort field and order are dropped.
        Session.Remove("gbl_PurchaseOrderSearchCriteriaString")
        Session.Add("gbl_PurchaseOrderSearchCriteriaString", SearchCriteriaString)
        Session.Remove("gbl_PurchaseOrderSortByField")
        Session.Remove("gbl_PurchaseOrderSortByOrder")
        Session.Remove("PurchaseOrderSearchDatagridPage")
        ' Page 0 is stored so the next Page_Load restores the first page of the new results.
        Session.Add("PurchaseOrderSearchDataGridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        ' Marks that the user acted here, so the next Page_Load keeps the grid. It also snapshots
        ' the dates, sort choices and page index in session.
        GoneOut()

        ' PopulateTable rechecks permission and then calls BindData, which reads the criteria just
        ' saved.
        PopulateTable()

        Exit Sub
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Each caption is looked up in Application under the session language, a space and the English
    ''' text. A missing key yields Nothing, which the Text properties show as empty.
    ''' </summary>
    Public Sub Translate()
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Purchase Order")
        Schedule.Text = Application.Item(Session("Language") & " Line Items")
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Purchase Order Search")
        Categorizationlabel.Text = Application.Item(Session("Language") & " Categorization")
        Whiteboard.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        ClassificationLabel.Text = Application.Item(Session("Language") & " Purchase Order Information")
        ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        Platformlabel.Text = Application.Item(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")

        PurchaseOrderLabel.Text = Application.Item(Session("Language") & " Purchase Order")
        RequisitionIDLabel.Text = Application.Item(Session("Language") & " Requisition")
        SupplierLabel.Text = Application.Item(Session("Language") & " Supplier")
        SupplierContactLabel.Text = Application.Item(Session("Language") & " Supplier Contact")
        AttentionToLabel.Text = Application.Item(Session("Language") & " Attention To")
        OrderDateLabel.Text = Application.Item(Session("Language") & " Order Date")
        ReceivingDateLabel.Text = Application.Item(Session("Language") & " Received Date")
        SortByLabel.Text = Application.Item(Session("Language") & " Sort By")
        SortOrderLabel.Text = Application.Item(Session("Language") & " Sort Order")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Linkbutton3.Text = Application.Item(Session("Language") & " Requisition Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help...")
        LinkButton2.Text = Application.Item(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application.Item(Session("Language") & " My Pending POs")
        StartNewIncident.Text = Application.Item(Session("Language") & " New Purchase Order")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change my Profile")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        QuickSearch.Text = Application.Item(Session("Language") & " Search")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        Exit Sub
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Permission-checked route into BindData. The sort-order block re-stores an existing Asc or
    ''' Desc value unchanged.
    ''' </summary>
    Public Sub PopulateTable()
        Dim strSQLChange, SaveSearchStr, SaveSearchReplaceStr, strSessionSet, SearchCriteria, SearchCriteriaString As String

        If Session("Tracing") = "False" Then On Error GoTo ProcError

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have Requisition Read Permissions.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Session("gbl_PurchaseOrderSortByOrder") = "Asc" Then
            Session.Remove("gbl_PurchaseOrderSortByOrder")
            Session.Add("gbl_PurchaseOrderSortByOrder", "Asc")
        End If
        If Session("gbl_PurchaseOrderSortByOrder") = "Desc" Then
            Session.Remove("gbl_PurchaseOrderSortByOrder")
            Session.Add("gbl_PurchaseOrderSortByOrder", "Desc")
        End If
        BindData()
        Exit Sub
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Opens the attachments page; SetLoginView enables this link only while an order is
    ''' record-locked.
    ''' </summary>
    Private Sub WhiteBoard_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("PurchaseOrderAttachments.aspx")
    End Sub

    ''' <summary>
    ''' Resets every filter and hides the grid for this response. Each dropdown goes back to its
    ''' first item, and that item's text and value are set to empty strings. The saved criteria in
    ''' session are left as they are, so the next load's BindData lists the last search again.
    ''' </summary>
    Private Sub ClearButton_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If IsNothing(Status.SelectedItem) = False Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = ""
            Status.SelectedItem.Value = ""
        End If
        If IsNothing(Supplier.SelectedItem) = False Then
            Supplier.SelectedIndex = 0
            Supplier.SelectedItem.Text = ""
            Supplier.SelectedItem.Value = ""
        End If
        If IsNothing(SupplierContact.SelectedItem) = False Then
            SupplierContact.SelectedIndex = 0
            SupplierContact.SelectedItem.Text = ""
            SupplierContact.SelectedItem.Value = ""
        End If
        If IsNothing(AttentionTo.SelectedItem) = False Then
            AttentionTo.SelectedIndex = 0
            AttentionTo.SelectedItem.Text = ""
            AttentionTo.SelectedItem.Value = ""
        End If
        If IsNothing(Product.SelectedItem) = False Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = ""
            Product.SelectedItem.Value = ""
        End If
        If IsNothing(Version.SelectedItem) = False Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = ""
            Version.SelectedItem.Value = ""
        End If
        If IsNothing(Platform.SelectedItem) = False Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = ""
            Platform.SelectedItem.Value = ""
        End If
        If IsNothing(Database.SelectedItem) = False Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = ""
            Database.SelectedItem.Value = ""
        End If

        SortBy.SelectedIndex = 0
        SortOrder.SelectedIndex = 0
        OrderDate.Text = ""
        ReceivingDate.Text = ""
        Me.PurchaseOrder.Text = ""
        RequisitionID.Text = ""
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Exit Sub
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Asks the permissions COM component whether the ID may perform PermissionType on EAModule.
    ''' LDAP logins are checked under the literal LDAP-Agent or LDAP-Contact instead of their own
    ''' ID. A trapped error returns False, the Boolean default, which callers treat as no
    ''' permission.
    ''' </summary>
    Function CheckPermissions (ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim rsObject As ADODB.Recordset
        Dim oBizObject As Object
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        oBizObject = CreateObject("EasyAccess.biz")
        CheckPermissions = oBizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBizObject = Nothing
ProcError:
    End Function

    ''' <summary>
    ''' With no record-locked order, the Line Items, Approvals, Associations, Attachments and
    ''' Preview links are disabled. Otherwise they are enabled, and three lookups count the order's
    ''' line items, attachments and associations.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoginType") = "Contact" Then

        End If

        'Go to database and retrieve what has already been populated here in terms of Categorizations. Also get list of Incident information.
        If Session("RecordLockPurchaseOrderID") Is Nothing Then
            Schedule.Enabled = False
            Approvals.Enabled = False
            Associations.Enabled = False
            Whiteboard.Enabled = False
            PreviewPurchaseOrderButton.Enabled = False
        Else
            'If the PurchaseOrder is open. Line Items, Attachments and Associations are open.
            Schedule.Enabled = True
            Approvals.Enabled = True
            Associations.Enabled = True
            Whiteboard.Enabled = True
            PreviewPurchaseOrderButton.Enabled = True
            Dim oDS As New DataSet
            Dim oBizObject As Object = CreateObject("BizClass.NET")
            ' The order ID is concatenated without quotes, so it must be numeric; up to 999 rows
            ' are counted. With 3 rows the link reads 3 Line Items in bold dark blue, and with 1
            ' row the singular key is used. With none, the existing caption stays.
            oDS = oBizObject.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDS.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Color.DarkBlue
                Schedule.Font.Bold = True
                If oDS.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Item")
                Else
                    Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Items")
                End If
            End If
            oBizObject = CreateObject("BizClass.NET")
            ' Attachments are matched on EAModuleID and labelled with the same singular/plural
            ' rule.
            oDS = oBizObject.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDS.Tables(0).Rows.Count > 0 Then
                Whiteboard.ForeColor = Color.DarkBlue
                Whiteboard.Font.Bold = True
                If oDS.Tables(0).Rows.Count = 1 Then
                    Whiteboard.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Whiteboard.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            oDS.Dispose()
            oBizObject = Nothing
            oBizObject = CreateObject("BizClass.NET")
            oDS = oBizObject.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDS.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If oDS.Tables(0).Rows.Count = 1 Then
                    Associations.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            oDS.Dispose()
            oBizObject = Nothing
        End If

ProcError:
    End Function
    '''''''''''INS 12/14/2005 allow sorting in Grid
    Sub SortResults (ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("PurchaseOrderSearchSortColumn") = e.SortExpression Then
            If Session("PurchaseOrderSearchSortOrder") = "Desc" Then
                Session.Remove("PurchaseOrderSearchSortOrder")
                Session.Add("PurchaseOrderSearchSortOrder", "Asc")
            Else
                Session.Remove("PurchaseOrderSearchSortOrder")
                Session.Add("PurchaseOrderSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("PurchaseOrderSearchSortColumn")
        Session.Add("PurchaseOrderSearchSortColumn", e.SortExpression)
        ' The number is the column index BindData highlights, matching the order in which BindData
        ' adds columns: ID 0, Purchase Order 1, Supplier 2, Status 3, Order Date 4, Tier1 5,
        ' Summary 6. Any other expression leaves the key removed until BindData resets it to 0.
        Session.Remove("PurchaseOrderSearchSortColumnNumber")
        If Session("PurchaseOrderSearchSortColumn") = "PurchaseOrderID" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 0)
        If Session("PurchaseOrderSearchSortColumn") = "PurchaseOrder" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 1)
        If Session("PurchaseOrderSearchSortColumn") = "Supplier" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 2)
        If Session("PurchaseOrderSearchSortColumn") = "Status" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 3)
        If Session("PurchaseOrderSearchSortColumn") = "OrderDate" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 4)
        If Session("PurchaseOrderSearchSortColumn") = "Tier1" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 5)
        If Session("PurchaseOrderSearchSortColumn") = "Summary" Then Session.Add("PurchaseOrderSearchSortColumnNumber", 6)
        BindData()
        Exit Sub
ProcError:
        Exit Sub
    End Sub
    '''''''''''''''''END INS 12/14/2005
    '''''''''INS 06/06/2012
    Private Sub DataGrid1_Paged (ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PurchaseOrderSearchDatagridPage")
        Session.Add("PurchaseOrderSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
        Exit Sub
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Handles the ID button column. It marks GoneOut so results stay on return, clears unsaved
    ''' order data, stores the clicked row's data key as RecordLockPurchaseOrderID (read by
    ''' SetLoginView), and redirects to the order page.
    ''' </summary>
    Sub DataGrid1_Click (ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim sPurchaseOrderID As String
        Dim PurchaseOrder As BizClass
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        GoneOut()
        If e.CommandName = "PurchaseOrderID_Click" Then
            'clear dirty data and record lock
            PurchaseOrder = New BizClass
            PurchaseOrder.ClearPurchaseOrderDirtyData()
            PurchaseOrder = Nothing
            'put your mouse on identifier and get it here.
            sPurchaseOrderID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockPurchaseOrderID")
            Session.Add("RecordLockPurchaseOrderID", sPurchaseOrderID)
            Response.Redirect("PurchaseOrder.aspx")
        End If
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch in this order: query with the saved criteria, sort column and
    ''' direction, recreate the seven columns, bind, then set the page label, count label and
    ''' sort-column highlight.
    ''' </summary>
    Sub BindData()
        Dim oDS As DataSet
        Dim boundColumn As BoundColumn
        Dim templateColumn As TemplateColumn
        Dim buttonColumn As ButtonColumn
        Dim oBizObject As Object
        Dim iCurrentPageSize As Integer
        Dim iIndex As Integer
        Dim iStartingRecord, iEndingRecord As Integer
        'Go get all the PurchaseOrders
        Dim SearchCriteria As String, MaxRows As Object
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        ' With no saved search, the criterion is 1=2. It returns nothing and leaves the count
        ' label blank instead of showing No Search Results.
        If Session("gbl_PurchaseOrderSearchCriteriaString") <> "" Then
            SearchCriteria = Session("gbl_PurchaseOrderSearchCriteriaString")
        Else
            SearchCriteria = "1=2"
        End If
        'Putting the max rows in the search to prevent getting to many records at once.
        'Additional check "PurchaseOrderID > 0" to take out the "No Item Selected" PurchaseOrder.
        SearchCriteria = SearchCriteria & " And PurchaseOrderID > 0"
        ' MaxRows from session caps the rows fetched. After the append, criteria 1=1 reads 1=1 And
        ' PurchaseOrderID > 0.
        MaxRows = Session("MaxRows")
        ' Defaults for the first bind: PurchaseOrderID descending, with column 0 highlighted.
        If IsNothing(Session("PurchaseOrderSearchSortOrder")) Then
            Session.Add("PurchaseOrderSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("PurchaseOrderSearchSortColumn")) Then
            Session.Add("PurchaseOrderSearchSortColumn", "PurchaseOrderID")
        End If
        If IsNothing(Session("PurchaseOrderSearchSortColumnNumber")) Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 0)
        End If
        oBizObject = CreateObject("BizClass.NET")
        ' Summary is cast to varchar(512) and trimmed to its first 512 characters. The ORDER BY is
        ' the saved column and direction, for example OrderDate Asc.
        oDS = oBizObject.EAGet("PurchaseOrder", "PurchaseOrderID, PurchaseOrder, Supplier, Status, OrderDate, Tier1, Left(Cast(Summary as varchar(512)), 512)  as Summary", SearchCriteria, MaxRows, Session("PurchaseOrderSearchSortColumn") & " " & Session("PurchaseOrderSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Columns are cleared and re-added on every bind, so their order must stay in step with
        ' the numbers SortResults stores.
        DataGrid1.Columns.Clear()
        buttonColumn = New ButtonColumn
        buttonColumn.HeaderText = Application.Item(Session("Language") & " ID")
        buttonColumn.DataTextField = "PurchaseOrderID"
        ' DataGrid1_Click checks this CommandName before opening an order.
        buttonColumn.CommandName = "PurchaseOrderID_Click"
        buttonColumn.SortExpression = "PurchaseOrderID" '''''''''INS 12/11/2005
        buttonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(buttonColumn)
        '''''''''INS 12/11/2005
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Purchase Order")
        boundColumn.DataField = "PurchaseOrder"
        boundColumn.SortExpression = "PurchaseOrder" '''''''''INS 12/11/2005
        DataGrid1.Columns.Add(boundColumn)
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Supplier")
        boundColumn.DataField = "Supplier"
        boundColumn.SortExpression = "Supplier" '''''''''INS 12/11/2005
        DataGrid1.Columns.Add(boundColumn)
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Status")
        boundColumn.DataField = "Status"
        boundColumn.SortExpression = "Status" '''''''''INS 12/11/2005
        DataGrid1.Columns.Add(boundColumn)
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Order Date")
        boundColumn.DataField = "OrderDate"
        boundColumn.SortExpression = "OrderDate" '''''''''INS 12/11/2005
        DataGrid1.Columns.Add(boundColumn)
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Tier1")
        boundColumn.DataField = "Tier1"
        boundColumn.SortExpression = "Tier1" '''''''''INS 12/11/2005
        DataGrid1.Columns.Add(boundColumn)
        ' Summary has no SortExpression, so its header is not a sort link.
        boundColumn = New BoundColumn
        boundColumn.HeaderText = Application.Item(Session("Language") & " Summary") & "..."
        boundColumn.DataField = "Summary"
        DataGrid1.Columns.Add(boundColumn)
        DataGrid1.DataSource = oDS.Tables(0)
        DataGrid1.DataBind()
        ' Holds the total number of rows fetched, not the rows on one page; it becomes the Of
        ' figure in the count label.
        iCurrentPageSize = oDS.Tables(0).Rows.Count
        ' An empty result resets the saved page to 0, so a later search does not start on a page
        ' that no longer exists.
        If iCurrentPageSize = 0 Then
            Session.Remove("PurchaseOrderSearchDatagridPage")
            Session.Add("PurchaseOrderSearchDatagridPage", 0)
        End If
        'This should be done when winding through pages.
        If IsNothing(Session("PurchaseOrderSearchDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderSearchDatagridPage")
        End If
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(SearchCriteria, 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' Pages are shown counting from 1, so index 0 reads Viewing Page 1 Of N.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            'Give me track of where I am on the dgrid.
            iStartingRecord = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            iEndingRecord = iStartingRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStartingRecord & "-" & iEndingRecord & " " & Application.Item(Session("Language") & " Of") & " " & iCurrentPageSize
            NumFoundLabel.ForeColor = Color.White
        End If
        oBizObject = Nothing
        ' Shades the header and cells of the column at the saved number, which must be below the
        ' seven columns added above.
        DataGrid1.Columns(Session("PurchaseOrderSearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("PurchaseOrderSearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro
        oDS.Dispose()
ProcError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Records that the user acted on or left this page. It sets GoneOut True for the next
    ''' Page_Load, drops incident-related keys, and saves the date boxes, sort dropdown indexes and
    ''' grid page index in session.
    ''' </summary>
    Sub GoneOut()
        'Place in Session these parameters.
        'IncidentID, Agent or ContactID if we come back here after we just did an Incident search.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("IncidentId")
        Session.Remove("Priority")
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        'Order Date
        Session.Remove("OrderDate")
        Session.Add("OrderDate", OrderDate.Text)
        'RecievingDate
        Session.Remove("ReceivingDate")
        Session.Add("ReceivingDate", ReceivingDate.Text)
        'Sort BY
        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        'SortOrder  
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        'Need value since this is a session variable reference and with a dgrid will never be index '0'
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
    End Sub

    Private Sub Logout_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        ' Abandon discards the session at the end of the request, so the login page starts fresh.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ProcError:
    End Sub
    ''' <summary>
    ''' Returns True only when the login ID has a status row that is not Logged Out. The Agents
    ''' table is tried first; LDAPLogin is tried only when no agent row exists. A null status counts
    ''' as logged out in Agents but as logged in for LDAPLogin. An error trapped before the result
    ''' is set returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim rsObject As ADODB.Recordset
        Dim oBizObject As Object
        Dim LoginIDTemp As String
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        'Check again that the user is not logged in.
        LoginIDTemp = Replace(Session("LoginID"), "'", "''")
        oBizObject = CreateObject("EasyAccess.biz")
        ' This component's EAGet returns an ADODB recordset, unlike the DataSet returned by the
        ' other component's EAGet.
        rsObject = oBizObject.EAGet("Agents", "Status", "AgentID ='" & LoginIDTemp & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsObject.EOF = True Then
            StillLoggedIn = False
            rsObject.Close()
            oBizObject = Nothing
            oBizObject = CreateObject("EasyAccess.biz")
            ' Reached only when no agent row matched; the first recordset is closed before the
            ' variable is reused.
            rsObject = oBizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginIDTemp & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsObject.EOF = True Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rsObject.Fields("Status").Value) AndAlso rsObject.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            rsObject.MoveFirst()
            If IsDBNull(rsObject.Fields("Status").Value) = True Then
                StillLoggedIn = False
            ElseIf rsObject.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        rsObject.Close()
        oBizObject = Nothing
ProcError:
        Exit Function
    End Function
    Private Sub ChangePassword_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        ' Opens the password change page.
        Response.Redirect("ChangePassword.aspx")
ProcError:
        Exit Sub
    End Sub
    Private Sub ChangeSettings_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    ''' <summary>
    ''' Sets a one-shot flag and redirects to this same page, so the next load is a fresh GET with
    ''' IsPostBack False.
    ''' </summary>
    Private Sub LinkButton2_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
ProcError:
    End Sub
    ''' <summary>
    ''' Same pattern for the pending-orders flag.
    ''' </summary>
    Private Sub LinkButton1_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
ProcError:
    End Sub
    '''''''''INS 10/07/2007
    Private Sub StartNewIncident_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' Sets StartNewPurchaseOrder to True and opens the order page.
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        Session.Remove("StartNewPurchaseOrder")
        Session.Add("StartNewPurchaseOrder", "True")
        Response.Redirect("PurchaseOrder.aspx")
        Exit Sub
ProcError:
    End Sub
    Private Sub MainConsole_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' ConsolePage holds the user's console URL, the same target Page_Load uses for contacts
        ' and for users without permission.
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub Change_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        ' Plain redirects to the order, line item, association and requisition console pages.
        Response.Redirect("PurchaseOrder.aspx")
    End Sub
    Private Sub Schedule_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub
    Private Sub Associations_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub
    Private Sub Linkbutton3_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    '''''''''INS 12/13/2005 at least a Product is chosen for a Incident.
    Protected Sub Product_SelectedIndexChanged (ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        ' get the product id (not displayed on form) of the selected product
        '''''''''INS 08/02/2007
        Dim oDS As DataSet
        Dim oBizObject As Object
        '11/16/05
        Dim eCount As Integer
        '''''''''END INS 08/02/2007
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim aviseCol(4) As Object
        Dim oDR As DataRow 'Data Row
        Dim ProductID As String
        ProductID = Product.SelectedItem.Value
        '11/16/05
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If IsNothing(Product.SelectedItem) = False Then
            '11/18/2005 added
            Version.Items.Clear()
            Version.Items.Add(" ")
            Dim OldVersion As String = ""
            oBizObject = CreateObject("BizClass.NET")
            ' And binds tighter than Or. A row qualifies when it has this product and no company,
            ' or this product and a company that is one of the login's groups. Results are sorted
            ' by Version.
            oDS = oBizObject.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oDR In oDS.Tables(0).Rows
                If IsDBNull(oDR("Version")) = False Then
                    ' Skips a value equal to the previous one. Rows arrive sorted, so repeats are
                    ' adjacent: 1.0, 1.0, 2.0 adds 1.0 and 2.0.
                    If OldVersion <> oDR("Version").ToString Then
                        Version.Items.Add(oDR("Version").ToString)
                    End If
                    OldVersion = oDR("Version").ToString
                End If
            Next
            oDS.Dispose()
            oBizObject = Nothing
        End If
        ' Moves input focus to the Version dropdown for the next choice.
        SetFocus(Version)
ProcError:
        Exit Sub
    End Sub
    '''''''''INS 08/02/2007
    Protected Sub Version_SelectedIndexChanged (ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        Dim oDS As DataSet
        Dim oBizObject As Object
        Dim eCount As Integer
        '''''''''END INS 08/02/2007
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim aviseCol(4) As Object
        Dim oDR As DataRow 'Data Row
        '11/16/05
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False Then
            Dim OldPlatform As String = ""
            oBizObject = CreateObject("BizClass.NET")
            oDS = oBizObject.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oDR In oDS.Tables(0).Rows
                If IsDBNull(oDR("Platform")) = False Then
                    If OldPlatform <> oDR("Platform").ToString Then
                        Platform.Items.Add(oDR("Platform").ToString)
                    End If
                    OldPlatform = oDR("Platform").ToString
                End If
            Next
            oDS.Dispose()
            oBizObject = Nothing
        End If

ProcError:
        Exit Sub
    End Sub
    '''''''''INS 08/02/2007
    Protected Sub Platform_SelectedIndexChanged (ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        Dim oDS As DataSet
        Dim oBizObject As Object
        Dim eCount As Integer
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '11/16/05
        Dim aviseCol(4) As Object
        Dim oDR As DataRow
        'Data Row
        '11/16/05
        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False And IsNothing(Platform.SelectedItem) = False Then
            Dim OldDB As String = ""
            oBizObject = CreateObject("BizClass.NET")
            oDS = oBizObject.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Database.Items.Clear()
            Database.Items.Add(" ")
            For Each oDR In oDS.Tables(0).Rows
                If IsDBNull(oDR("DB")) = False Then
                    If OldDB <> oDR("DB").ToString Then
                        Database.Items.Add(oDR("DB").ToString)
                    End If
                    OldDB = oDR("DB").ToString
                End If
            Next
            oDS.Dispose()
            oBizObject = Nothing
        End If
ProcError:
        Exit Sub
    End Sub

    '12/15/2005
    Protected Sub Supplier_SelectedIndexChanged (ByVal sender As Object, ByVal e As System.EventArgs) Handles Supplier.SelectedIndexChanged
        Dim oDS As DataSet
        Dim oContactDS As DataSet
        Dim oBizObject As Object
        Dim oDR As DataRow
        Dim iCount As Integer = 0
        Dim oDRC As DataRow
        Dim OldContact As String = ""
        Dim ContactID As String = ""
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        If Session("LoggedIn") Is Nothing Then
            ' An expired session is abandoned before the redirect; the tier handlers only
            ' redirect.
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(Supplier.SelectedItem) = False Then
            'Clear Bottom fields
            'Clear these so that they load again later in the code.
            If IsNothing(SupplierContact.SelectedItem) = False AndAlso Trim(SupplierContact.SelectedItem.Text) <> "" Then
                ContactID = SupplierContact.SelectedItem.Text
            End If
            SupplierContact.Items.Clear()
            SupplierContact.Items.Add(ContactID) '12/28/05 - Add which is not default to first value so that there is something here.
            SupplierContact.Items.Add("")
            oBizObject = CreateObject("BizClass.NET")
            oContactDS = oBizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Supplier.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oDRC In oContactDS.Tables(0).Rows
                If IsDBNull(oDRC("ContactID")) = False Then
                    If OldContact <> oDRC("ContactID").ToString Then
                        SupplierContact.Items.Add(oDRC("ContactID").ToString)
                    End If
                    OldContact = oDRC("ContactID").ToString
                End If
            Next
            oContactDS.Dispose()
            oBizObject = Nothing
        End If
ProcError:
        Exit Sub
    End Sub
    Protected Sub HelpLink_Click (ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Opens the help page.
        Response.Redirect("HelpConsole.aspx")
    End Sub
    Protected Sub PreviewPurchaseOrderButton_Click (ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        ' Preview and Approvals are enabled by SetLoginView only while an order is record-locked.
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub
    Protected Sub Approvals_Click (ByVal sender As Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("PurchaseOrderApprovals.aspx")
    End Sub
End Class
